using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using CommonInfrastructure.Common.Helpers;
using CommonInfrastructure.Common.Loggers.Factories;
using CommonInfrastructure.Communication.Sockets.Tcp.TwoWay;
using CommonInfrastructure.Communication.Sockets.Tcp.Units;
using CommonInfrastructure.IO.Xml;
using Xunit;

namespace SyraVik.Workshop.Tests.Commons
{
    public class CommonsTests
    {
        private static int FreePort()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var port = ((IPEndPoint) listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        [Fact]
        public void TwoWayServerExchangesFramesWithAClient()
        {
            var port = FreePort();
            var server = new TcpTwoWayServer(new IPEndPoint(IPAddress.Loopback, port), int.MaxValue, 10, 1000, 16, 16, 1);
            TcpTwoWayCommunication session = null;
            byte[] received = null;
            var gotFrame = new ManualResetEventSlim();
            var started = new ManualResetEventSlim();
            var stopped = false;
            server.Accepted += socket =>
            {
                session = server.Sessions[socket.Handle];
                session.Received += data => { received = data; gotFrame.Set(); };
                session.Start();
            };
            server.Started += () => started.Set();
            server.Stopped += () => stopped = true;
            server.Start();

            using (var client = new System.Net.Sockets.TcpClient())
            {
                // The listener thread may not be listening yet.
                for (var tries = 0; !client.Connected; tries++)
                {
                    try { client.Connect(IPAddress.Loopback, port); }
                    catch (SocketException) when (tries < 50) { Thread.Sleep(20); }
                }
                var frame = Enumerable.Range(1, 16).Select(x => (byte) x).ToArray();
                client.GetStream().Write(frame, 0, 16);
                Assert.True(gotFrame.Wait(5000));
                Assert.Equal(frame, received);
                Assert.True(started.Wait(5000));

                session.Enqueue(frame.Reverse().ToArray());
                var answer = new byte[16];
                var read = 0;
                client.ReceiveTimeout = 5000;
                while (read < 16) read += client.GetStream().Read(answer, read, 16 - read);
                Assert.Equal(frame.Reverse().ToArray(), answer);

                // Stop closes the accepted client too.
                server.Stop();
                Assert.Equal(0, client.GetStream().Read(answer, 0, 16));
                Assert.Equal(0, server.CountConnections);
            }

            session.Dispose();
            Assert.True(stopped);

            // With a timeout and room for two, the client after the first is accepted too.
            port = FreePort();
            var two = new TcpTwoWayServer(new IPEndPoint(IPAddress.Loopback, port), 5000, 10, 1000, 16, 16, 2);
            two.Start();
            using (var first = new System.Net.Sockets.TcpClient())
            using (var second = new System.Net.Sockets.TcpClient())
            {
                for (var tries = 0; !first.Connected; tries++)
                {
                    try { first.Connect(IPAddress.Loopback, port); }
                    catch (SocketException) when (tries < 50) { Thread.Sleep(20); }
                }
                second.Connect(IPAddress.Loopback, port);
                for (var i = 0; i < 100 && two.CountConnections < 2; i++) Thread.Sleep(20);
                Assert.Equal(2, two.CountConnections);
            }
            two.Stop();
        }

        [Fact]
        public void StopWithoutClientEndsTheListener()
        {
            var server = new TcpTwoWayServer(new IPEndPoint(IPAddress.Loopback, FreePort()), int.MaxValue, 10, 1000, 16, 16, 1);
            var started = false;
            server.Started += () => started = true;
            server.Start();
            Thread.Sleep(100);
            server.Stop();
            Assert.False(started);

            // With the default timeout (0) the listener waits for its client with no limit.
            var unlimited = new TcpTwoWayServer(new IPEndPoint(IPAddress.Loopback, FreePort()));
            unlimited.Start();
            Thread.Sleep(1000);
            unlimited.Stop();
        }

        [Fact]
        public void IncomingChannelAnnouncesAConnection()
        {
            var port = FreePort();
            var channel = new CommonInfrastructure.Communication.Channels.IncomingChannel(new IPEndPoint(IPAddress.Loopback, port), 5000, 1);
            var accepted = new ManualResetEventSlim();
            channel.Accepted += socket => accepted.Set();
            var client = new System.Net.Sockets.TcpClient();
            var connect = new Thread(() => { Thread.Sleep(200); client.Connect(IPAddress.Loopback, port); });
            connect.Start();

            channel.Open();

            Assert.True(accepted.Wait(5000));
            connect.Join();
            client.Close();
            channel.Close();
        }

        public class Sample
        {
            public string Name { get; set; }
            public int Port { get; set; }
        }

        [Fact]
        public void XmlManagerSavesAndLoadsAnObjectAndARange()
        {
            var path = Path.GetTempFileName();
            var manager = new XmlManager<Sample>();
            manager.Save(path, new Sample { Name = "CAN1", Port = 10012 });
            var loaded = manager.Load(path);
            Assert.Equal("CAN1", loaded.Name);
            Assert.Equal(10012, loaded.Port);

            manager.SaveRange(path, new[] { new Sample { Port = 1 }, new Sample { Port = 2 } });
            Assert.Equal(new[] { 1, 2 }, manager.LoadRange(path).Select(x => x.Port));
            // A range file is not a single object.
            Assert.Throws<InvalidOperationException>(() => manager.Load(path));
            File.Delete(path);
        }

        [Fact]
        public void TextFileLoggerFlushesQueuedLinesToItsFile()
        {
            var folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(folder);
            var previous = Environment.CurrentDirectory;
            Environment.CurrentDirectory = folder;
            try
            {
                var logger = new TextFileLoggerFactory().Create();
                for (var i = 0; i < 7; i++) logger.Write("line " + i);
                Assert.Equal("", ReadShared(Path.Combine(folder, "1.txt")));
                logger.Write("line 7");
                var lines = ReadShared(Path.Combine(folder, "1.txt")).Split(new[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries);
                Assert.Equal(Enumerable.Range(0, 8).Select(i => "line " + i), lines);

                // A disposed logger closes its file, so the next one can append to it.
                ((IDisposable) logger).Dispose();
                var next = new TextFileLoggerFactory().Create();
                for (var i = 8; i < 16; i++) next.Write("line " + i);
                Assert.Equal(16, ReadShared(Path.Combine(folder, "1.txt")).Split(new[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries).Length);
                ((IDisposable) next).Dispose();
            }
            finally
            {
                Environment.CurrentDirectory = previous;
            }
        }

        private static string ReadShared(string path)
        {
            using (var stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            using (var reader = new StreamReader(stream))
                return reader.ReadToEnd();
        }

        [Fact]
        public void HelpersRules()
        {
            Assert.Equal(25, HexHelper.ToDecimal(0x25));
            Assert.Equal(59, HexHelper.ToDecimal(0x59));
            Assert.True(HexHelper.IsHex('F'));
            Assert.False(HexHelper.IsHex('g'));

            Assert.Equal(0x100UL, BitwiseHelper.Shift(0x10UL, 4));
            Assert.Equal(0x1U, BitwiseHelper.Shift(0x10U, -4));
            Assert.Equal(new byte[] { 2, 3 }, BitwiseHelper.Subarray(new byte[] { 1, 2, 3, 4 }, 1, 2));
            Assert.Throws<ArgumentOutOfRangeException>(() => BitwiseHelper.Subarray(new byte[] { 1, 2 }, 1, 2));
            Assert.Throws<ArgumentException>(() => BitwiseHelper.Subarray(new byte[0], 0, 0));

            Assert.Equal("cba", StringHelper.Revers("abc"));
            Assert.Equal("debca", StringHelper.ReversBySegments("abcde", 2));
            Assert.Throws<InvalidOperationException>(() => StringHelper.Revers(""));
            Assert.Throws<InvalidOperationException>(() => StringHelper.ReversBySegments("ab", 3));
        }
    }
}
