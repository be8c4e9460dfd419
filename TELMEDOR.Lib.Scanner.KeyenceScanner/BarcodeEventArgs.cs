/*
 * Carries one decoded scan together with the name, model and IP address of the reader that
 * produced it; the timestamp is taken when the object is built.
 */
using System;

namespace TELMEDOR.Lib.Scanner.KeyenceScanner {
    public class BarcodeEventArgs : EventArgs {
        public string ScannerName;
        public string ScannerModel;
        public string ScannerIpAddress;
        public string ScanData;
        public bool Success;
        public DateTime Timestamp;

        public BarcodeEventArgs() {
            Timestamp = DateTime.Now;
        }

        /// <summary>
        /// One line for each field.
        /// </summary>
        public override string ToString() {
            // Prints only name, IP address and scan data, one per line; model, Success and
            // Timestamp are left out.
            return $"ScannerName: {ScannerName}\n" +
                $"ScannerIpAddress: {ScannerIpAddress}\n" +
                $"ScanData: {ScanData}\n";
        }
    }
}
