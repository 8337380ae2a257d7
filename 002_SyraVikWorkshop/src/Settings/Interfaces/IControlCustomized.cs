using System.ComponentModel;

namespace SyraVik.Workshop.Settings.Interfaces
{
    /// <summary>
    /// Интерфейс настраиваемого элемента управления.
    /// </summary>
    public interface IControlCustomized : ICustomized, INotifyPropertyChanged
    {
        /// <summary>
        /// Цвет фона.
        /// </summary>
        uint BackgroundColor { get; }

        /// <summary>
        /// Настройки шрифта.
        /// </summary>
        FontSettings FontSettings { get; }

        /// <summary>
        /// Цвет шрифта.
        /// </summary>
        uint ForegroundColor { get; }
    }
}
