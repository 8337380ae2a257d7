/*
 * Client channel that owns an IPv4 TCP stream socket created at construction and connects it to
 * Address on a background thread. Once connected, it builds Communicator through the subclass
 * factory and raises Connected. Stop shuts the socket down, closes it and waits for that thread.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using CommonInfrastructure.Communication.Channels;


namespace CommonInfrastructure.Communication.Sockets.Tcp
{
    public abstract class TcpClient<TCommunication> : Channel
    {
        private Thread _clientThread;

        public TCommunication Communicator { get; private set; }

        public event Action Connected;

        protected TcpClient(EndPoint address, int timeout = 0) : base(address, timeout)
        {
            Socket = new Socket(
                AddressFamily.InterNetwork,
                SocketType.Stream,
                ProtocolType.Tcp
            );
        }

        public override void Close()
        {
            Socket.Close();
        }

        private void Connect()
        {
            // Called from here, the factory gets the default packageSize of 0 taken from this
            // declaration.
            Communicator = CreateTcpServerCommunicator();
            Connected?.Invoke();
        }

        public override void Open()
        {
            Socket.Connect(Address);

            if (Socket.Connected)
                Connect();
        }


        protected abstract TCommunication CreateTcpServerCommunicator(int packageSize = 0);
        protected abstract void ReleaseTcpServerCommunicator(TCommunication communicator);

        public void Start()
        {
            _clientThread = new Thread(() =>
            {
                // A failed or interrupted connect ends the thread quietly: no event is raised and
                // Communicator stays unset.
                try
                {
                    Open();
                }
                catch (SocketException)
                {
                }
                catch (ObjectDisposedException)
                {
                }
            });

            _clientThread.Start();
        }

        public void Stop()
        {
            try
            {
                // Shutdown throws on a socket that never connected or is already closed; both are
                // ignored so Close and Join still run.
                Socket?.Shutdown(SocketShutdown.Both);
            }
            catch (SocketException)
            {
            }
            catch (ObjectDisposedException)
            {
            }
            Socket?.Close();

            if (_clientThread == null)
                return;

            _clientThread.Join();
            _clientThread = null;
        }
    }
}
