using System;
using System.Net;
using System.Net.Sockets;

namespace CommonInfrastructure.Communication.Channels
{
    /// <summary>
    /// Channel that announces connections
    /// </summary>
    public class IncomingChannel : Channel
    {
        public event Action<Socket> Accepted;

        public int CountConnected { get; protected set; }

        public IncomingChannel(EndPoint address, int timeout, int countConnected) : base(address, timeout)
        {
            CountConnected = countConnected;
        }

        /// <summary>
        /// Listens on Address with a new socket each time (a timed-out Open disposes the last one),
        /// CountConnected being the backlog.
        /// </summary>
        public override void Open()
        {
            Socket = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
            Socket.Bind(Address);
            Socket.Listen(CountConnected);
            // The accepted socket is raised on a thread-pool thread, not the caller's.
            IAsyncResult result = Socket.BeginAccept(ar => { Accepted?.Invoke(((Socket) ar.AsyncState).EndAccept(ar)); },
                Socket);
            // Blocks the caller for at most Timeout milliseconds waiting for one incoming
            // connection.
            if (!result.AsyncWaitHandle.WaitOne(Timeout, true))
            {
                // Disposing the listening socket abandons the pending accept before the timeout is
                // reported.
                Dispose();
                throw new TimeoutException("Socket");
            }
        }

        public override void Close()
        {
            Socket.Close();
        }
    }
}
