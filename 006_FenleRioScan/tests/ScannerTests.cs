/*
 * Drives the Scanner end to end. Each test calls ScanInit, waits for the insertion message, and
 * then opens, triggers or misuses the device, checking the data or exceptions that come back.
 * Messages arrive only while Pump runs the message loop, so each wait is a Pump call followed by
 * an assert on the awaited flag.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using FenleRio.Scan;
using Xunit;

// The Scanner on the ScanAPI stand-in (stubs/ScanAPI): messages arrive through the message loop,
// so each test pumps it. Needs a display.
public class ScannerTests
{
    /// <summary>
    /// Pump gives up silently after 5000 ms, so the assert after each call is what reports a
    /// message that never came.
    /// </summary>
    private static void Pump(Func<bool> until)
    {
        Stopwatch watch = Stopwatch.StartNew();
        while (!until() && watch.ElapsedMilliseconds < 5000)
        {
            Application.DoEvents();
        }
    }

    [Fact]
    public void InsertionOpenTrigger_RaisesDataWithTheTagHeldToTheReader()
    {
        // This is set before the scan, and the data read back must equal it.
        Environment.SetEnvironmentVariable("SCANAPI_TAG", "E2003412B802");
        using (Scanner scanner = new Scanner())
        {
            IntPtr inserted = IntPtr.Zero;
            bool data = false;
            scanner.ScannerInsertion += args => inserted = args.hScanner;
            scanner.ScannerData += () => data = true;
            scanner.ScanInit();
            // The insertion is not raised inside ScanInit; it waits until the message loop runs.
            Assert.Equal(IntPtr.Zero, inserted);
            Pump(() => inserted != IntPtr.Zero);
            Assert.NotEqual(IntPtr.Zero, inserted);
            Assert.True(scanner.IsScannerConnected());

            scanner.ScanOpenDevice();
            scanner.ScanTrigger();
            Pump(() => data);
            Assert.True(data);
            Assert.Equal("E2003412B802", scanner.ScanGetData());
            scanner.ScanCloseDevice();
            scanner.ScanDeinit();
        }
    }

    [Fact]
    public void NativeErrorCodes_ComeBackAsTheirExceptions()
    {
        using (Scanner scanner = new Scanner())
        {
            scanner.ScanInit();
            // Before the insertion has been delivered there is no scanner handle.
            SocketScannerException ex = Assert.Throws<SocketScannerException>(() => scanner.ScanOpenDevice());
            Assert.Contains("handle", ex.Message);
            bool inserted = false;
            // Subscribing after ScanInit still catches the insertion, because it is delivered only
            // when Pump runs.
            scanner.ScannerInsertion += args => inserted = true;
            Pump(() => inserted);
            // Triggering with a handle but no open device must raise
            // SocketScannerNotPresentException.
            Assert.Throws<SocketScannerNotPresentException>(() => scanner.ScanTrigger());
            scanner.ScanOpenDevice();
            // A second open of the same device must report it as in use.
            Assert.Throws<SocketScannerInUseException>(() => scanner.ScanOpenDevice());
            Assert.Throws<WAVFileNotFoundException>(() => scanner.ScanGoodReadSoundFile = "/nonexistent/beep.wav");
            scanner.ScanCloseDevice();
            scanner.ScanDeinit();
        }
    }
}
