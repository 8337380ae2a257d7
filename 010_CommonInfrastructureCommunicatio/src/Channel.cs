/*
 * Base for socket-backed connections: subclasses create Socket in Open and release it in Close,
 * while this base holds the endpoint and timeout, disposes the socket, and raises Error through
 * either OnError or the public NotifyOnError.
 */
using System;
using System.Net;
using System.Net.Sockets;
using CommonInfrastructure.Common.Core.Connections;

namespace CommonInfrastructure.Communication.Channels
{
    public abstract class Channel : IConnection
    {
        protected Socket Socket { get; set; }
        protected EndPoint Address { get; set; }

        /// <summary>
        /// Socket starts null, so reading this before a subclass assigns it throws
        /// NullReferenceException.
        /// </summary>
        public bool IsConnected => Socket.Connected;
        public int Timeout { get; }

        public event Action<Exception> Error;
        public event Action Opened;
        public event Action Closed;

        protected Channel(EndPoint address, int timeout)
        {
            // A null address raises ArgumentException whose message is the parameter name.
            Address = address ?? throw new ArgumentException(nameof(address));
            Timeout = timeout;
        }

        public abstract void Close();

        public virtual void Dispose()
        {
            // The null check lets Dispose run even when Open never created a socket.
            Socket?.Dispose();
        }
        
        public abstract void Open();

        protected void OnError(Exception exception)
        {
            Error?.Invoke(exception);
        }

        public void NotifyOnError(Exception exception)
        {
            Error?.Invoke(exception);
        }
    }
}
