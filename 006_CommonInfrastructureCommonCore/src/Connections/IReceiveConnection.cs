/*
 * Extends the connection contract with receiving byte arrays, a receive timeout, and polling or
 * event notice of incoming data.
 */
using System;

namespace CommonInfrastructure.Common.Core.Connections
{
    public interface IReceiveConnection : IConnection
    {
        byte[] Receive();
        int ReceiveTimeout { get; }

        bool IsDataAvailable { get; }
        event Action DataAvailable;
    }
}
