/*
 * Carries an error text to OnErrorReceived subscribers; it defaults to empty.
 */
using System;

namespace TELMEDOR.Lib.Scanner.KeyenceScanner {
    public class ErrorReceivedEventArgs : EventArgs {
        public string Error = string.Empty;

        public ErrorReceivedEventArgs() {
        }

        public ErrorReceivedEventArgs(string error) {
            Error = error;
        }
    }
}
