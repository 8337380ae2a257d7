/*
 * Contract for reading byte blocks, either polled through IsDataAvailable or signalled by
 * DataAvailable.
 */
using System;

namespace CommonInfrastructure.Communication.Channels
{
    public interface IReceiver
    {
        byte[] Receive();

        int ReceiveTimeout { get; }

        bool IsDataAvailable { get; }

        event Action DataAvailable;
    }
}
