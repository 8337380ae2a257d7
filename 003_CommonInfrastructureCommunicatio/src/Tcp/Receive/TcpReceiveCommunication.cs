/*
 * Receives bytes on a TCP session socket from a background thread and hands them to Received
 * subscribers, either as each read arrives or cut into fixed-size packages. Start creates and
 * starts the thread. The loop reads whatever Available reports under SyncRoot, appends it to a
 * private buffer and drains whole packages from its front. Stop closes the socket under the same
 * lock, waits for the thread and then drops the socket.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Sockets;
using System.Threading;
using CommonInfrastructure.Communication.Channels;

namespace CommonInfrastructure.Communication.Sockets.Tcp.Receive
{
    public class TcpReceiveCommunication : TcpCommunication, IReceiver
    {
        private Thread _receivingThread;
        private List<byte> _buffer;

        public int ReceiveTimeout { get; set; }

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

        public int PackageSize { get; set; }

        public event Action<byte[]> Received;

        public event Action DataAvailable;

        public TcpReceiveCommunication(Socket socket, int packageSize = 0) : base(socket)
        {
            PackageSize = packageSize;
            _buffer = new List<byte>();
        }

        /// <summary>
        /// Reads exactly the bytes the socket reports as available, so with nothing pending the
        /// array is empty; a SocketException is reported through CommunicationError and also yields
        /// an empty array.
        /// </summary>
        public byte[] Receive()
        {
            try
            {
                lock (SyncRoot)
                {
                    var buffer = new byte[Socket.Available];

                    Socket.Receive(buffer);

                    return buffer;
                }
            }
            catch (SocketException e)
            {
                OnCommunicationError(e);
            }

            return new byte[0];
        }

        private void Receiving()
        {
            _buffer.Clear();

            while (true)
            {
                byte[] data;

                // The lock is re-entrant, so Receive taking SyncRoot again on this thread does not
                // block.
                lock (SyncRoot)
                {
                    if (!Socket.Connected)
                        return;
                    data = Receive();
                }


                if (data.Length == 0)
                    continue;

                _buffer.AddRange(data);

                // With PackageSize 4 and 10 buffered bytes this gives 2 packages of 4 and leaves 2
                // bytes for the next read; with PackageSize 0 the whole buffer goes out as one
                // package.
                var packages = PackageSize > 0 ? _buffer.Count / PackageSize : 1;
                for (var i = 0; i < packages; i++)
                {
                    var package = _buffer
                        .GetRange(0, PackageSize > 0 ? PackageSize : _buffer.Count)
                        .ToArray();

                    _buffer.RemoveRange(0, PackageSize > 0 ? PackageSize : _buffer.Count);

                    Received?.Invoke(package);
                }
            }
        }

        public override void Start()
        {
            _receivingThread = new Thread(Receiving);
            _buffer.Clear();
            _receivingThread.Start();
        }

        public override void Stop()
        {
            lock (SyncRoot)
            {
                if (Socket == null)
                    return;

                Socket.Close();
                Socket.Dispose();
            }

            // Socket is cleared only after Join, because the loop dereferences it.
            _receivingThread.Join();
            Socket = null;
        }
    }
}
