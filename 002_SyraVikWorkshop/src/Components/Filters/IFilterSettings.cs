using SyraVik.Workshop.Filters;

namespace SyraVik.Workshop.Components.Filters
{
    /// <summary>
    /// Интерфейс настройки фильтра.
    /// </summary>
    public interface IFilterSettings
    {
        /// <summary>
        /// Сброс состояния фильтра.
        /// </summary>
        void Reset();

        /// <summary>
        /// Установить состояние фильтра.
        /// </summary>        
        void Set(Filter filter);
    }
}
