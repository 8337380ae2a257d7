/*
 * Runs a full-duplex TCP session on two background threads that share one socket and one lock. The
 * receiving thread polls Available, sleeping ReceiveTimeout milliseconds when nothing is pending,
 * and raises Received per read or per ReceivePackageSize package. The sending thread waits on an
 * event that Enqueue sets, takes a chunk from the send buffer and sends it. Stop and Dispose
 * cancel the shared token and set the event so the sender wakes, then join both threads; a socket
 * error ends the thread that hit it after CommunicationError is raised.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using CommonInfrastructure.Communication.Channels;
using System.Net.Sockets;

namespace CommonInfrastructure.Communication.Sockets.Tcp.TwoWay
{
    public class TcpTwoWayCommunication : TcpCommunication, IReceiver, ISender, IDisposable
    {
        private List<byte> _receivingBuffer;
        private List<byte> _sendingBuffer;

        private Thread _receivingThread;
        private Thread _sendingThread;

        /// <summary>
        /// Created in Start, so Enqueue must not run before Start; it stays set while the send
        /// buffer holds at least one whole package.
        /// </summary>
        private ManualResetEventSlim _sendManualResetEventSlim;

        /// <summary>
        /// Created once per instance, so once Stop or Dispose cancels it, it stays cancelled.
        /// </summary>
        private CancellationTokenSource _cancellationTokenSource;

        private CancellationToken _cancellationToken;

        public bool IsDataAvailable
        {
            get
            {
                lock (SyncRoot)
                {
                    return Socket?.Available > 0;
                }
            }
        }

        /// <summary>
        /// Also the sleep between empty reads in Receiving, in milliseconds.
        /// </summary>
        public int ReceiveTimeout => Socket.ReceiveTimeout;

        public int ReceivePackageSize { get; }

        public int SendTimeout => Socket.SendTimeout;

        public int SendPackageSize { get; }

        public event Action DataAvailable;

        public event Action<byte[]> Received;

        public event Action<byte[]> Sended;

        public TcpTwoWayCommunication(Socket socket, int receivePackageSize = 0, int sendPackageSize = 0) : base(socket)
        {
            ReceivePackageSize = receivePackageSize;
            SendPackageSize = sendPackageSize;

            _receivingBuffer = new List<byte>();
            _sendingBuffer = new List<byte>();
            _cancellationTokenSource = new CancellationTokenSource();
        }

        /// <summary>
        /// Empty data is ignored. The sender is woken once the buffer holds a whole package of
        /// SendPackageSize bytes, so with size 0 any data wakes it.
        /// </summary>
        public void Enqueue(byte[] data)
        {
            if (data.Length == 0)
                return;

            lock (SyncRoot)
            {
                _sendingBuffer.AddRange(data);

                // With SendPackageSize 4, enqueuing 3 bytes leaves the sender asleep; one more
                // byte makes 4 and wakes it.
                if (_sendingBuffer.Count >= SendPackageSize)
                    _sendManualResetEventSlim.Set();
            }
        }

        /// <summary>
        /// A SocketException here is not caught but reaches the caller, which in Receiving ends the
        /// loop.
        /// </summary>
        public byte[] Receive()
        {
            lock (SyncRoot)
            {
                var buffer = new byte[Socket.Available];

                Socket.Receive(buffer);

                return buffer;
            }
        }

        private void Receiving()
        {
            _receivingBuffer.Clear();
            try
            {
                while (true)
                {
                    if (_cancellationToken.IsCancellationRequested)
                        return;

                    var data = Receive();

                    if (data.Length == 0)
                    {
                        // With ReceiveTimeout 0 this is Sleep(0), which only yields the thread
                        // before polling again.
                        Thread.Sleep(ReceiveTimeout);
                        continue;
                    }

                    if (ReceivePackageSize > 0)
                    {
                        _receivingBuffer.AddRange(data);

                        // With ReceivePackageSize 4 and 10 buffered bytes, 2 packages of 4 are
                        // raised and 2 bytes wait for the next read.
                        var packages = _receivingBuffer.Count / ReceivePackageSize;

                        while (packages > 0)
                        {
                            Received?.Invoke(_receivingBuffer.GetRange(0, ReceivePackageSize).ToArray());
                            _receivingBuffer.RemoveRange(0, ReceivePackageSize);
                            packages--;
                        }
                    }
                    else
                        Received?.Invoke((_receivingBuffer.Count > 0
                            ? _receivingBuffer.Concat(data).ToArray()
                            : data));
                }
            }
            catch (SocketException e)
            {
                OnCommunicationError(e);
            }
        }

        public void Send(byte[] data)
        {
            lock (SyncRoot)
            {
                Socket.Send(data);
            }
        }

        private void Sending()
        {
            try
            {
                while (true)
                {
                    _sendManualResetEventSlim.Wait();

                    // Checked after the wait because Stop sets the event only to wake this thread.
                    if (_cancellationToken.IsCancellationRequested)
                        return;

                    byte[] data;

                    lock (SyncRoot)
                    {
                        // With SendPackageSize 4 and 10 buffered bytes, a round sends 4 and keeps
                        // the event set with 6 left; the next sends 4 and resets it with 2 left,
                        // which wait for further Enqueue calls.
                        if (SendPackageSize > 0)
                        {
                            data = _sendingBuffer.GetRange(0, SendPackageSize).ToArray();
                            _sendingBuffer.RemoveRange(0, SendPackageSize);

                            if (_sendingBuffer.Count < SendPackageSize)
                                _sendManualResetEventSlim.Reset();
                        }
                        else
                        {
                            data = _sendingBuffer.ToArray();
                            _sendingBuffer.Clear();
                            _sendManualResetEventSlim.Reset();
                        }
                    }

                    // The chunk has already left the buffer, so a later round never sends it
                    // again.
                    Send(data);

                    // ToArray hands subscribers a separate copy of the sent bytes.
                    Sended?.Invoke(data.ToArray());
                }
            }
            catch (SocketException e)
            {
                OnCommunicationError(e);
            }
        }

        public override void Start()
        {
            // A fresh event is made per Start; the token is re-read from the one source made in
            // the constructor.
            _sendManualResetEventSlim = new ManualResetEventSlim(false);
            _receivingThread = new Thread(Receiving);
            _sendingThread = new Thread(Sending);
            _cancellationToken = _cancellationTokenSource.Token;

            _receivingThread.Start();
            _sendingThread.Start();
        }

        /// <summary>
        /// Cancel comes before Set, so the woken sending thread sees cancellation and returns
        /// instead of sending. A session that was not started, or is stopped again, has no
        /// threads to wait for.
        /// </summary>
        public override void Stop()
        {
            _cancellationTokenSource.Cancel();
            _sendManualResetEventSlim?.Set();
            _receivingThread?.Join();
            _sendingThread?.Join();
            _receivingThread = null;
            _sendingThread = null;
        }

        /// <summary>
        /// Does what Stop does, then closes the socket; the thread fields are not cleared here.
        /// </summary>
        public void Dispose()
        {
            _cancellationTokenSource.Cancel();
            _sendManualResetEventSlim?.Set();
            _receivingThread?.Join();
            _sendingThread?.Join();
            Socket?.Close();
        }
    }
}
