using System;
using System.Collections.Concurrent;
using System.Collections.Generic;

namespace CommonInfrastructure.Common.Loggers.Loggers
{
    /// <summary>
    /// Базовый логгер.
    /// </summary>
    public abstract class Logger : IDisposable
    {
        /// <summary>
        /// Потокобезопасная коллекция
        /// </summary>
        protected ConcurrentQueue<string> LogQueue;

        /// <summary>
        /// Сообщения лога
        /// </summary>
        public IEnumerable<string> LogMessages => LogQueue.ToArray();

        protected Logger() => LogQueue = new ConcurrentQueue<string>(); // Инициализация

        /// <summary>
        /// Как вариант не интерфейс или абстрактный класс,
        /// Идея в том, что после определения концепта потоков и переключения контекста, которое не произойдет меньше, чем через общее время цикла работы ядра(процессора)
        /// Можно обновлять реализации получения настройки без перезапуска приложения. - Бюрократии меньше - Производительности больше. (Чисто теоретически, но в теории все не плохо)
        /// </summary>
        protected abstract void SetSettings(Dictionary<string, string> settings);

        /// <summary>
        /// Форматирует(при необходимости) строку, и записывает в файловую систему.
        /// </summary>
        protected abstract void Save();

        /// <summary>
        /// Runs only when Dispose was never called.
        /// </summary>
        ~Logger() => ReleaseUnmanagedResources();

        /// <summary>
        /// Drops the queue without calling Save; Dispose saves before it, the finalizer does not.
        /// LogMessages must not be read afterwards.
        /// </summary>
        private void ReleaseUnmanagedResources() => LogQueue = null;

        public void Dispose()
        {
            Save();
            ReleaseUnmanagedResources();
            // Dispose has already released the queue, so the finalizer is skipped.
            GC.SuppressFinalize(this);
        }
    }
}
