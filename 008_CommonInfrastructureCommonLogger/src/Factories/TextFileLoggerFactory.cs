/*
 * Plugs text-file logging into the generic Factory<ILogger> pattern, so callers get an ILogger
 * through Create.
 */
using CommonInfrastructure.Common.Core.Logger;
using CommonInfrastructure.Pattern.Generation;
using CommonInfrastructure.Common.Loggers.Loggers;

namespace CommonInfrastructure.Common.Loggers.Factories
{
    public class TextFileLoggerFactory : Factory<ILogger>
    {
        public override ILogger Create()
        {
            // Nothing is cached, so each call returns a separate logger instance.
            return new TextFileLogger();
        }
    }
}
