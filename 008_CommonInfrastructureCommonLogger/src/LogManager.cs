/*
 * Declares LogManager as a public class that has no members or behavior.
 */
using CommonInfrastructure.Common.Core;
using CommonInfrastructure.Common.Core.Logger;

namespace CommonInfrastructure.Common.Loggers
{
    public class LogManager
    {
    }
}
