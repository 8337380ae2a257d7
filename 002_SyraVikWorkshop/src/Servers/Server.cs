/*
 * Listens for one TCP client on the project's configured port and moves 16-byte frames between
 * that client and the application. Bytes from the session collect in a receive buffer, where a
 * worker thread cuts them into frames and raises Received. Messages passed to AddSend are
 * converted to bytes in a send buffer, which a second worker thread cuts into frames and queues on
 * the session. State decides whether the worker loops run: starting waits for a client before the
 * threads begin, and pausing or stopping changes State first, then wakes and joins the threads.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Windows.Forms;
using SyraVik.Workshop.Enums;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Units;
using CommonInfrastructure.Communication.Sockets;
using CommonInfrastructure.Communication.Sockets.Tcp;
using CommonInfrastructure.Communication.Sockets.Tcp.TwoWay;
using CommonInfrastructure.Communication.Sockets.Tcp.Units;

namespace SyraVik.Workshop.Servers
{
    public class Server : IDisposable
    {
        #region Fields

        private Project _project;
        private TcpTwoWayServer _server;

        private TcpTwoWayCommunication _session;

        /// <summary>
        /// Set when a client is accepted; ServerOnStarted waits on it so the worker threads start
        /// only once a session exists.
        /// </summary>
        private AutoResetEvent _acceptAutoResetEvent;
        /// <summary>
        /// These wake the worker loops when their buffer holds a full frame, and again in
        /// DisposeThreads so the loops can see a changed State and end.
        /// </summary>
        private AutoResetEvent _receiveAutoResetEvent;
        private AutoResetEvent _sendAutoResetEvent;

        /// <summary>
        /// Locks that guard the two byte buffers, which are filled and drained on different
        /// threads.
        /// </summary>
        private object _receiveSyncContext;
        private object _sendSyncContext;

        private Thread _receiveHandlerThread;
        private Thread _sendHandlerThread;

        private List<byte> _receivedBuffer;
        private List<byte> _sendBuffer;

        #endregion
        #region Properties

        public EServerState State { get; private set; }

        #endregion
        #region Events

        public event Action Paused;
        public event Action Resumed;
        public event Action Started;
        public event Action Stopped;

        public event Action<byte[]> Received;
        public event Action<byte[]> Sended;

        #endregion
        #region Constructors

        public Server(Project project) => Initialize(project);

        #endregion
        #region Methods

        public void Dispose()
        {
            _server?.Dispose();
            _session?.Dispose();

            _acceptAutoResetEvent?.Dispose();
            _receiveAutoResetEvent?.Dispose();
            _sendAutoResetEvent?.Dispose();
        }

        public void Initialize(Project project)
        {
            _project = project;

            // Binds to every local address on the port from the project settings;
            // ProjectOnPropertyChanged repeats the same construction.
            _server = new TcpTwoWayServer(new IPEndPoint(IPAddress.Any, _project.Settings.Port), int.MaxValue, 1000, 1000, 16, 16, 1);

            _acceptAutoResetEvent = new AutoResetEvent(false);
            _receiveAutoResetEvent = new AutoResetEvent(false);
            _sendAutoResetEvent = new AutoResetEvent(false);

            _receiveSyncContext = new object();
            _sendSyncContext = new object();

            _receivedBuffer = new List<byte>();
            _sendBuffer = new List<byte>();

            State = EServerState.Stopped;

            InitializeEvents();
        }

        public void AddSend(SendMessage message)
        {
            // Bytes are appended under the send lock and the send thread is woken; a tail shorter
            // than 16 bytes stays buffered until later sends complete a frame.
            lock (_sendSyncContext)
                _sendBuffer.AddRange(_project.MessageConverter.ConvertSendingMessageToByteArray(message));
            _sendAutoResetEvent.Set();
        }

        public void Pause()
        {
            // State changes before DisposeThreads so the woken loops see it is no longer Started
            // and exit; the TCP session itself stays open.
            State = EServerState.Paused;

            DisposeThreads();

            Paused?.Invoke();
        }

        public void Resume()
        {
            // Fresh worker threads start, and bytes that stayed buffered through the pause are
            // processed then.
            State = EServerState.Started;
            StartThreads();

            Resumed?.Invoke();
        }

        /// <summary>
        /// Only starts listening; State becomes Started later, in ServerOnStarted.
        /// </summary>
        public void Start() => _server.Start();

        /// <summary>
        /// With an accepted session, the handlers are detached before stopping so the closing
        /// session raises no more events here.
        /// </summary>
        public void Stop()
        {
            if (_session != null)
            {
                _session.Received -= SessionOnReceived;
                _session.Sended -= SessionOnSended;
                _session.CommunicationError -= SessionOnCommunicationError;

                _session.Stop();
            }

            _server.Stop();
        }

        #region Supporting

        private void DisposeThreads()
        {
            // Both events are set before the joins, because a loop blocked in WaitOne would not
            // re-check State and Join would not return. Callers move State away from Started
            // first.
            _receiveAutoResetEvent.Set();
            _sendAutoResetEvent.Set();

            _receiveHandlerThread?.Join();
            _sendHandlerThread?.Join();

            _receiveHandlerThread = null;
            _sendHandlerThread = null;
        }

        private void InitializeEvents()
        {
            _project.PropertyChanged += ProjectOnPropertyChanged;
            _server.Accepted += ServerOnAccepted;
            _server.Started += ServerOnStarted;
            _server.Stopped += ServerOnStopped;
        }

        private void ProjectOnPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // Only a change of the project's Settings property matters: the server is stopped, the
            // old server and session are disposed, and a new server with the same handlers is
            // created on the new port.
            if (e.PropertyName != nameof(_project.Settings))
                return;

            if (State != EServerState.Stopped)
                Stop();

            _server?.Dispose();
            _session?.Dispose();

            _server = new TcpTwoWayServer(new IPEndPoint(IPAddress.Any, _project.Settings.Port), int.MaxValue, 1000, 1000, 16, 16, 1);

            _server.Accepted += ServerOnAccepted;
            _server.Started += ServerOnStarted;
            _server.Stopped += ServerOnStopped;
        }

        private void Receive()
        {
            var buffer = new byte[16];

            // Frames are taken only while State is Started. The same array is refilled for every
            // frame, so a Received handler that keeps the bytes must copy them before the next
            // frame.
            while (State == EServerState.Started)
            {
                if (_receivedBuffer.Count < 16)
                    _receiveAutoResetEvent.WaitOne();
                else
                {
                    lock (_receiveSyncContext)
                    {
                        _receivedBuffer.CopyTo(0, buffer, 0, 16);
                        _receivedBuffer.RemoveRange(0, 16);
                    }

                    Received?.Invoke(buffer);
                }
            }
        }

        private void Send()
        {
            var buffer = new byte[16];

            while (State == EServerState.Started)
            {
                // Fewer than 16 queued bytes block the loop until AddSend signals or
                // DisposeThreads wakes it.
                if (_sendBuffer.Count < 16)
                    _sendAutoResetEvent.WaitOne();
                else
                {
                    lock (_sendSyncContext)
                    {
                        _sendBuffer.CopyTo(0, buffer, 0, 16);
                        _sendBuffer.RemoveRange(0, 16);
                    }

                    _session.Enqueue(buffer);
                }
            }
        }

        private void StartThreads()
        {
            _receiveHandlerThread = new Thread(Receive);
            _sendHandlerThread = new Thread(Send);

            _receiveHandlerThread.Start();
            _sendHandlerThread.Start();
        }

        private void ServerOnAccepted(Socket obj)
        {
            // Sessions are looked up by socket handle, and each accept replaces _session, so Send
            // queues frames only for the latest client.
            _session = _server.Sessions[obj.Handle];

            _session.Received += SessionOnReceived;
            _session.Sended += SessionOnSended;
            _session.CommunicationError += SessionOnCommunicationError;

            // Signals before the session starts, so ServerOnStarted can go on to StartThreads.
            _acceptAutoResetEvent.Set();

            _session.Start();
        }

        private void ServerOnStarted()
        {
            State = EServerState.Started;

            // Blocks the caller of this handler until a client is accepted.
            _acceptAutoResetEvent.WaitOne();

            StartThreads();

            Started?.Invoke();
        }

        private void ServerOnStopped()
        {
            State = EServerState.Stopped;

            DisposeThreads();

            // Reset so that the next start waits for a new accept instead of reusing an earlier
            // signal.
            _acceptAutoResetEvent.Reset();

            Stopped?.Invoke();
        }

        private void SessionOnCommunicationError(Socket arg1, SocketException arg2)
        {
            // Any socket error on the session stops the whole server, and then the user is told.
            Stop();

            MessageBox.Show("Произошла ошибка сервера (еще не нашел варика обработки) - сервер будет остановлен");
        }

        private void SessionOnReceived(byte[] obj)
        {
            lock (_receiveSyncContext)
                _receivedBuffer.AddRange(obj);

            // Signals only once a full frame is buffered, so partial data waits for more bytes.
            if (_receivedBuffer.Count >= 16)
                _receiveAutoResetEvent.Set();
        }

        private void SessionOnSended(byte[] obj)
        {
            Sended?.Invoke(obj);
        }

        #endregion
        #endregion
    }
}
