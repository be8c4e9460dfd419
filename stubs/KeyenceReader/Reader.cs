// Stand-in for a Keyence network reader (the device), listening on its IP address setting (200,
// 127.0.0.1) only. Command port (KEYENCE_READER_PORT, else 9003): "RN,<number>" answers
// "OK,RN,<value>" from its settings, "LON" the next of its codes (or ERROR), "LOFF" "OK,LOFF",
// "SEARCH" "OK,SEARCH,<ip>,<name>,<model>". Data port (command port + 1): pushes every code a user
// gives it, and heartbeats while setting 225 is 1. A user gives codes as lines on its standard input,
// as lines to its control port (command port + 2), or with "KeyenceReader push <code>".
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace KeyenceReader
{
    public class Reader
    {
        private readonly Dictionary<string, string> settings;
        private readonly List<TcpListener> listeners = new List<TcpListener>();
        private readonly List<TcpClient> dataClients = new List<TcpClient>();
        private readonly List<TcpClient> commandClients = new List<TcpClient>();
        private int nextCode;
        private volatile bool running;

        public List<string> Commands { get; } = new List<string>();
        public int CommandLinks => commandLinks;
        public int DataLinks { get { lock (dataClients) return dataClients.Count; } }
        private int commandLinks;

        public Reader(Dictionary<string, string> settings)
        {
            this.settings = settings;
        }

        public static Dictionary<string, string> LoadSettings(string path)
            => File.ReadAllLines(path)
                .Where(l => l.Contains('=') && !l.TrimStart().StartsWith("#"))
                .ToDictionary(l => l.Substring(0, l.IndexOf('=')).Trim(), l => l.Substring(l.IndexOf('=') + 1).Trim());

        public string Setting(string key) => settings.TryGetValue(key, out var value) ? value : null;

        public void Start(int commandPort)
        {
            running = true;
            var address = IPAddress.Parse(Setting("200") ?? "127.0.0.1");
            Listen(address, commandPort, ServeCommands);
            Listen(address, commandPort + 1, client => { lock (dataClients) dataClients.Add(client); });
            Listen(address, commandPort + 2, ServeControl);
            new Thread(HeartBeat) { IsBackground = true }.Start();
        }

        public void Stop()
        {
            running = false;
            foreach (var listener in listeners) listener.Stop();
            listeners.Clear();
            lock (dataClients)
            {
                foreach (var client in dataClients.Concat(commandClients)) client.Dispose();
                dataClients.Clear();
                commandClients.Clear();
            }
        }

        private void Listen(IPAddress address, int port, Action<TcpClient> serve)
        {
            var listener = new TcpListener(address, port);
            listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
            listener.Start();
            listeners.Add(listener);
            new Thread(() =>
            {
                try
                {
                    while (running)
                    {
                        var client = listener.AcceptTcpClient();
                        new Thread(() => serve(client)) { IsBackground = true }.Start();
                    }
                }
                catch (SocketException) { }
                catch (ObjectDisposedException) { }
            }) { IsBackground = true }.Start();
        }

        private static IEnumerable<byte[]> Lines(TcpClient client)
        {
            var stream = client.GetStream();
            var line = new List<byte>();
            int b;
            while (true)
            {
                try { b = stream.ReadByte(); } catch (Exception) { yield break; }
                if (b < 0) yield break;
                if (b == '\r' || b == '\n')
                {
                    if (line.Count > 0) yield return line.ToArray();
                    line.Clear();
                }
                else line.Add((byte)b);
            }
        }

        private void ServeCommands(TcpClient client)
        {
            Interlocked.Increment(ref commandLinks);
            lock (dataClients) commandClients.Add(client);
            using (client)
            {
                foreach (var command in Lines(client).Select(Encoding.UTF8.GetString))
                {
                    lock (Commands) Commands.Add(command);
                    var reply = Encoding.ASCII.GetBytes(Answer(command) + "\r");
                    try { client.GetStream().Write(reply, 0, reply.Length); } catch (IOException) { break; }
                }
            }
            lock (dataClients) commandClients.Remove(client);
            Interlocked.Decrement(ref commandLinks);
        }

        private void ServeControl(TcpClient client)
        {
            using (client)
                foreach (var code in Lines(client)) Push(code);
        }

        public string Answer(string command)
        {
            var fields = command.Split(',');
            switch (fields[0])
            {
                case "RN":
                    var value = fields.Length > 1 ? Setting(fields[1]) : null;
                    return value is null ? "ER,RN,22" : "OK,RN," + value;
                case "LON":
                    var codes = (Setting("codes") ?? "").Split(';', StringSplitOptions.RemoveEmptyEntries);
                    // Codes come from the codes setting in turn, wrapping round after the last,
                    // where a real reader decodes what its camera sees. With no codes the answer
                    // is ERROR.
                    return codes.Length == 0 ? "ERROR" : codes[nextCode++ % codes.Length];
                case "LOFF":
                    return "OK,LOFF";
                case "SEARCH":
                    return $"OK,SEARCH,{Setting("200")},{Setting("name")},{Setting("model")}";
                default:
                    return $"ER,{fields[0]},00";
            }
        }

        public void Push(string code) => Push(Encoding.UTF8.GetBytes(code));

        private void Push(byte[] message)
        {
            var framed = message.Concat(new[] { (byte)'\r' }).ToArray();
            lock (dataClients)
            {
                foreach (var client in dataClients.ToList())
                {
                    try { client.GetStream().Write(framed, 0, framed.Length); }
                    catch (Exception) { dataClients.Remove(client); }
                }
            }
        }

        public byte[] HeartBeatBytes()
        {
            var hex = (Setting("233") ?? "") + (Setting("232") ?? "") + (Setting("234") ?? "");
            return Enumerable.Range(0, hex.Length / 2).Select(i => hex.Substring(i * 2, 2))
                .Where(pair => pair != "FF").Select(pair => Convert.ToByte(pair, 16)).ToArray();
        }

        private void HeartBeat()
        {
            while (running)
            {
                int.TryParse(Setting("230"), out var seconds);
                Thread.Sleep(TimeSpan.FromSeconds(Math.Max(seconds, 1)));
                if (running && Setting("225") == "1") Push(HeartBeatBytes());
            }
        }
    }

    public static class Program
    {
        public static int Main(string[] args)
        {
            int port = int.TryParse(Environment.GetEnvironmentVariable("KEYENCE_READER_PORT"), out var p) ? p : 9003;
            if (args.Length == 2 && args[0] == "push")
            {
                using var client = new TcpClient();
                client.Connect(IPAddress.Loopback, port + 2);
                var line = Encoding.UTF8.GetBytes(args[1] + "\r");
                client.GetStream().Write(line, 0, line.Length);
                return 0;
            }
            var file = args.Length > 0 ? args[0] : Path.Combine(AppContext.BaseDirectory, "reader.settings");
            var reader = new Reader(Reader.LoadSettings(file));
            reader.Start(port);
            Console.WriteLine($"Reader {reader.Setting("name")} ({reader.Setting("model")}) on {reader.Setting("200")}:{port}, data {port + 1}, control {port + 2}");
            string code;
            while ((code = Console.ReadLine()) != null)
                if (code.Length > 0) reader.Push(code);
            // Without standard input (started in the background) it serves until it is ended.
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }
    }
}
