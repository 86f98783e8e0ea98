using System;

namespace FenleRio.Scan
{
    /// <summary>
    /// Thrown when a scanner client is already open and another client
    /// attempts to open the scanner.
    /// </summary>
    public class SocketScannerInUseException : SocketScannerException
    {
        /// <summary>
        /// Built by Scanner.BuildException when the native call returns SR_TOO_MANY_USERS.
        /// </summary>
        internal SocketScannerInUseException() : base() { }
        internal SocketScannerInUseException(ScanResult code, String message) : base(code, message) { }
    }

    /// <summary>
    /// Thrown when a scanner client is not present.
    /// </summary>
    public class SocketScannerNotPresentException : SocketScannerException
    {
        /// <summary>
        /// Built by Scanner.BuildException for SR_SCANNER_NOT_OPEN.
        /// </summary>
        internal SocketScannerNotPresentException() : base() { }
        internal SocketScannerNotPresentException(ScanResult code, String message) : base(code, message) { }
    }

    /// <summary>
    /// Thrown when a good read sound file can't be found.
    /// </summary>
    public class WAVFileNotFoundException : SocketScannerException
    {
        /// <summary>
        /// Built by Scanner.BuildException for SR_WAVFILE_NOT_FOUND.
        /// </summary>
        internal WAVFileNotFoundException() : base() { }
        internal WAVFileNotFoundException(ScanResult code, String message) : base(code, message) { }
    }
}
