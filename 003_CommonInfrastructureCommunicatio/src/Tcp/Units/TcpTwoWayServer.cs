/*
 * Server that wraps each accepted socket in a two-way session, applying one set of timeouts and
 * package sizes to every session.
 */
using System.Net;
using System.Net.Sockets;
using CommonInfrastructure.Communication.Sockets.Tcp.TwoWay;

namespace CommonInfrastructure.Communication.Sockets.Tcp.Units
{
    public class TcpTwoWayServer : TcpServer<TcpTwoWayCommunication>
    {
        private int _receiveTimeout;
        private int _sendTimeout;
        private int _receivePackageSize;
        private int _sendPackageSize;

        public TcpTwoWayServer(EndPoint address, int timeout = 0, int receiveTimeout = 0, int sendTimeout = 0,
            int receivePackageSize = 0, int sendPackageSize = 0,
            int maxConnections = int.MaxValue) : base(
            address, timeout, maxConnections)
        {
            _receiveTimeout = receiveTimeout;
            _sendTimeout = sendTimeout;
            _receivePackageSize = receivePackageSize;
            _sendPackageSize = sendPackageSize;
        }

        protected override TcpTwoWayCommunication CreateTcpClientCommunicator(Socket socket, int packageSize = 0)
        {
            // Both timeouts are set even when 0, which leaves blocking calls without a limit; the
            // receive timeout is also the session's idle sleep between empty reads.
            socket.ReceiveTimeout = _receiveTimeout;
            socket.SendTimeout = _sendTimeout;
            // The packageSize argument is not used; the server-wide sizes set in the constructor
            // apply.
            var communicator = new TcpTwoWayCommunication(socket, _receivePackageSize, _sendPackageSize);

            return communicator;
        }

        protected override void ReleaseTcpClientCommunicator(TcpTwoWayCommunication communicator)
        {
            communicator.Stop();
        }
    }
}
