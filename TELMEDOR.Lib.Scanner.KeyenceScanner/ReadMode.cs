/*
 * Lists the read modes a scanner can be configured with; KeyenceScanner keeps one as a serialized
 * property.
 */
namespace TELMEDOR.Lib.Scanner.KeyenceScanner {
    public enum ReadMode {
        Standard,
        Continuous,
        Burst,
        Script
    }
}
