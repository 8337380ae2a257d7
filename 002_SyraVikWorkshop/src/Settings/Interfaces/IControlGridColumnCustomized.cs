using System.ComponentModel;
using System.Windows.Forms;

namespace SyraVik.Workshop.Settings.Interfaces
{
    /// <summary>
    /// Интерфейс настроек колонок элемента управления DataGridView.
    /// </summary>
    public interface IControlGridColumnCustomized : ICustomized, INotifyPropertyChanged
    {
        /// <summary>
        /// Выравнивание содержимого колонки в ячейках.
        /// </summary>
        HorizontalAlignment ContentHorizontalAlignment { get; }
        /// <summary>
        /// Заголовок колонки.
        /// </summary>
        string Header { get; }
        /// <summary>
        /// Номер колонки.
        /// </summary>
        int Index { get; }
        /// <summary>
        /// Наименование колонки.
        /// </summary>
        string Name { get; }
        /// <summary>
        /// Ширина колонки.
        /// </summary>
        int Width { get; }
    }
}
