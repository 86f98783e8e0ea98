using System;

namespace FenleRio.Scan
{
    /// <summary>
    /// Base of the scanner exceptions; its message tells the native result code.
    /// </summary>
    public class SocketScannerException : Exception
    {
        public SocketScannerException() : base() { }
        public SocketScannerException(ScanResult code, String message) : base(message) { }
    }

    /// <summary>
    /// Result codes of the native scanner API.
    /// </summary>
    public enum ScanResult
    {
        SR_SUCCESS,
        SR_INVALID_SCANNER_HANDLE,
        SR_SCANNER_NOT_OPEN,
        SR_WAVFILE_NOT_FOUND,
        SR_TOO_MANY_USERS,
        SR_NOT_INITIALIZED,
        SR_NO_DATA
    }

    /// <summary>
    /// Good read sound: none, the message beep, or a wave file.
    /// </summary>
    public enum GRSTypes
    {
        GRS_NONE,
        GRS_MESSAGEBEEP,
        GRS_WAVEFILE
    }

    /// <summary>
    /// Event codes of a cordless hand scanner, delivered in wParam of ScannerCHSMsg.
    /// </summary>
    public enum CHSEvents
    {
    }

    /// <summary>
    /// Messages the native layer posts to the hidden window (application range, WM_APP up).
    /// </summary>
    internal enum WindowMessages : uint
    {
        ScannerInsertionMsg = 0x8001,
        ScannerRemovalMsg,
        ScannerDataMsg,
        ScannerCHSMsg
    }

    public class ScannerEventArgs : EventArgs
    {
        public ScannerEventArgs(IntPtr hScanner) { this.hScanner = hScanner; }

        /// <summary>
        /// Handle of the inserted or removed scanner.
        /// </summary>
        public readonly IntPtr hScanner;
    }

    public class ScannerCHSEventArgs : EventArgs
    {
        public ScannerCHSEventArgs(CHSEvents chsEvent) { this.chsEvent = chsEvent; }

        public readonly CHSEvents chsEvent;
    }

    public delegate void ScannerInsertionEventHandler(ScannerEventArgs args);
    public delegate void ScannerRemovalEventHandler(ScannerEventArgs args);
    public delegate void ScannerDataEventHandler();
    public delegate void ScannerCHSEventHandler(ScannerCHSEventArgs args);

    /// <summary>
    /// The events a scanner raises to the application.
    /// </summary>
    public interface IScanEventSource
    {
        event ScannerInsertionEventHandler ScannerInsertion;
        event ScannerRemovalEventHandler ScannerRemoval;
        event ScannerDataEventHandler ScannerData;
        event ScannerCHSEventHandler ScannerCHSEvent;
    }
}
