/*
 * Contract for a connection that can be opened and closed, exposing its state, timeout and
 * open/close events.
 */
using System;

namespace CommonInfrastructure.Common.Core.Connections
{
    public interface IConnection
    {
        bool IsConnected { get; }
        int Timeout { get; }

        void Open();
        void Close();

        event Action Opened;
        event Action Closed;
    }
}
