/*
 * Supplies the constructors and cloning for GridColumnCustomization. A copy takes all six column
 * values from any IControlGridColumnCustomized.
 */
namespace SyraVik.Workshop.Settings {
    using System;
    using System.ComponentModel;
    using Interfaces;

    public partial class GridColumnCustomization : IControlGridColumnCustomized, ICustomized, ICloneable, INotifyPropertyChanged
    {
        #region Constructors

        public GridColumnCustomization() { }

        /// <summary>
        /// The source must not be null. The strings are shared by reference, which is harmless
        /// because strings are immutable.
        /// </summary>
        public GridColumnCustomization(IControlGridColumnCustomized customization) {
            Header = customization.Header;
            ContentHorizontalAlignment = customization.ContentHorizontalAlignment;
            Index = customization.Index;
            Inherit = customization.Inherit;
            Name = customization.Name;
            Width = customization.Width;
        }

        #endregion

        #region Interface ICloneable Support

        /// <summary>
        /// Callers must cast the returned object back to GridColumnCustomization.
        /// </summary>
        public object Clone() => new GridColumnCustomization(this);

        #endregion
    }
}
