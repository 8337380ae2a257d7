namespace CommonInfrastructure.Common.Loggers.Settings
{
    /// <summary>
    /// Имена настроек, которые будут положены в IDictionary.
    /// IDictionary потом будет парситься его интерпретатором
    /// </summary>
    public class NameLoggerSettings
    {
        /// <summary>
        /// Максимальный полезный размер лога в байтах
        /// </summary>
        public const string MaxLogSize = nameof(MaxLogSize);
        /// <summary>
        /// Директория, в которой будут хранится все логи
        /// </summary>
        public const string DirectoryPath = nameof(DirectoryPath);
        /// <summary>
        /// Префикс имени файла, суффикс может быть бесполезным, например, DateTime.UTC. но он увеличивает размер лога
        /// </summary>
        public const string Prefix = nameof(Prefix);
        /// <summary>
        /// Размер архива, в байтах, который будет порциями хранить логи
        /// </summary>
        public const string ArchiveSize = nameof(ArchiveSize);
        /// <summary>
        /// Количество строк, после которых будем делать gc.Collect для освобождения памяти.
        /// </summary>
        public const string FlushQuantity = nameof(FlushQuantity);
    }
}
