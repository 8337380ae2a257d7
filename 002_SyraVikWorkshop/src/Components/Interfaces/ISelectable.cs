namespace SyraVik.Workshop.Components.Interfaces
{
    /// <summary>
    /// Интерфейс выбираемых элементов.
    /// </summary>
    public interface ISelectable
    {
        /// <summary>
        /// Сброс выделения элементов.
        /// </summary>
        void ResetSelection();

        /// <summary>
        /// Выделить первый элемент.
        /// </summary>
        void SelectFirst();

        /// <summary>
        /// Выделить последний элемент.
        /// </summary>
        void SelectLast();

        /// <summary>
        /// Выделить следующий элемент.
        /// </summary>
        void SelectNext();

        /// <summary>
        /// Выделить предыдущий элемент.
        /// </summary>
        void SelectPrevious();

        /// <summary>
        /// Выделить элемент по индексу.
        /// </summary>
        void SetSelection(int index);
    }
}
