using System;
using System.ComponentModel;
using SyraVik.Workshop.Settings.Enums;

namespace SyraVik.Workshop.Settings.Interfaces
{
    /// <summary>
    /// Интерфейс настраиваемого элемента управления.
    /// </summary>
    public interface ICustomized : ICloneable, INotifyPropertyChanged
    {
        /// <summary>
        /// Вариант наследования настроек.
        /// </summary>
        EInheritance Inherit { get; }
    }
}
