/*
 * Server that wraps each accepted socket in a receive-only session and stops that session when it
 * is released.
 */
using System.Net;
using System.Net.Sockets;
using CommonInfrastructure.Communication.Sockets.Tcp.Receive;

namespace CommonInfrastructure.Communication.Sockets.Tcp.Units
{
    public class TcpReceiveServer : TcpServer<TcpReceiveCommunication>
    {
        private int _receiveTimeout;

        public TcpReceiveServer(EndPoint address, int timeout = 0, int receiveTimeout = 0,
            int maxConnections = int.MaxValue) : base(address, timeout, maxConnections)
        {
            _receiveTimeout = receiveTimeout;
        }

        protected override TcpReceiveCommunication CreateTcpClientCommunicator(Socket socket, int packageSize = 0)
        {
            // Only a positive value is applied; otherwise the accepted socket keeps its own
            // receive timeout.
            if (_receiveTimeout > 0)
                socket.ReceiveTimeout = _receiveTimeout;

            // The server calls this without a package size, so it is 0 and each read is raised
            // whole.
            var communicator = new TcpReceiveCommunication(socket, packageSize);

            return communicator;
        }

        protected override void ReleaseTcpClientCommunicator(TcpReceiveCommunication communicator)
        {
            communicator.Stop();
        }
    }
}
