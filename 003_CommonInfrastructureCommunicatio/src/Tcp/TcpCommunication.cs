/*
 * Gives each TCP session its own lock object, SyncRoot, guarding the socket and the session's
 * buffers.
 */
using System.Net.Sockets;


namespace CommonInfrastructure.Communication.Sockets.Tcp
{
    public abstract class TcpCommunication : Communication
    {
        protected readonly object SyncRoot;

        protected TcpCommunication(Socket socket) : base(socket)
        {
            SyncRoot = new object();
        }
    }
}
