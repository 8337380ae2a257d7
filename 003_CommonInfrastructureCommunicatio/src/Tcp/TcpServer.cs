using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using CommonInfrastructure.Communication.Channels;

namespace CommonInfrastructure.Communication.Sockets.Tcp
{
    /// <summary>
    /// Accepts many clients and keeps one communicator per accepted socket. Sessions are keyed by
    /// socket handle.
    /// </summary>
    public abstract class TcpServer<TCommunication> : Channel where TCommunication : Communication
    {
        private AutoResetEvent _acceptAutoResetEvent;

        private CancellationTokenSource _cancellationTokenSource;

        private CancellationToken _cancellationToken;

        private readonly Dictionary<IntPtr, TCommunication> _sessions;

        private readonly List<Socket> _sockets;

        private Thread _listenerThread;

        public IDictionary<IntPtr, TCommunication> Sessions => _sessions;

        public IEnumerable<Socket> Sockets => _sockets;

        public int MaxConnections { get; }

        /// <summary>
        /// With a timeout, this is where Open waits up to Timeout for the accept signal, before the
        /// connections are counted. The AutoResetEvent is consumed by the wait, so each read of
        /// this property can use up one signal.
        /// </summary>
        public bool CanConnect
        {
            get => Timeout > 0
                ? _acceptAutoResetEvent.WaitOne(Timeout) && CountConnections < MaxConnections
                : CountConnections < MaxConnections;
        }

        public int CountConnections => _sockets.Count;

        public event Action<Socket> Accepted;

        public event Action Started;

        public event Action Stopped;

        /// <summary>
        /// maxConnections is also the listen backlog.
        /// </summary>
        protected TcpServer(EndPoint address, int timeout = 0, int maxConnections = int.MaxValue) : base(address,
            timeout)
        {
            MaxConnections = maxConnections;

            _sessions = new Dictionary<IntPtr, TCommunication>();
            _sockets = new List<Socket>();

            _acceptAutoResetEvent = new AutoResetEvent(false);
        }

        /// <summary>
        /// The socket is recorded before the communicator is made, so CountConnections already
        /// includes it when Accepted is raised.
        /// </summary>
        private void AcceptSocket(Socket socket)
        {
            _sockets.Add(socket);
            _sessions.Add(socket.Handle, CreateTcpClientCommunicator(socket));
            _acceptAutoResetEvent.Set();

            Accepted?.Invoke(socket);
        }

        public override void Close()
        {
            Socket.Close();
        }

        /// <summary>
        /// Each call posts one asynchronous accept. It waits for its signal, with no limit when
        /// Timeout is 0 and else up to Timeout in CanConnect, then calls itself again while
        /// connections are allowed. This keeps one accept outstanding per round.
        /// </summary>
        public override void Open()
        {
            Socket.BeginAccept(ar =>
                {
                    // After Stop cancels, a late accept completion is dropped without registering
                    // a session.
                    if (_cancellationToken.IsCancellationRequested)
                        return;

                    var newSocket = Socket.EndAccept(ar);
                    AcceptSocket(newSocket);
                }, Socket
            );

            if (Timeout <= 0) _acceptAutoResetEvent.WaitOne(System.Threading.Timeout.Infinite);

            if (_cancellationToken.IsCancellationRequested)
                return;

            if (CanConnect)
                Open();
        }

        public void Listen()
        {
            try
            {
                // The backlog equals MaxConnections.
                Socket.Listen(MaxConnections);
                Open();

                if (!_cancellationToken.IsCancellationRequested)
                    Started?.Invoke();
            }
            catch (SocketException exception)
            {
                // The error is written out and rethrown, so it still ends the listener thread.
                Console.WriteLine(exception);
                throw;
            }
        }

        /// <summary>
        /// A new socket and token are made on every start, so the server can be started again after
        /// Stop.
        /// </summary>
        public void Start()
        {
            Socket = new Socket(
                AddressFamily.InterNetwork,
                SocketType.Stream,
                ProtocolType.Tcp
            );
            _cancellationTokenSource = new CancellationTokenSource();
            _cancellationToken = _cancellationTokenSource.Token;
            // Clears any accept signal left over from a previous run.
            _acceptAutoResetEvent.Reset();
            _listenerThread = new Thread(Listen);
            // Bind runs on the caller's thread before the listener starts, so a bind failure is
            // thrown from Start itself.
            Socket.Bind(Address);
            _listenerThread.Start();
        }

        public void Stop()
        {
            // Cancel first, so accepts completing during shutdown are ignored.
            _cancellationTokenSource.Cancel();

            if (_listenerThread == null)
                return;

            // Wakes a listener still waiting for a client.
            _acceptAutoResetEvent.Set();
            _listenerThread.Join();
            _listenerThread = null;
            Close();

            // The accepted clients are released and closed with the listener.
            foreach (var session in _sessions.Values) ReleaseTcpClientCommunicator(session);
            foreach (var socket in _sockets) socket.Close();
            _sessions.Clear();
            _sockets.Clear();

            Stopped?.Invoke();
        }

        protected abstract TCommunication CreateTcpClientCommunicator(Socket socket, int packageSize = 0);
        protected abstract void ReleaseTcpClientCommunicator(TCommunication communicator);
    }
}
