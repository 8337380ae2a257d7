/*
 * Base for a socket session: it holds the socket a subclass works on and exposes start, finish and
 * error events, which subclasses raise through the protected On methods, while Start and Stop are
 * left to each subclass.
 */
using System;
using System.Net.Sockets;
using System.Threading.Tasks;

namespace CommonInfrastructure.Communication.Sockets
{
    public abstract class Communication
    {
        protected Socket Socket;
        public event Action<Socket> CommunicationStarted;
        public event Action<Socket> CommunicationFinished;
        public event Action<Socket, SocketException> CommunicationError;


        protected Communication(Socket socket)
        {
            Socket = socket;
        }

        protected void OnCommunicationFinished()
        {
            CommunicationFinished?.Invoke(Socket);
        }

        protected void OnCommunicationStarted()
        {
            CommunicationStarted?.Invoke(Socket);
        }

        protected void OnCommunicationError(SocketException exception)
        {
            // Handler and socket are copied to locals so the task sees the values current at the
            // call, and the error handler runs on the thread pool instead of on the failing I/O
            // thread.
            var handler = CommunicationError;
            var socket = Socket;
            if (handler != null)
                Task.Run(() => handler(socket, exception));
        }

        public abstract void Start();
        public abstract void Stop();
    }
}
