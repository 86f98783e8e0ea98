/*
 * Declares the native scanner library's functions for platform invoke. Each returns an int that
 * callers cast to ScanResult and compare with SR_SUCCESS. The functions that take a window handle
 * and message numbers tell the native layer which window to post insertion, removal, data and
 * cordless-scanner events to, and under which message numbers, so those events arrive through that
 * window's message loop.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace FenleRio.Scan
{
    /// <summary>
    /// The native scanner API, ScanAPI.dll. Each call returns a ScanResult code.
    /// </summary>
    internal static class APIWrapper
    {
        private const string ScanAPI = "ScanAPI.dll";

        [DllImport(ScanAPI)] public static extern int ScanInit(IntPtr hWnd, uint insertionMsg, uint removalMsg);
        [DllImport(ScanAPI)] public static extern int ScanDeinit();
        [DllImport(ScanAPI)] public static extern int ScanOpenDevice(IntPtr hScanner);
        [DllImport(ScanAPI)] public static extern int ScanCloseDevice(IntPtr hScanner);
        [DllImport(ScanAPI)] public static extern int ScanRequestDataEvents(IntPtr hScanner, IntPtr hWnd, uint dataMsg);
        [DllImport(ScanAPI)] public static extern int ScanGetStatus(IntPtr hScanner);
        [DllImport(ScanAPI)] public static extern int ScanTrigger(IntPtr hScanner);
        [DllImport(ScanAPI)] public static extern int ScanAbort(IntPtr hScanner);
        /// <summary>
        /// size goes in as the buffer's capacity in characters, and because it is passed by ref the
        /// native side may write it back.
        /// </summary>
        [DllImport(ScanAPI)] public static extern int ScanGetData(IntPtr hScanner, StringBuilder buffer, ref int size);
        [DllImport(ScanAPI)] public static extern int ScanEnableCHS(IntPtr hWnd, uint chsMsg);
        [DllImport(ScanAPI)] public static extern int ScanDisableCHS(IntPtr hScanner);
        [DllImport(ScanAPI)] public static extern int IsScannerConnected();
        /// <summary>
        /// Needs an unsafe context: the caller must keep cmd's bytes pinned, for example with
        /// fixed, for the whole call, and length counts those bytes.
        /// </summary>
        [DllImport(ScanAPI)] public static extern unsafe int ScanSendCmdtoCHS(IntPtr hScanner, byte* cmd, uint length, int timeout);
        [DllImport(ScanAPI, CharSet = CharSet.Ansi)] public static extern int ScanSetGoodReadSound(IntPtr hScanner, GRSTypes type, string file);
    }
}
