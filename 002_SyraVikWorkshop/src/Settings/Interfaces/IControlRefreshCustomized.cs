using System.ComponentModel;

namespace SyraVik.Workshop.Settings.Interfaces
{
    /// <summary>
    /// Интерфейс настраиваемого элемента управления обновлений данных.
    /// </summary>
    public interface IControlRefreshCustomized : ICustomized, INotifyPropertyChanged
    {
        /// <summary>
        /// Период обновления данных.
        /// </summary>
        uint RefreshPeriod { get; }
    }
}
