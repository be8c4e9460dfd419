/*
 * Declares the operations a scanner offers: describing itself, connecting, enabling, and sending
 * accepted, rejected or custom replies.
 */
using System;

namespace TELMEDOR.Lib.Scanner
{
    interface IScanner : IDisposable
    {
        ScannerInformation GetScannerInformation();

        bool Connect();
        bool Disconnect();

        void Enable();
        void Disable();

        bool SendAccepted();
        bool SendRejected();
        bool SendCustom(object data);
    }
}
