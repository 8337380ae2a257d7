/*
 * Client that, once connected, wraps its own socket in a send session.
 */
using System.Net;
using CommonInfrastructure.Communication.Sockets.Tcp.Send;

namespace CommonInfrastructure.Communication.Sockets.Tcp.Units
{
    public class TcpSendClient : TcpClient<TcpSendCommunication>
    {
        private int _sendTimeout;

        public TcpSendClient(EndPoint address, int timeout = 0, int sendTimeout = 0) : base(address, timeout)
        {
            _sendTimeout = sendTimeout;
        }

        protected override TcpSendCommunication CreateTcpServerCommunicator(int packageSize)
        {
            // Applied unconditionally, so the default 0 leaves sends without a time limit.
            Socket.SendTimeout = _sendTimeout;

            // packageSize is 0 from the base Connect, so the session uses the socket's send buffer
            // size.
            var communicator = new TcpSendCommunication(Socket, packageSize);

            return communicator;
        }

        protected override void ReleaseTcpServerCommunicator(TcpSendCommunication communicator)
        {
            communicator.Stop();
        }
    }
}
