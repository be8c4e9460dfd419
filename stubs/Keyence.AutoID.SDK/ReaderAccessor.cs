// Stand-in for the reader maker's SDK (Keyence.AutoID.SDK), which no registry serves. It holds only
// the members the driver calls and talks plain TCP to a reader: commands and their replies on the
// command port, data the reader pushes on the data port (command port + 1). Every message ends with
// CR. The command port is 9003 unless KEYENCE_READER_PORT names another.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace Keyence.AutoID.SDK
{
    public enum ErrorCode
    {
        Success,
        OpenFailed,
        Closed,
        Timeout,
    }

    public class ReaderAccessor : IDisposable
    {
        public static int CommandPort
            => int.TryParse(Environment.GetEnvironmentVariable("KEYENCE_READER_PORT"), out var port) ? port : 9003;

        private readonly object commandLock = new object();
        private TcpClient command;
        private TcpClient data;
        private bool disposed;

        public string IpAddress { get; set; }
        public ErrorCode LastErrorInfo { get; private set; } = ErrorCode.Success;

        public ReaderAccessor() { }

        public ReaderAccessor(string ipAddress)
        {
            IpAddress = ipAddress;
        }

        /// <summary>
        /// A disposed accessor connects no more; a new one takes its place.
        /// </summary>
        public bool Connect(Action<byte[]> receive)
        {
            if (disposed)
                throw new ObjectDisposedException(nameof(ReaderAccessor));
            Disconnect();
            try
            {
                command = Open(IpAddress, CommandPort, 3000);
                data = Open(IpAddress, CommandPort + 1, 3000);
            }
            catch (Exception)
            {
                Disconnect();
                LastErrorInfo = ErrorCode.OpenFailed;
                return false;
            }
            LastErrorInfo = ErrorCode.Success;
            var link = data;
            new Thread(() => ReceiveLoop(link, receive)) { IsBackground = true }.Start();
            return true;
        }

        internal static TcpClient Open(string host, int port, int timeoutMs)
        {
            var client = new TcpClient();
            if (!client.ConnectAsync(host, port).Wait(timeoutMs) || !client.Connected)
            {
                client.Dispose();
                throw new IOException($"No reader answers at {host}:{port}.");
            }
            return client;
        }

        private void ReceiveLoop(TcpClient link, Action<byte[]> receive)
        {
            var message = new List<byte>();
            var buffer = new byte[4096];
            try
            {
                var stream = link.GetStream();
                int read;
                while ((read = stream.Read(buffer, 0, buffer.Length)) > 0)
                {
                    for (int i = 0; i < read; i++)
                    {
                        if (buffer[i] != '\r') { message.Add(buffer[i]); continue; }
                        if (message.Count > 0) receive?.Invoke(message.ToArray());
                        message.Clear();
                    }
                }
            }
            catch (Exception) { }
            // The reader closed the link or it broke; a link closed by Disconnect is no error.
            if (link == data) LastErrorInfo = ErrorCode.Closed;
        }

        public string ExecCommand(string command, int triggerTimeout = 3000)
        {
            lock (commandLock)
            {
                if (this.command == null)
                {
                    LastErrorInfo = ErrorCode.Closed;
                    return string.Empty;
                }
                try
                {
                    var stream = this.command.GetStream();
                    var request = Encoding.ASCII.GetBytes(command + "\r");
                    stream.Write(request, 0, request.Length);
                    stream.ReadTimeout = triggerTimeout;
                    var reply = new StringBuilder();
                    int b;
                    while ((b = stream.ReadByte()) != '\r')
                    {
                        if (b < 0) throw new IOException("Link closed.");
                        reply.Append((char)b);
                    }
                    LastErrorInfo = ErrorCode.Success;
                    return reply.ToString();
                }
                catch (IOException ex) when (ex.InnerException is SocketException se && se.SocketErrorCode == SocketError.TimedOut)
                {
                    // The late reply would answer the next command: this link is spent.
                    this.command.Dispose();
                    this.command = null;
                    LastErrorInfo = ErrorCode.Timeout;
                    return string.Empty;
                }
                catch (Exception)
                {
                    LastErrorInfo = ErrorCode.Closed;
                    return string.Empty;
                }
            }
        }

        public void Disconnect()
        {
            lock (commandLock)
            {
                var links = new[] { command, data };
                command = null;
                data = null;
                foreach (var link in links) link?.Dispose();
            }
        }

        public void Dispose()
        {
            disposed = true;
            Disconnect();
        }
    }
}
