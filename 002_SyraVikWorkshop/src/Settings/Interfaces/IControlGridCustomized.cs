using System.ComponentModel;
using System.Drawing;

namespace SyraVik.Workshop.Settings.Interfaces
{
    /// <summary>
    /// Интерфейс настроек и состояния таблицы элемента управления DataGridView.
    /// </summary>
    public interface IControlGridCustomized : ICustomized, INotifyPropertyChanged
    {
        /// <summary>
        /// Цвет таблицы.
        /// </summary>
        Color ColorGrid { get; set; }

        /// <summary>
        /// Флаг состояния таблицы в окне.
        /// </summary>
        bool EnabledGrid { get; set; }

        /// <summary>
        /// Высота строки в таблице в окне.
        /// </summary>
        int HeightGridRow { get; set; }
    }
}
