namespace SyraVik.Workshop.Enums
{
    /// <summary>
    /// Paused is 0 and so is the default value, which means an uninitialised state reads as Paused.
    /// </summary>
    public enum EServerState
    {
        /// <summary>
        /// Остановлен.
        /// </summary>
        Paused,
        /// <summary>
        /// Запущен.
        /// </summary>
        Started,
        /// <summary>
        /// Завершен.
        /// </summary>
        Stopped
    }
}
