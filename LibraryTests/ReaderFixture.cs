/*
 * Provides the reader double used by the scanner tests. TestReader starts a Reader on three
 * consecutive ports found free once per run and publishes the command port in KEYENCE_READER_PORT,
 * where ReaderAccessor.CommandPort reads it. A test may change the settings before the reader
 * starts. Parallel tests are turned off because all of them share Port and that variable.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using KeyenceReader;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace LibraryTests
{
    /// <summary>
    /// A reader stand-in on this test run's own ports, free when the run starts, with settings each
    /// test may change.
    /// </summary>
    public sealed class TestReader : IDisposable
    {
        /// <summary>
        /// Static, so it is computed once; every TestReader of the run uses the same three ports.
        /// </summary>
        public static readonly int Port = FreePorts();
        public Reader Reader { get; private set; }
        public Dictionary<string, string> Settings { get; } = new Dictionary<string, string>
        {
            ["name"] = "SR-TEST", ["model"] = "SR-2000", ["200"] = "127.0.0.1", ["225"] = "0", ["230"] = "1",
            ["231"] = "0", ["232"] = "4842", ["233"] = "FF", ["234"] = "FF", ["codes"] = "4711;4712",
        };

        public TestReader(Action<Dictionary<string, string>> change = null)
        {
            // Set before each start, so the scanner's accessor connects to this run's ports.
            Environment.SetEnvironmentVariable("KEYENCE_READER_PORT", Port.ToString());
            // The change runs before Start, so the reader answers with the changed settings from
            // its first command.
            change?.Invoke(Settings);
            Start();
        }

        /// <summary>
        /// Each start makes a new Reader over the same Settings dictionary, so a restarted reader
        /// keeps the test's changes.
        /// </summary>
        public void Start()
        {
            Reader = new Reader(Settings);
            Reader.Start(Port);
        }

        public void Dispose() => Reader.Stop();

        // Command, data and control port: another run's reader on them would take some of the links.
        private static int FreePorts()
        {
            // Asks the system for a free port, then checks that port + 1 and port + 2 can also be
            // bound. If either fails, it starts over with a new port.
            while (true)
            {
                var first = new TcpListener(IPAddress.Loopback, 0);
                first.Start();
                int port = ((IPEndPoint)first.LocalEndpoint).Port;
                first.Stop();
                try
                {
                    foreach (var next in new[] { port + 1, port + 2 })
                    {
                        var listener = new TcpListener(IPAddress.Loopback, next);
                        listener.Start();
                        listener.Stop();
                    }
                    return port;
                }
                catch (SocketException) { }
            }
        }

        /// <summary>
        /// Checks the condition every 20 ms until it holds or the time is up. It returns one final
        /// check, so a condition that turns true at the deadline still counts.
        /// </summary>
        public static bool WaitFor(Func<bool> condition, int seconds = 5)
        {
            var end = DateTime.Now.AddSeconds(seconds);
            while (!condition() && DateTime.Now < end) Thread.Sleep(20);
            return condition();
        }
    }
}
