/*
 * Server that wraps each accepted socket in a send session; it passes int.MaxValue as both
 * connection limit and listen backlog.
 */
using System.Net;
using System.Net.Sockets;
using CommonInfrastructure.Communication.Sockets.Tcp.Send;

namespace CommonInfrastructure.Communication.Sockets.Tcp.Units
{
    public class TcpSendServer : TcpServer<TcpSendCommunication>
    {
        private int _sendTimeout;

        public TcpSendServer(EndPoint address, int timeout = 0, int sendTimeout = 0) : base(address, timeout,
            int.MaxValue)
        {
            _sendTimeout = sendTimeout;
        }

        protected override TcpSendCommunication CreateTcpClientCommunicator(Socket socket, int packageSize = 0)
        {
            // Only a positive timeout is applied; otherwise the socket keeps its own.
            if (_sendTimeout > 0)
                socket.SendTimeout = _sendTimeout;
            // Called with packageSize 0, so each session's chunk size is the socket's send buffer
            // size.
            var communicator = new TcpSendCommunication(socket, packageSize);

            return communicator;
        }

        protected override void ReleaseTcpClientCommunicator(TcpSendCommunication communicator)
        {
            communicator.Stop();
        }
    }
}
