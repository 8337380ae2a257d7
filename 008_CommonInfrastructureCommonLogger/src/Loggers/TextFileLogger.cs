using System;
using CommonInfrastructure.Common.Core.Logger;
using CommonInfrastructure.Common.Loggers.Settings;

namespace CommonInfrastructure.Common.Loggers.Loggers
{
    public sealed partial class TextFileLogger : Logger, ILogger, IDisposable
    {
        private TextFileLoggerSettings _settings;

        #region ErrorInderface(ILogger)

        /// <summary>
        /// События, для делегирования обработки ошибок обработчику ошибок.
        /// </summary>
        public event Action<Exception> Error;

        #endregion

        /// <summary>
        /// The settings, with the Stream they have already opened, are kept as passed rather than
        /// copied.
        /// </summary>
        public TextFileLogger(TextFileLoggerSettings settings) => _settings = settings;

        /// <summary>
        /// Saves what is queued, then closes the settings' file.
        /// </summary>
        public new void Dispose()
        {
            base.Dispose();
            _settings.Dispose();
        }
    }
}
