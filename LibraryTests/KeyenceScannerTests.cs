/*
 * Exercises a KeyenceScanner end to end against an in-process reader on loopback ports. Each test
 * starts a TestReader with chosen settings and builds a scanner whose three events fill the
 * queues. It then drives the reader by its Push method, its control port or scanner commands.
 * WaitFor polls until the expected event text shows up. The assertions compare the exact
 * information strings the scanner reports, the order of scans and the commands the reader logged.
 */
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using TELMEDOR.Lib.Scanner;
using TELMEDOR.Lib.Scanner.KeyenceScanner;
using Xunit;
using static LibraryTests.TestReader;

namespace LibraryTests
{
    public class KeyenceScannerTests
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so these queues start empty every time. They
        /// are filled from event handlers while the test thread reads them.
        /// </summary>
        private readonly ConcurrentQueue<string> scans = new ConcurrentQueue<string>();
        private readonly ConcurrentQueue<string> barcodes = new ConcurrentQueue<string>();
        private readonly ConcurrentQueue<string> infos = new ConcurrentQueue<string>();

        /// <summary>
        /// Both scan events are wired so a test can check that one code reaches each of them. For
        /// OnScanEvent the code is the nested ScanData.ScanData; for BarcodeScannedEvent it is the
        /// string itself.
        /// </summary>
        private KeyenceScanner NewScanner(string ip = "127.0.0.1")
        {
            var scanner = new KeyenceScanner { IpAddress = ip, Name = "test" };
            scanner.OnScanEvent += (s, e) => scans.Enqueue(e.ScanData.ScanData);
            scanner.BarcodeScannedEvent += (s, e) => barcodes.Enqueue(e.ScanData);
            scanner.OnInformationReceived += (s, e) => infos.Enqueue(e.Info);
            return scanner;
        }

        [Fact]
        public void ConnectFetchesTheReaderSettings()
        {
            // Setting 225 = "1" turns the reader's heartbeats on and 230 sets their interval. The
            // heartbeat bytes are built from 233 + 232 + 234 with every "FF" pair dropped, so with
            // the default FF ends only 232's bytes remain, and they give the expected "HeartBeat
            // signal" text.
            using var reader = new TestReader(s => { s["225"] = "1"; s["230"] = "7"; s["232"] = "414243"; });
            var scanner = NewScanner();
            Assert.True(scanner.Connect());
            Assert.Contains("Setting read: HeartBeatServer. Success: True, Value: True", infos);
            Assert.Contains("Setting read: HeartBeatInterval. Success: True, Value: 7", infos);
            Assert.Contains("HeartBeat signal: ABC", infos);
            // Shows that connecting asks the reader for setting 234 by an RN command.
            Assert.Contains("RN,234", reader.Reader.Commands);
            scanner.Disconnect();

            Assert.False(NewScanner("127.0.0.2").Connect());
        }

        [Fact]
        public void PushedCodeReachesBothEventsAndTheFiltersHold()
        {
            using var reader = new TestReader(s => s["225"] = "1");
            var scanner = NewScanner();
            scanner.Connect();
            scanner.Enable();

            // A code given on the control port comes through byte for byte, decoded as UTF-8.
            using (var control = new TcpClient("127.0.0.1", Port + 2)) control.GetStream().Write(Encoding.UTF8.GetBytes("Grüße\r"));
            Assert.True(WaitFor(() => scans.Contains("Grüße")));
            Assert.Contains("Grüße", barcodes);

            // The same data twice within 10 ms is one scan; heartbeat data and ERROR are no scans.
            reader.Reader.Push("TWICE\rTWICE");
            // Counts as heartbeat data, as the "HeartBeat received." assertion below confirms.
            reader.Reader.Push("HB");
            reader.Reader.Push("ERROR 42");
            reader.Reader.Push("LAST");
            Assert.True(WaitFor(() => scans.Contains("LAST")));
            // Exactly three entries in this order prove that the duplicate, the heartbeat and the
            // ERROR reply were all dropped, and that the UTF-8 code kept its umlaut.
            Assert.Equal(new[] { "Grüße", "TWICE", "LAST" }, scans.ToArray());
            Assert.Contains("HeartBeat received.", infos);
            scanner.Disable();
            scanner.Disconnect();
        }

        [Fact]
        public void DataBeforeTheSettingsAreFetchedIsSkipped()
        {
            // Default settings have 225 = "0", so no heartbeat interferes with the early data.
            using var reader = new TestReader();
            var scanner = NewScanner();
            // This info is raised while Connect is still fetching settings. Blocking the handler
            // here keeps the fetch unfinished until the early push has been seen and skipped.
            scanner.OnInformationReceived += (s, e) =>
            {
                if (e.Info.StartsWith("Setting read: HeartBeatReset"))
                {
                    // The reader takes the data link on a thread of its own.
                    WaitFor(() => reader.Reader.DataLinks > 0);
                    reader.Reader.Push("EARLY");
                    // Waits at most 2 s. If the skip message never comes, the assertion on it
                    // below fails instead.
                    WaitFor(() => infos.Any(i => i.StartsWith("Received data before")), 2);
                }
            };
            scanner.Connect();
            scanner.Enable();
            reader.Reader.Push("LATE");
            Assert.True(WaitFor(() => scans.Contains("LATE")));
            Assert.DoesNotContain("EARLY", scans);
            Assert.Contains("Received data before scanner information could be fetched. Skipping...", infos);
            scanner.Disable();
            scanner.Disconnect();
        }

        [Fact]
        public void TriggerAndCustomCommands()
        {
            using var reader = new TestReader();
            var scanner = NewScanner();
            scanner.Connect();
            // Before Enable the trigger returns an empty string. After it, LON answers with the
            // first entry of the default codes "4711;4712".
            Assert.Equal(string.Empty, scanner.TriggerOn());
            scanner.Enable();
            Assert.Equal("4711", scanner.TriggerOn());
            Assert.True(WaitFor(() => scans.Contains("4711")));
            scanner.TriggerOff();
            Assert.Contains("LOFF", reader.Reader.Commands);
            // The reply to a custom command comes back as an information event, here setting 200's
            // value.
            scanner.SendCustom("RN,200");
            Assert.Contains("OK,RN,127.0.0.1", infos);
            scanner.Disable();
            scanner.Disconnect();
        }

        [Fact]
        public void ReconnectsToAReaderThatComesBackAndGivesUpAfterTwelveTries()
        {
            // There is no using here: the test stops the reader, starts it again on the same port
            // (the reader binds with ReuseAddress), and finally stops it for good.
            var reader = new TestReader(s => s["225"] = "1");
            var scanner = NewScanner();
            var errors = new ConcurrentQueue<string>();
            scanner.OnErrorReceived += (s, e) => errors.Enqueue(e.Error);
            scanner.Connect();
            scanner.Enable();
            reader.Dispose();
            Assert.True(WaitFor(() => infos.Contains("1. connection attempt failed."), 15));
            reader.Start();
            Assert.True(WaitFor(() => infos.Contains("Reconnect was successful"), 15));
            Assert.Contains("Refetching scanner settings...", infos);
            // Two "Finished fetching" infos mean the settings were read at the first connect and
            // again after the reconnect. A data link must exist before the push, or the code would
            // reach no one.
            Assert.True(WaitFor(() => infos.Count(i => i.StartsWith("Finished fetching")) == 2 && reader.Reader.DataLinks > 0));
            reader.Reader.Push("AFTER");
            Assert.True(WaitFor(() => scans.Contains("AFTER")));

            reader.Dispose();
            // With the reader gone for good, the test allows up to 90 s for the twelve attempts to
            // run out.
            Assert.True(WaitFor(() => errors.Count > 0, 90));
            Assert.Equal("Couldn't connect successfully after 12 attempts. Exiting...", errors.First());
            scanner.Disable();
        }

        [Fact]
        public async Task DiscoveryListsTheReaderOfThisMachine()
        {
            using var reader = new TestReader();
            // Discovery goes through the searcher, which asks the reader on loopback for SEARCH.
            // Name, model and address come from the reader's settings, and Single demands exactly
            // one result.
            var found = new KeyenceScanner().DiscoverScanners().Cast<KeyenceScanner>().Single();
            Assert.Equal(("SR-TEST", "SR-2000", "127.0.0.1"), (found.Name, found.ScannerModel, found.IpAddress));

            var result = await new KeyenceScanner().DiscoverScannersAsync();
            Assert.Equal("SR-TEST", result.Cast<KeyenceScanner>().Single().Name);
        }

        [Fact]
        public void AfterDisableNoScanAndAfterDisconnectNoLink()
        {
            using var reader = new TestReader();
            var scanner = NewScanner();
            scanner.Connect();
            scanner.Enable();
            scanner.Disable();
            reader.Reader.Push("IGNORED");
            // Gives a wrongly delivered scan time to arrive before the queue is checked as empty.
            Thread.Sleep(300);
            Assert.Empty(scans);
            // Enabled again, the reader delivers scans again.
            scanner.Enable();
            reader.Reader.Push("RESUMED");
            Assert.True(WaitFor(() => scans.Contains("RESUMED")));
            scanner.Disable();

            Assert.True(scanner.Disconnect());
            Assert.False(scanner.Connected);
            scanner.Dispose();
            // Polled, because the reader lowers its command link count only once its serving
            // thread sees the link close.
            Assert.True(WaitFor(() => reader.Reader.CommandLinks == 0));
        }

        [Fact]
        public void DisposeOfAnEnabledScannerEndsItsQueueAndItsLink()
        {
            using var reader = new TestReader(s => s["225"] = "1");
            var scanner = NewScanner();
            scanner.Connect();
            scanner.Enable();
            scanner.Dispose();
            // Past the heartbeat's interval and margin (1 s + 5 s) no check misses it and reconnects.
            Assert.False(WaitFor(() => infos.Any(i => i.StartsWith("Stopped receiving heartbeats")), 8));
            Assert.Equal(0, reader.Reader.CommandLinks);
        }
    }
}
