/*
 * Drives a networked barcode reader through the reader SDK. Connect opens a ReaderAccessor whose
 * callback, ReceiveData, drops quick duplicates, heartbeats and error replies and queues valid
 * codes. Enable starts a background thread that drains that queue into BarcodeScannedEvent and the
 * base scan event. On every cycle the same thread checks the connection, by heartbeat timing or by
 * idle time, and HandleReconnect replaces the accessor when a check fails. Settings read after
 * each successful connection set the heartbeat mode and byte pattern, and no received data is
 * processed until that read has finished once.
 */
using Keyence.AutoID.SDK;
using Newtonsoft.Json;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;

namespace TELMEDOR.Lib.Scanner.KeyenceScanner {
    /// <summary>
    /// Keyence reader driver; all ReaderAccessor use on the receive path, connect and connectivity
    /// checks is serialized through ReaderAccessorLock.
    /// </summary>
    public sealed class KeyenceScanner : Scanner {
        #region Members and Properties
        /// <summary>
        /// Created up front so that the first Connect has an accessor to disconnect and dispose;
        /// Connect and HandleReconnect later replace it.
        /// </summary>
        [JsonIgnore]
        ReaderAccessor ReaderAccessor { get; set; } = new();
        /// <summary>
        /// Static, so every instance and DiscoverScannersStatic share one searcher and its NIC
        /// selection.
        /// </summary>
        [JsonIgnore]
        private static ReaderSearcher ReaderSearcher { get; set; } = new();
        /// <summary>
        /// Replaced on each Enable; cancelling it ends the queue thread that was started with its
        /// token.
        /// </summary>
        [JsonIgnore]
        private CancellationTokenSource cancellationTokenSource = new();
        private readonly object ReaderAccessorLock = new();

        // Necessary Scanner information
        [JsonProperty]
        public string ScannerModel { get; set; }
        [JsonProperty]
        public string IpAddress { get; set; }
        [JsonProperty]
        public ReadMode ReadMode { get; set; }
        /// <summary>
        /// Moved forward by heartbeats, heartbeat resets and Connect;
        /// CheckConnectivityWithHeartBeat measures the silence from here.
        /// </summary>
        private DateTime LastHeartBeat = DateTime.Now;
        /// <summary>
        /// Moved forward by each queued code and each successful idle probe;
        /// CheckConnectivityWithoutHeartBeat measures idle time from here.
        /// </summary>
        private DateTime LastDataInput = DateTime.Now;

        /// <summary>
        /// ReadSetting sends each member as its decimal value in a read command, so
        /// HeartBeatInterval becomes "RN,230".
        /// </summary>
        private enum ScannerSetting {
            IpAddress = 200,
            HeartBeatServer = 225,
            HeartBeatInterval = 230,
            HeartBeatReset = 231,
            HeartBeatData = 232,
            HeartBeatPrefix = 233,
            HeartBeatSuffix = 234,
        }

        /// <summary>
        /// Time of the previous packet, used for the 10 ms duplicate window in ReceiveData.
        /// </summary>
        private DateTime latestDataTimeStamp = DateTime.MinValue;
        [JsonIgnore]
        private ConcurrentQueue<BarcodeEventArgs> ScanQueue = new();
        private DateTime lastErrorCheck = DateTime.MinValue;
        /// <summary>
        /// Starts at MinValue so the first reconnect attempt is never held back by the throttle.
        /// </summary>
        private DateTime latestReconnectTry = DateTime.MinValue;

        /// <summary>
        /// Minutes without valid data before a reader with no heartbeat is probed.
        /// </summary>
        private double MaxTimeBetweenInput = 5; // in minutes
        /// <summary>
        /// Consecutive failed reconnects before OnErrorReceived is raised.
        /// </summary>
        private int connectionErrorMax = 12;
        /// <summary>
        /// Minimum gap between reconnect attempts, shared by HandleReconnect and both connectivity
        /// checks.
        /// </summary>
        private TimeSpan timeBetweenReconnects = TimeSpan.FromSeconds(5);
        #endregion

        #region Public Methods

        // keyence specific methods

        /// <summary>
        /// Send TriggerOn Command to the connected Barcode Scanner and PC
        /// </summary>
        /// <returns>The received response as string</returns>
        public string TriggerOn() {
            if (Enabled && Connected) {
                // The trigger reply goes through ReceiveData, so it is filtered and queued just
                // like data from the callback.
                string recvString = ReaderAccessor.ExecCommand("LON");
                ReceiveData(Encoding.UTF8.GetBytes(recvString));
                return recvString;
            }

            return string.Empty;
        }

        public void TriggerOff() {
            if (Enabled && Connected) {
                ReaderAccessor.ExecCommand("LOFF");
            }
        }

        /// <summary>
        /// Runs on each packet from the SDK callback and on TriggerOn replies. A packet identical
        /// to the previous one and less than 10 ms after it is dropped; the first drop in a run is
        /// reported, and the count is reported when different data arrives. Everything is dropped
        /// until the scanner settings have been fetched. After that, under the lock, an accessor
        /// error triggers a reconnect attempt, heartbeats are consumed, "ERROR" replies are
        /// reported, and anything else is queued as a UTF-8 string.
        /// </summary>
        private void ReceiveData(byte[] data) {
            if (data != null) {
                if (latestData != null) {
                    TimeSpan timeDiff = DateTime.Now.Subtract(latestDataTimeStamp);
                    // Example: the same bytes 4 ms after the previous packet are skipped; the same
                    // bytes 15 ms later fall to the else branch and are processed.
                    if (data.SequenceEqual(latestData) && timeDiff.TotalMilliseconds < 10) {
                        skipCounter++;
                        if (!skipDuplicatesMessage) {
                            SendInformation($"Received duplicate data within {timeDiff.TotalMilliseconds:F2}ms. Skipping...");
                            skipDuplicatesMessage = true;
                        }

                        // Update the latestData and latestDataTimeStamp
                        latestData = new byte[data.Length];
                        Array.Copy(data, latestData, data.Length);
                        // The window is measured from the latest repeat, so a stream of repeats 4
                        // ms apart keeps being skipped however long it lasts.
                        latestDataTimeStamp = DateTime.Now;

                        return;
                    } else {
                        // Reached for different data, or for identical data outside the window;
                        // either one ends a run of skips.
                        if (skipCounter > 0) {
                            SendInformation($"Skipped {skipCounter} duplicates.");
                            skipCounter = 0;
                        }
                    }
                }

                // Update the latestData and latestDataTimeStamp
                latestData = new byte[data.Length];
                Array.Copy(data, latestData, data.Length);
                latestDataTimeStamp = DateTime.Now;
                skipDuplicatesMessage = false;
            }

            // DataFetched is set only by FetchScannerSettings, so heartbeats are dropped here as
            // well until the settings have been read.
            if (!DataFetched) {
                SendInformation("Received data before scanner information could be fetched. Skipping...");
                return;
            }

            string tobeQueued = string.Empty;

            try {
                lock (ReaderAccessorLock) {
                    // HandleReconnect can return at once because of its 5-second throttle, which
                    // leaves the error in place for the next check.
                    if (ReaderAccessor.LastErrorInfo != ErrorCode.Success) {
                        SendInformation($"An error occured: {ReaderAccessor.LastErrorInfo}");
                        HandleReconnect(ReaderAccessor.LastErrorInfo);
                    }

                    // Data is dropped whenever the accessor still reports an error, whether or not
                    // a reconnect was tried.
                    if (ReaderAccessor.LastErrorInfo != ErrorCode.Success) {
                        SendInformation("Error couldn't be handled. Skipping this data...");
                        return;
                    }

                    if (data == null) {
                        SendInformation("Received data is null");
                        return;
                    } else if (data is not null && data.Length == 0) {
                        // Empty data is not rejected; it goes on with an empty string and can be
                        // queued as an empty code.
                        SendInformation("Received data is empty (but not null).");
                    }

                    if (data != null && data.Length > 0) {
                        tobeQueued = Encoding.UTF8.GetString(data);
                    }

                    // Check if this is a heartbeat 
                    if (HeartBeatActive) {
                        // With a null pattern every packet counts as a heartbeat; an empty pattern
                        // matches only empty data.
                        if (HeartBeatBytes == null || data.SequenceEqual(HeartBeatBytes)) {
                            HandleHeartBeat();
                            return;
                        }
                    }

                    // With reset enabled, any non-heartbeat data also pushes the heartbeat timeout
                    // back.
                    if (HeartBeatActive && HeartBeatReset) {
                        // reset heart beat because we received something
                        ResetHeartBeat();
                    }

                    // Error replies are reported but neither queued nor counted as input for the
                    // idle check.
                    if (tobeQueued.StartsWith("ERROR")) {
                        SendInformation("Received 'ERROR': " + Encoding.UTF8.GetString(data));
                        return;
                    }
                    LastDataInput = DateTime.Now;

                    // This data seems to be valid
                    QueueCode(tobeQueued);
                }
            } catch (Exception ex) {
                // Exceptions are reported through information events and not rethrown into the SDK
                // callback.
                SendInformation("An unexpected error occured on receiving a code: " + ex.Message);
                SendInformation($"Inner exception: {ex.InnerException}");
                SendInformation($"Stacktrace: {ex.StackTrace}");
            }
        }

        private void ResetHeartBeat() {
            SendInformation($"HeartBeat reset.");
            LastHeartBeat = DateTime.Now;
        }

        private void HandleHeartBeat() {
            SendInformation($"HeartBeat received.");
            LastHeartBeat = DateTime.Now;
        }

        /// <summary>
        /// Disposes the old accessor and connects a new one, then refetches settings only on
        /// success; the heartbeat timer is reset either way so the checker does not fire at once.
        /// </summary>
        public override bool Connect() {
            // The lock keeps the receive path and the connectivity checks off the accessor while
            // it is replaced.
            lock (ReaderAccessorLock) {
                ReaderAccessor.Disconnect();
                ReaderAccessor.Dispose();

                ReaderAccessor = new ReaderAccessor(IpAddress);
                // ReceiveData is registered here as the data callback of the new accessor.
                Connected = ReaderAccessor.Connect(ReceiveData);
            }

            if (Connected) {
                FetchScannerSettings();
            }
            LastHeartBeat = DateTime.Now;
            return Connected;
        }

        /// <summary>
        /// The three properties below are set only from successful reads in FetchScannerSettings; a
        /// failed read keeps the previous value.
        /// </summary>
        private bool HeartBeatActive { get; set; }
        private int HeartBeatInterval { get; set; }
        private bool HeartBeatReset { get; set; }

        /// <summary>
        /// Compared byte for byte with incoming packets; set on every settings fetch.
        /// </summary>
        private byte[] HeartBeatBytes { get; set; }

        /// <summary>
        /// Sends "RN,&lt;setting number&gt;" with a 1000 ms trigger timeout and parses the reply
        /// with ScannerReturnValue. A failed read always echoes the command and the raw reply, and
        /// verbose adds a summary line.
        /// </summary>
        private ScannerReturnValue<T> ReadSetting<T>(ScannerSetting setting, bool verbose = true) {
            string readcommand = $"RN,{setting:D}";
            string result = ReaderAccessor.ExecCommand(readcommand, triggerTimeout: 1000);

            ScannerReturnValue<T> value = new(result);

            if (!value.Success) {
                SendInformation(readcommand);
                SendInformation(result);
            }

            if (verbose) {
                SendInformation($"Setting read: {setting}. Success: {value.Success}, Value: {value.Value}");
            }

            return value;
        }

        /// <summary>
        /// Must run after a connection, because it reads over the current accessor. DataFetched is
        /// set last, so an exception from a read or the hex conversion leaves it unchanged.
        /// </summary>
        private void FetchScannerSettings() {
            ScannerReturnValue<bool> heartBeatReset = ReadSetting<bool>(ScannerSetting.HeartBeatReset);
            if (heartBeatReset.Success) {
                HeartBeatReset = heartBeatReset.Value;
            }
            ScannerReturnValue<bool> heartBeatActive = ReadSetting<bool>(ScannerSetting.HeartBeatServer);
            if (heartBeatActive.Success) {
                HeartBeatActive = heartBeatActive.Value;
            }
            ScannerReturnValue<int> heartBeatInterval = ReadSetting<int>(ScannerSetting.HeartBeatInterval);
            if (heartBeatInterval.Success) {
                HeartBeatInterval = heartBeatInterval.Value;
            }
            ScannerReturnValue<string> heartBeatPrefix = ReadSetting<string>(ScannerSetting.HeartBeatPrefix);
            ScannerReturnValue<string> heartBeatData = ReadSetting<string>(ScannerSetting.HeartBeatData);
            ScannerReturnValue<string> heartBeatSuffix = ReadSetting<string>(ScannerSetting.HeartBeatSuffix);
            // A failed read leaves its part null, which adds nothing to the string. Example:
            // prefix "AB", data "CD" and suffix "EFFF" give "ABCDEFFF", and the pattern becomes AB
            // CD EF.
            byte[] heartBeatBytes = Convert16HexToByteArray(heartBeatPrefix.Value + heartBeatData.Value + heartBeatSuffix.Value);
            HeartBeatBytes = heartBeatBytes;

            SendInformation("HeartBeat signal: " + Encoding.UTF8.GetString(heartBeatBytes));

            SendInformation($"Finished fetching necessary scanner configuration.");
            DataFetched = true;
        }

        /// <summary>
        /// Turns pairs of hex digits into bytes, skipping each "FF" pair, and trims the array to
        /// the bytes written. Example: "ABFFCD" gives two bytes, AB and CD. Only upper-case "FF" is
        /// skipped; "ff" becomes 255.
        /// </summary>
        private byte[] Convert16HexToByteArray(string hexString) {
            // An odd length throws ArgumentException, which stops FetchScannerSettings before
            // DataFetched is set.
            if (hexString.Length % 2 == 1) {
                throw new ArgumentException("Hexstring doesn't have an even amount of characters.");
            }

            int NumberChars = hexString.Length / 2;
            var bytes = new byte[NumberChars];
            int currentByte = 0;
            for (int i = 0; i < NumberChars; i++) {
                var c = hexString.Substring(i * 2, 2);
                if (c != "FF") {
                    bytes[currentByte] = Convert.ToByte(c, 16);
                    currentByte++;
                }
            }
            Array.Resize(ref bytes, currentByte);

            return bytes;
        }

        /// <summary>
        /// The timestamp comes from the BarcodeEventArgs constructor, so it records when the code
        /// was queued.
        /// </summary>
        private void QueueCode(string code) {
            ScanQueue.Enqueue(new BarcodeEventArgs {
                ScanData = code,
                ScannerIpAddress = IpAddress,
                ScannerModel = ScannerModel,
                ScannerName = Name
            });
        }

        public override void Disable() {
            // TriggerOff runs first because it only sends while Enabled is still true.
            TriggerOff();
            Enabled = false;
            cancellationTokenSource.Cancel();
        }

        /// <summary>
        /// Only the accessor disconnect is inside the try; an exception from TriggerOff reaches the
        /// caller.
        /// </summary>
        public override bool Disconnect() {
            TriggerOff();
            try {
                lock (ReaderAccessorLock) {
                    ReaderAccessor.Disconnect();
                }

                Connected = false;

                return true;
            } catch (Exception) {
                return false;
            }
        }

        public override List<Scanner> DiscoverScanners() {
            return DiscoverScannersStatic();
        }

        /// <summary>
        /// Searches each network interface in turn with a 30 s timeout, blocking and polling every
        /// 100 ms until that search ends. Results without an IP address are skipped. The returned
        /// scanners are unconnected and not enabled.
        /// </summary>
        public static List<Scanner> DiscoverScannersStatic() {
            List<Scanner> resultList = new();

            ReaderSearcher.TimeoutMs = 30000;

            List<NicSearchResult> nicList = ReaderSearcher.ListUpNic();
            if (nicList is null) {
                return resultList;
            }


            for (int i = 0; i < nicList.Count; i++) {
                ReaderSearcher.SelectedNicSearchResult = nicList[i];

                ReaderSearcher.Start(result => {
                    if (string.IsNullOrWhiteSpace(result.IpAddress)) {
                        return;
                    }

                    resultList.Add(new KeyenceScanner {
                        Name = result.ReaderName,
                        IpAddress = result.IpAddress,
                        ScannerModel = result.ReaderModel,
                    });
                });

                while (ReaderSearcher.IsSearching) {
                    Thread.Sleep(100);
                }
            }

            return resultList;
        }


        public override Task<List<Scanner>> DiscoverScannersAsync() {
            return DiscoverScannersAsyncStatic();
        }

        /// <summary>
        /// Runs the blocking static search on a thread-pool thread.
        /// </summary>
        public Task<List<Scanner>> DiscoverScannersAsyncStatic() {
            return Task.Run(() => {
                return DiscoverScannersStatic();
            });
        }

        public override void Dispose() {
            // The queue thread ends too, so it neither polls nor reconnects the disposed reader.
            cancellationTokenSource.Cancel();
            ReaderAccessor.Dispose();
        }

        /// <summary>
        /// Each call starts a new queue thread with a fresh token; the thread of an earlier call
        /// is stopped, so Disable stops the one thread that runs.
        /// </summary>
        public override void Enable() {
            cancellationTokenSource.Cancel();
            cancellationTokenSource = new();
            Thread t = new(BarcodeQueueHandler);
            t.Start(cancellationTokenSource.Token);
            Enabled = true;
        }

        /// <summary>
        /// Returns true and sends nothing to the reader; SendRejected does the same.
        /// </summary>
        public override bool SendAccepted() {
            return true;
        }

        public override bool SendCustom(object data) {
            // Only string commands are sent, and only while connected and enabled; the reply goes
            // out as an information event, and true is returned in every case.
            if (data is string command && Connected && Enabled) {
                string result = ReaderAccessor.ExecCommand(command);
                SendInformation(result);
            }

            return true;
        }

        public override bool SendRejected() {
            return true;
        }

        /// <summary>
        /// Packs assembly version, types, location and the SDK load check into one
        /// ScannerInformation.
        /// </summary>
        public override ScannerInformation GetScannerInformation() {
            var assembly = typeof(KeyenceScanner).Assembly;
            var (available, message) = IsAvailable();
            return new ScannerInformation(assembly.GetName().Version, assembly.GetTypes(), typeof(KeyenceScanner), assembly.Location, available, message);
        }

        /// <summary>
        /// The driver works only where the reader SDK assembly it was built against loads.
        /// </summary>
        public static (bool, string) IsAvailable() {
            var sdk = typeof(KeyenceScanner).Assembly.GetReferencedAssemblies().First(a => a.Name == "Keyence.AutoID.SDK");
            try {
                System.Reflection.Assembly.Load(sdk);
                return (true, string.Empty);
            } catch (Exception ex) {
                return (false, $"{sdk.Name} could not be loaded: {ex.Message}");
            }
        }
        #endregion

        #region Events, Private Methods, and C'tor
        public event BarcodeScannedEventHandler BarcodeScannedEvent;

        public event OnErrorReceivedHandler OnErrorReceived;
        private void RaiseOnErrorReceived(string error) {
            OnErrorReceived?.Invoke(this, new ErrorReceivedEventArgs(error));
        }

        public event OnInformationReceivedHandler OnInformationReceived;
        private void RaiseOnInformationReceived(string info) {
            OnInformationReceived?.Invoke(this, new InformationReceivedEventArgs(info));
        }

        ~KeyenceScanner() {
            cancellationTokenSource.Cancel();
        }

        public delegate void BarcodeScannedEventHandler(KeyenceScanner sender, BarcodeEventArgs e);

        public delegate void OnErrorReceivedHandler(object sender, ErrorReceivedEventArgs e);

        public delegate void OnInformationReceivedHandler(object sender, InformationReceivedEventArgs e);


        /// <summary>
        /// Callers hold ReaderAccessorLock. Runs at most once per 5 s and replaces the accessor
        /// with a new one for the same IP address. After either outcome, the queue thread discards
        /// all codes still queued. A success refetches the settings and resets the failure count.
        /// Every failure from the 12th on raises OnErrorReceived again, because the count is not
        /// reset until a reconnect succeeds.
        /// </summary>
        private void HandleReconnect(ErrorCode error) {
            if (DateTime.Now.Subtract(latestReconnectTry) < timeBetweenReconnects) {
                return;
            }

            latestReconnectTry = DateTime.Now;

            SendInformation($"Error: {error}");
            SendInformation($"Trying to reconnect at {latestReconnectTry}...");
            ReaderAccessor.Dispose();

            ReaderAccessor = new ReaderAccessor(IpAddress);
            bool reconnected = ReaderAccessor.Connect(ReceiveData);

            SendInformation("Reconnect was " + (reconnected ? "successful" : "not successful"));

            clearOnNext = true;
            if (reconnected) {
                SendInformation("Refetching scanner settings...");
                FetchScannerSettings();
                connectionErrorCounter = 0;
            } else {
                connectionErrorCounter++;
                SendInformation($"{connectionErrorCounter}. connection attempt failed.");
                if (connectionErrorCounter >= connectionErrorMax) {
                    RaiseOnErrorReceived($"Couldn't connect successfully after {connectionErrorMax} attempts. Exiting...");
                }
            }
        }

        /// <summary>
        /// Set by HandleReconnect and by rejected scans; the queue thread empties ScanQueue on its
        /// next cycle and then clears this flag.
        /// </summary>
        private bool clearOnNext = false;

        private byte[] latestData = null;
        private bool skipDuplicatesMessage = false;
        private int skipCounter = 0;

        /// <summary>
        /// Only ever set to true, so after the first fetch, data is never held back again.
        /// </summary>
        private bool DataFetched = false;

        private int connectionErrorCounter = 0;

        private void SendInformation(string info) {
            RaiseOnInformationReceived(info);
        }

        /// <summary>
        /// Both are called every cycle, and HeartBeatActive decides which one does any work.
        /// </summary>
        private void CheckConnectivity() {
            CheckConnectivityWithHeartBeat();
            CheckConnectivityWithoutHeartBeat();
        }

        private void CheckConnectivityWithoutHeartBeat() {
            if (HeartBeatActive) {
                // HeartBeat is active so we do not need to check connectivity withouth it
                return;
            }
            lock (ReaderAccessorLock) {
                // With MaxTimeBetweenInput at 5, a reader with no heartbeat that has sent no valid
                // data for just over 5 minutes is probed by reading its IP address setting.
                if (DateTime.Now.Subtract(LastDataInput).TotalMinutes > MaxTimeBetweenInput) {
                    // Check when the last reconnect try was and skip if there havent been 5 seconds in between
                    if (DateTime.Now.Subtract(latestReconnectTry) < timeBetweenReconnects) {
                        return;
                    }

                    SendInformation($"Did not receive any scans for {MaxTimeBetweenInput:N0} minutes. checking connectivity...");
                    ScannerReturnValue<string> value = ReadSetting<string>(ScannerSetting.IpAddress, false);
                    if (value.Success) {
                        SendInformation("Scanner is responsive!");
                        // A reply counts as input, so the next probe comes 5 minutes later at the
                        // earliest.
                        LastDataInput = DateTime.Now;
                        return;
                    }

                    SendInformation("Scanner did not respond to read. (CheckConnectivityWithoutHeartBeat)");
                    HandleReconnect(ReaderAccessor.LastErrorInfo);
                }
            }
        }

        private void CheckConnectivityWithHeartBeat() {
            // Check if HeartBeat is enabled for this scanner
            if (!HeartBeatActive) {
                // We can't check HeartBeat if it's not active
                return;
            }

            lock (ReaderAccessorLock) {
                // Check when the last heartbeat was received and if it's 5 seconds + hearbeat interval ago, check connectivity
                if (DateTime.Now.Subtract(LastHeartBeat).TotalSeconds > HeartBeatInterval + 5) {
                    // Check when the last reconnect try was and skip if there havent been 5 seconds in between
                    if (DateTime.Now.Subtract(latestReconnectTry) < timeBetweenReconnects) {
                        return;
                    }

                    SendInformation($"Stopped receiving heartbeats at {LastHeartBeat}");
                    SendInformation($"Sending request to hint for a lost connection...");

                    // The parsed value is ignored; the accessor's LastErrorInfo decides whether
                    // the connection is still good.
                    ReadSetting<string>(ScannerSetting.IpAddress);
                    if (ReaderAccessor.LastErrorInfo == ErrorCode.Success) {
                        // connection still ok, resetting the heartbeat timer
                        SendInformation($"Got response from server. Resetting HeartBeat timer.");
                        ResetHeartBeat();
                    } else {
                        SendInformation("Scanner error detected in CheckConnectivityWithHeartBeat.");
                        HandleReconnect(ReaderAccessor.LastErrorInfo);
                    }
                }
            }
        }

        /// <summary>
        /// Loops until the token is cancelled. Each cycle sleeps 50 ms, checks connectivity and
        /// delivers at most one queued code, so it delivers at most 20 codes per second. Exceptions
        /// are reported and the loop goes on.
        /// </summary>
        private void BarcodeQueueHandler(object cancellationToken) {
            CancellationToken ct = (CancellationToken)cancellationToken;

            while (!ct.IsCancellationRequested) {
                try {
                    Thread.Sleep(50);

                    CheckConnectivity();


                    // The clear runs before the dequeue, so codes queued before a reconnect or a
                    // rejection are never delivered.
                    if (clearOnNext) {
                        while (ScanQueue.TryDequeue(out _)) {
                        }
                        clearOnNext = false;
                    }
                    if (ScanQueue.Count == 0) {
                        continue;
                    }

                    if (!ScanQueue.TryDequeue(out BarcodeEventArgs result)) {
                        continue;
                    }

                    // The code is delivered to BarcodeScannedEvent before Enabled is checked, so
                    // after Disable one more code can still go out before the loop ends.
                    BarcodeScannedEvent?.Invoke(this, result);

                    if (!Enabled) {
                        break;
                    }

                    OnScanEventArgs scanEventArgs = new(
                        new ScanResult {
                            ScanData = result.ScanData,
                            ScanType = ScanType.DataMan470,
                            Timestamp = DateTime.Now,
                        }, null);
                    // A handler of the base scan event rejects the scan by setting ReturnData;
                    // null means accepted.
                    RaiseOnScanEvent(scanEventArgs);

                    if (scanEventArgs.ReturnData is null) {
                        SendAccepted();
                    } else {
                        SendRejected();
                        // With PromptOnError and HostAck set, a rejection also drops the rest of
                        // the queue on the next cycle.
                        if (PromptOnError && HostAck) {
                            clearOnNext = true;
                            SendAccepted();
                        }
                    }
                } catch (Exception ex) {
                    SendInformation("An unexpected error occured on handling a code: " + ex.Message);
                    SendInformation($"Inner exception: {ex.InnerException}");
                    SendInformation($"Stacktrace: {ex.StackTrace}");
                }
            }
        }

        /// <summary>
        /// Parses replies of the form "OK,RN,&lt;value&gt;", strips carriage returns and converts
        /// the value with the invariant culture. Example: "OK,RN,30\r" read as int gives 30. Any
        /// other reply, and an empty one, leaves Success false and Value at its default. A value
        /// that does not convert throws from the constructor.
        /// </summary>
        private class ScannerReturnValue<T> {
            private const string SUCCESS_START = "OK,RN,";

            public ScannerReturnValue(string returnValue) {
                if (string.IsNullOrWhiteSpace(returnValue)) {
                    Success = false;
                    Value = default;
                    return;
                }

                if (returnValue.StartsWith(SUCCESS_START)) {
                    var tempVal = returnValue.Substring(SUCCESS_START.Length);
                    tempVal = tempVal.Replace("\r", "");
                    Success = true;
                    // Convert.ChangeType parses only "true" or "false" into bool, so the reader's
                    // "1" and "0" are mapped first.
                    if (typeof(T) == typeof(bool)) {
                        if (tempVal == "1") {
                            tempVal = "true";
                        }

                        if (tempVal == "0") {
                            tempVal = "false";
                        }
                    }
                    Value = (T)Convert.ChangeType(tempVal, typeof(T), CultureInfo.InvariantCulture);
                    return;
                }
            }

            public bool Success { get; set; }
            public T Value { get; set; }
        }

        #endregion
    }
}
