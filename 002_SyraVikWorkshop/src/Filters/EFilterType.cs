namespace SyraVik.Workshop.Filters
{
    /// <summary>
    /// Типы фильтров.
    /// </summary>
    public enum EFilterType
    {
        /// <summary>
        /// Базовый тип фильтра.
        /// </summary>
        General = -2,
        /// <summary>
        /// Соответствует типу данных [SyraVik.Workshop.BufferManagement.enSyraVikLogicLayer.APP][0].
        /// </summary>
        Base = -1,
        /// <summary>
        /// Соответствует типу данных [SyraVik.Workshop.BufferManagement.enSyraVikLogicLayer.APP].
        /// </summary>
        Application = 0,
        /// <summary>
        /// Соответствует типу данных [SyraVik.Workshop.BufferManagement.enSyraVikLogicLayer.SYS].
        /// </summary>
        System = 1,
        /// <summary>
        /// Соответствует типу данных [SyraVik.Workshop.BufferManagement.enSyraVikLogicLayer.BOOT].
        /// </summary>
        Boot = 3,
        /// <summary>
        /// Соответствует типу данных [SyraVik.Workshop.BufferManagement.enSyraVikLogicLayer.INFO].
        /// </summary>
        Info = 4,
        /// <summary>
        /// Тип данных отличный от штатного.
        /// </summary>
        Object = 5,
        /// <summary>
        /// Соответствует типу данных [SyraVik.Workshop.BufferManagement.enSyraVikLogicLayer.FILE].
        /// </summary>
        File = 6,
        /// <summary>
        /// These numbers do not follow enSyraVikLogicLayer; for example, Boot is 3 while BOOT is
        /// 9, so the two enums must not be cast to one another.
        /// </summary>
        DateTime = 7,
        Motor = 8
    }
}
