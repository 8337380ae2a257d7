namespace CommonInfrastructure.Common.Loggers.Settings
{
    /// <summary>
    /// Интерфейс, что бы не заморачиватся лишний раз
    /// В теории классов, которые могут реализовать ходить к разработчику конфигурации в backlog это может как полезтной фичей, так и нет.
    /// Из потенциальных потребителей(библиотек) - DataAccessLayer, которые могут писать в лог тоже ошибки.
    /// </summary>
    public interface ILoggerSettings
    {
        /// <summary>
        /// Максимальный полезный размер лога в байтах
        /// </summary>
        long MaxLogSize { get; }
        /// <summary>
        /// Директория, в которой будут хранится все логи
        /// </summary>
        string DirectoryPath { get; }
        /// <summary>
        /// Префикс имени файла, суффикс может быть бесполезным, например, DateTime.UTC. но он увеличивает размер лога
        /// </summary>
        string Prefix { get; }
        /// <summary>
        /// Размер архива, в байтах, который будет порциями хранить логи
        /// </summary>
        long ArchiveSize { get; }
        /// <summary>
        /// Количество строк, после которых будем делать gc.Collect для освобождения памяти.
        /// </summary>
        int FlushQuantity { get; }
    }
}
