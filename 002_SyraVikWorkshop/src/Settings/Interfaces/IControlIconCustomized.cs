using System.ComponentModel;

namespace SyraVik.Workshop.Settings.Interfaces
{
    /// <summary>
    /// Интерфейс настроек иконок элемента управления.
    /// </summary>
    public interface IControlIconCustomized : ICustomized, INotifyPropertyChanged
    {
        /// <summary>
        /// Размер иконки.
        /// </summary>
        uint Size { get; }
    }
}
