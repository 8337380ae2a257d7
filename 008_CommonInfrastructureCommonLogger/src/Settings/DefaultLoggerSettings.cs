namespace CommonInfrastructure.Common.Loggers.Settings
{
    /// <summary>
    /// Разумные настройки по умолчанию для логгера. В текущей реализации фиксированы, но могут изменяться при наполнении загружаемой конфигурации.
    /// Решил отказаться от идеи получения конфига или настроек по умолчанию через DI, т.к. если библиотека собирается как dll или nuget package,
    /// полагаться на настройки из DI не самый удачное решение.
    /// Необходимость в интерфейсе есть, т.к. в будущем могут добавиться другие реализации объекта настроек. 
    /// </summary>
    public class DefaultLoggerSettings : ILoggerSettings
    {
        /// <summary>
        /// 16 Мегабайт
        /// </summary>
        public long MaxLogSize => 16777216;

        /// <summary>
        /// Директория "Logs", указывается без имени файла. 
        /// </summary>
        public string DirectoryPath => "Logs";

        /// <summary>
        /// prefix - суффикс к имени файла, например, DateTime.UTC
        /// </summary>
        public string Prefix => "";

        /// <summary>
        /// Размер архива, в который будут порциями сохранятся логи
        /// По умолчанию - 256 мегабайт, указывается в количестве байт.
        /// </summary>
        public long ArchiveSize => 268435456;

        /// <summary>
        /// Количество логов, после которых будет производится запись в файл
        /// По умолчанию - 8
        /// </summary>
        public int FlushQuantity => 8;
    }
}
