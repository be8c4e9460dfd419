/*
 * Carries one informational message text for OnInformationReceived subscribers.
 */
namespace TELMEDOR.Lib.Scanner.KeyenceScanner {
    public class InformationReceivedEventArgs {
        public InformationReceivedEventArgs(string info) {
            Info = info;
        }

        public string Info { get; }
    }
}
