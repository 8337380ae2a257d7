namespace SyraVik.Workshop.Settings.Enums
{
    /// <summary>
    /// Варианты наследования настроек.
    /// </summary>
    public enum EInheritance
    {
        /// <summary>
        /// Не наследует, использует собственные настройки.
        /// </summary>
        None,
        /// <summary>
        /// Наследует настройки только для неопределенных параметров.
        /// </summary>
        OnlyUndefined,
        /// <summary>
        /// Наследует настройки полностью.
        /// </summary>
        All
    }
}
