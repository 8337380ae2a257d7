/*
 * Logger contract: write messages, optionally with a format provider, and report exceptions
 * through an event.
 */
using System;

namespace CommonInfrastructure.Common.Core.Logger
{
    public interface ILogger
    {
        void Write(string message);
        void Write(string message, IFormatProvider format);

        event Action<Exception> Error;
    }
}
