/*
 * Sends queued bytes over a TCP session socket from a background thread in chunks of at most
 * PackageSize bytes. Enqueue appends to a shared list under SyncRoot and sets a reset event. The
 * sending thread waits on that event, sends the front chunk and raises Sended, then removes the
 * chunk and resets the event once the list is empty. Start must run before Enqueue because it
 * creates the event and the thread.
 */
using System;
using CommonInfrastructure.Communication.Channels;
using System.Net.Sockets;
using System.Collections.Generic;
using System.Threading;

namespace CommonInfrastructure.Communication.Sockets.Tcp.Send
{
    public class TcpSendCommunication : TcpCommunication, ISender
    {
        private Thread _sendingThread;
        private ManualResetEventSlim _manualResetEventSlim;

        public IEnumerable<byte> Data => _data;

        public int PackageSize { get; }

        public int SendTimeout => Socket.SendTimeout;

        public event Action<byte[]> Sended;

        private List<byte> _data;

        public TcpSendCommunication(Socket socket, int packageSize = 0) : base(socket)
        {
            // A packageSize of 0 or less falls back to the socket's send buffer size, so
            // PackageSize is positive after construction.
            PackageSize = packageSize > 0 ? packageSize : socket.SendBufferSize;
            _data = new List<byte>();
        }

        public void Enqueue(byte[] data)
        {
            lock (SyncRoot)
            {
                if (data.Length == 0)
                    return;

                _data.AddRange(data);

                _manualResetEventSlim.Set();
            }
        }

        public override void Start()
        {
            _sendingThread = new Thread(Sending);
            _manualResetEventSlim = new ManualResetEventSlim(false);
            _data.Clear();
            _sendingThread.Start();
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

            // Wakes a sender blocked on the event so it can reach its Connected check before Join.
            _manualResetEventSlim.Set();
            _sendingThread.Join();
            Socket = null;
        }

        /// <summary>
        /// Empty arrays are skipped; a SocketException is reported through CommunicationError
        /// rather than thrown, so the sending loop goes on.
        /// </summary>
        public void Send(byte[] data)
        {
            if (data.Length == 0)
                return;
            try
            {
                lock (SyncRoot)
                {
                    Socket.Send(data);
                }
            }
            catch (SocketException e)
            {
                OnCommunicationError(e);
            }
        }

        private void Sending()
        {
            while (true)
            {
                _manualResetEventSlim.Wait();
                List<byte> data;

                lock (SyncRoot)
                {
                    if (!Socket.Connected)
                        return;
                    // With PackageSize 1024 and 3000 queued bytes, rounds send 1024, 1024 and 952
                    // bytes, and the event is reset after the third.
                    data = PackageSize > 0
                        ? _data.Count >= PackageSize
                            ? _data.GetRange(0, PackageSize)
                            : _data.GetRange(0, _data.Count)
                        : _data.GetRange(0, _data.Count > Socket.SendBufferSize ? Socket.SendBufferSize : _data.Count);
                    Send(data.ToArray());
                }

                Sended?.Invoke(data.ToArray());


                // Removal waits until after Sended and counts the sent chunk, so bytes enqueued
                // meanwhile stay queued behind it.
                lock (SyncRoot)
                {
                    _data.RemoveRange(0, data.Count);

                    if (_data.Count == 0)
                        _manualResetEventSlim.Reset();
                }
            }
        }
    }
}
