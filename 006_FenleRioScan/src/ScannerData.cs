/*
 * Reads the data of the last scan from the native layer and maps native result codes to message
 * text. ScanGetData holds mutexCallScanAPI around the native call, so it never overlaps another
 * call made under that mutex, and passes any code other than SR_SUCCESS to BuildException.
 * GetScannerErrorText returns a sentence for each named code and a fallback for numbers the enum
 * does not name.
 */
using System;
using System.Text;

namespace FenleRio.Scan
{
    public partial class Scanner
    {
        /// <summary>
        /// Returns the data of the last read (the tag or barcode) after a ScannerData event.
        /// </summary>
        public string ScanGetData()
        {
            // The handle check comes before the wait, so if it throws, the mutex has not been
            // taken and the finally block that releases it is never reached.
            validateScannerHandle();
            mutexCallScanAPI.WaitOne();
            try
            {
                // There is room for 256 characters, and size passes that limit to the native side.
                StringBuilder data = new StringBuilder(256);
                int size = data.Capacity;
                ScanResult s = (ScanResult)(APIWrapper.ScanGetData(scannerHandle, data, ref size));
                if (s != ScanResult.SR_SUCCESS)
                {
                    throw BuildException(s);
                }
                return data.ToString();
            }
            finally
            {
                // This sits in finally so that the mutex is released even when BuildException's
                // exception leaves the method.
                mutexCallScanAPI.ReleaseMutex();
            }
        }

        protected static String GetScannerErrorText(ScanResult s)
        {
            switch (s)
            {
                case ScanResult.SR_SUCCESS:
                    return "Success.";
                case ScanResult.SR_INVALID_SCANNER_HANDLE:
                    return "The scanner handle is not valid: no scanner has been inserted.";
                case ScanResult.SR_SCANNER_NOT_OPEN:
                    return "The scanner is not open.";
                case ScanResult.SR_WAVFILE_NOT_FOUND:
                    return "The good read sound file was not found.";
                case ScanResult.SR_TOO_MANY_USERS:
                    return "The scanner is already open by another client.";
                case ScanResult.SR_NOT_INITIALIZED:
                    return "The scanner API is not initialized.";
                case ScanResult.SR_NO_DATA:
                    return "No data has been read.";
                default:
                    // A code outside the named values, for example 42, gives "Unknown scanner
                    // error 42."
                    return "Unknown scanner error " + (int)s + ".";
            }
        }
    }
}
