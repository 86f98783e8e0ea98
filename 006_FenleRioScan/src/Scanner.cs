/*
 * Wraps a native scanner library (APIWrapper) in a managed class that turns non-success ScanResult
 * codes into exceptions through BuildException. Every public method except Dispose holds
 * mutexCallScanAPI around its native call. The constructor creates a hidden window wrapper and
 * routes that window's messages into OnWindowMessage. The library posts insertion, removal, data
 * and CHS notifications to that window, and they are re-raised as this class's events. No public
 * call sets scannerHandle: it arrives in the lParam of an insertion message, so ScanInit and an
 * insertion must come before the device calls use a real handle. Dispose disables CHS, closes the
 * device and de-initializes the library.
 */
using System;
using System.Threading;
using System.Runtime.CompilerServices;
using FenleRio.Scan;

namespace FenleRio.Scan
{
    public partial class Scanner : IDisposable, IScanEventSource
    {
        #region constants

        /// <summary>
        /// SetSound maps these settings to a GRSTypes value. Enabled with a non-empty path gives
        /// GRS_WAVEFILE, enabled with an empty path gives GRS_MESSAGEBEEP, and disabled gives
        /// GRS_NONE.
        /// </summary>
        protected bool internalScanGoodReadSoundEnabled = true;
        /// <summary>
        /// Empty by default, so enabling the sound without setting a file selects the message beep.
        /// </summary>
        protected string internalScanGoodReadSoundFile = String.Empty;

        #endregion

        #region private variables

        /// <summary>
        /// Created unowned and held around each native call from the public methods and SetSound,
        /// so only one thread talks to the library at a time. It is closed in Dispose(true).
        /// </summary>
        protected Mutex mutexCallScanAPI = new Mutex(false);

        // Have we been disposed.
        protected Boolean disposed = false;

        // Handle of scanner that we're working with
        protected IntPtr scannerHandle = IntPtr.Zero;

        #endregion // private variables

        #region delegates

        /// <summary>
        /// Delegate that defines the Insertion event that the .NET
        /// application subscribes this class to.
        /// </summary>
        private ScannerInsertionEventHandler internalScannerInsertion;
        /// <summary>
        /// Delegate that defines the Removal event that the .NET
        /// application subscribes this class to.
        /// </summary>
        private ScannerRemovalEventHandler internalScannerRemoval;
        /// <summary>
        /// Delegate that defines the Decode event that the .NET
        /// application subscribes this class to.
        /// </summary>
        private ScannerDataEventHandler internalScannerData;

        /// <summary>
        /// Receives CHS notifications, which OnScannerCHSEvent raises from ScannerCHSMsg window
        /// messages.
        /// </summary>
        private ScannerCHSEventHandler internalScannerCHSEvent;


        #endregion // delegates

        #region internal state variables

        /// <summary>
        /// Becomes true only when ScanOpenDevice both opens the device and registers for data
        /// messages. It is cleared by ScanCloseDevice, by a failed data registration and by a
        /// removal notification.
        /// </summary>
        private bool innerIsDeviceOpen = false;
        /// <summary>
        /// Set when ScanInit succeeds, and cleared when ScanInit fails or ScanDeinit succeeds.
        /// </summary>
        private bool innerIsDeviceInitialized = false;

        #endregion // internal state variables

        #region internal classes/variables

        /// <summary>
        /// Owns the hidden window whose handle is given to the library as the target of its posted
        /// messages; it is disposed in Dispose(true).
        /// </summary>
        internal ScanWindowWrapper wrappedWindow = null;

        #endregion // internal classes/variables

        // Constructor
        public Scanner()
        {
            // The wrapper must exist before subscribing, because hiddenWindow reads its window.
            wrappedWindow = new ScanWindowWrapper();
            hiddenWindow.WindowMessageEvent += new WindowMessageEventHandler(
                OnWindowMessage);
        }

        // Destructor
        ~Scanner()
        {
            // On the finalizer path the managed objects (window wrapper, mutex) are left alone and
            // only the native shutdown calls run.
            Dispose(false);
        }

        /// <summary>
        /// Read-only view of innerIsDeviceOpen; it changes only through the open and close calls
        /// and removal messages.
        /// </summary>
        protected bool IsDeviceOpen
        {
            get { return innerIsDeviceOpen; }
        }
        
        protected bool IsDeviceInitialized
        {
            get { return innerIsDeviceInitialized; }
        } 

        /// <summary>
        /// ScanInit, ScanOpenDevice and ScanEnableCHS pass this window's Hwnd to the library as the
        /// destination for notifications.
        /// </summary>
        internal IScanWindow hiddenWindow
        {
            get { return wrappedWindow.theWindow; }
        }

        // Check to see if the scanner handle is valid before calling a function that requires it
        protected void validateScannerHandle()
        {
            if (scannerHandle == System.IntPtr.Zero)
            {
            }
        }


        // Build the exception for most use cases
        protected SocketScannerException BuildException(ScanResult s)
        {
            // The text is fetched first so that every exception carries the library's description
            // of the code.
            String textFromCode = GetScannerErrorText(s);
            // Three codes map to their own subclasses so callers can catch them separately; any
            // other failure becomes the base SocketScannerException.
            switch (s)
            {
                case ScanResult.SR_SCANNER_NOT_OPEN:
                    return new SocketScannerNotPresentException(s, textFromCode);
                case ScanResult.SR_WAVFILE_NOT_FOUND:
                    return new WAVFileNotFoundException(s, textFromCode);
                case ScanResult.SR_TOO_MANY_USERS:
                    return new SocketScannerInUseException(s, textFromCode);
                default:
                    return new SocketScannerException(s, textFromCode);
            }
        }


        // Internal method to actually dispose, or not.
        private void Dispose(bool disposing)
        {
            // Guard so that a repeated Dispose call skips the native shutdown.
            if (!disposed)
            {
                if (disposing)
                {
                    // Managed resources are released only on the explicit Dispose path, since
                    // during finalization they may already have been finalized.
                    wrappedWindow.Dispose();
                    mutexCallScanAPI.Close();
                }
                // Native teardown runs on both paths: CHS notifications are disabled, the device
                // is closed, then the library is de-initialized. The return codes of these three
                // calls are not checked.
                APIWrapper.ScanDisableCHS(scannerHandle);
                APIWrapper.ScanCloseDevice(scannerHandle);
                APIWrapper.ScanDeinit();
            }

            // Set outside the guard, so it stays true after any call.
            disposed = true;
        }

        /// <summary>
        /// Pushes the current good-read settings to the library. Both property setters call it, so
        /// each change takes effect at once.
        /// </summary>
        protected void SetSound()
        {
            // Every branch below overwrites this initial value.
            GRSTypes grsType = GRSTypes.GRS_MESSAGEBEEP;

            if (internalScanGoodReadSoundEnabled)
            {
                // For example, enabled with a path such as "ok.wav" selects GRS_WAVEFILE, while
                // enabled with String.Empty selects GRS_MESSAGEBEEP.
                grsType = (ScanGoodReadSoundFile.Length > 0) ? GRSTypes.GRS_WAVEFILE : GRSTypes.GRS_MESSAGEBEEP;
            }
            else
            {
                grsType = GRSTypes.GRS_NONE;
            }

            validateScannerHandle();
            mutexCallScanAPI.WaitOne();
            try
            {
                // The stored file path is passed whichever type was chosen.
                ScanResult s = (ScanResult)APIWrapper.ScanSetGoodReadSound(scannerHandle, grsType, internalScanGoodReadSoundFile);
                if (s != ScanResult.SR_SUCCESS)
                {
                    // If the library reports SR_WAVFILE_NOT_FOUND, BuildException turns it into
                    // WAVFileNotFoundException.
                    throw BuildException(s);
                }
            }
            finally
            {
                // Released in finally so that a thrown exception does not leave the mutex held and
                // block later calls.
                mutexCallScanAPI.ReleaseMutex();
            }
        }

        #region public methods

        /// <summary>
        /// Implements the Dispose() interface function for IDisposable interface.
        /// </summary>
        public void Dispose()
        {
            /* Take yourself off the Finalization queue
             * to prevent finalization code for this object
             * from executing a second time.
             */
            Dispose(true);
            // Dispose(true) has already released everything, so the finalizer is not needed.
            GC.SuppressFinalize(this);
        }



        /// <summary>
        /// The setter stores the field before calling SetSound, so the field keeps the new value
        /// even when SetSound throws.
        /// </summary>
        public bool ScanGoodReadSoundEnabled
        {
            get { return internalScanGoodReadSoundEnabled; }
            set { internalScanGoodReadSoundEnabled = value; SetSound(); }
        }

        /// <summary>
        /// Setting an empty string while the sound is enabled switches the library to the message
        /// beep.
        /// </summary>
        public string ScanGoodReadSoundFile
        {
            get { return internalScanGoodReadSoundFile; }
            set { internalScanGoodReadSoundFile = value; SetSound(); }
        }

        /// <summary>
        /// ScanInit initializes the LLAPI interface. It will
        /// be called by the application at the time of startup.
        /// </summary>
        public void ScanInit()
        {
            mutexCallScanAPI.WaitOne();
            try
            {
                // The hidden window's handle and the two message numbers tell the library where to
                // post insertion and removal notifications. These reach OnWindowMessage, and an
                // insertion message supplies scannerHandle.
                ScanResult s = (ScanResult)(APIWrapper.ScanInit(hiddenWindow.Hwnd, (uint)WindowMessages.ScannerInsertionMsg, (uint)WindowMessages.ScannerRemovalMsg));

                switch (s)
                {
                    case ScanResult.SR_SUCCESS:
                        innerIsDeviceInitialized = true;
                        // If a scanner is already connected the serial interface driver will post a
                        // ScannerInsertionMessage message from within its ScanInit call, so the hScanner
                        // variable will have been filled in before we get here (hopefully).
                        break;
                    default:
                        innerIsDeviceInitialized = false;
                        // The flag is cleared before throwing so that a failed init is never
                        // reported as initialized.
                        throw (BuildException(s));
                }
            }
            finally
            {
                mutexCallScanAPI.ReleaseMutex();
            }
        }

        /// <summary>
        /// ScanDeinit de-initializes LLAPI, releasing resources
        /// held by the library. Generally it will be called by 
        /// the application at the time of shutdown.
        /// </summary>
        public void ScanDeinit()
        {
            mutexCallScanAPI.WaitOne();
            try
            {
                ScanResult s = (ScanResult)(APIWrapper.ScanDeinit());

                switch (s)
                {
                    case ScanResult.SR_SUCCESS:
                        innerIsDeviceInitialized = false;
                        // The handle is dropped after de-initialization; only a later insertion
                        // message can set it again.
                        scannerHandle = IntPtr.Zero;
                        break;
                    default:
                        throw (BuildException(s));
                }
            }
            finally
            {
                mutexCallScanAPI.ReleaseMutex();
            }
        }

        /// <summary>
        /// ScanOpenDevice opens the device and requests data events.
        /// </summary>
        public void ScanOpenDevice()
        {
            validateScannerHandle();
            mutexCallScanAPI.WaitOne();
            try
            {
                // scannerHandle comes from the last insertion message. It is IntPtr.Zero if none
                // has arrived since construction or the last successful ScanDeinit.
                ScanResult s = (ScanResult)(APIWrapper.ScanOpenDevice(scannerHandle));

                switch (s)
                {
                    case ScanResult.SR_SUCCESS:
                        // Request that we get Scan_Data messages, cancelling any previous request.
                        s = (ScanResult)(APIWrapper.ScanRequestDataEvents(scannerHandle,
                            hiddenWindow.Hwnd, (uint)WindowMessages.ScannerDataMsg));

                        // innerIsDeviceOpen becomes true only when both the open and the data
                        // registration succeed.
                        switch (s)
                        {
                            case ScanResult.SR_SUCCESS:
                                innerIsDeviceOpen = true;
                                break;
                            default:
                                innerIsDeviceOpen = false;
                                throw BuildException(s);
                        }
                        break;
                    default:
                        // A failed open throws without touching innerIsDeviceOpen.
                        throw BuildException(s);
                }
            }
            finally
            {
                mutexCallScanAPI.ReleaseMutex();
            }
        }

        /// <summary>
        /// Releases exclusive access to the scanner(s).
        ///	No special status or error code if no prior call to an open function.
        ///	ScanGetStatus will return SR_SCANNER_NOT_OPEN status until another open call is made.
        /// </summary>
        public void ScanCloseDevice()
        {
            mutexCallScanAPI.WaitOne();
            validateScannerHandle();
            try
            {
                ScanResult s = (ScanResult)(APIWrapper.ScanCloseDevice(scannerHandle));


                switch (s)
                {
                    case ScanResult.SR_SUCCESS:
                        // Only success clears the flag; a failing close throws and leaves the flag
                        // unchanged.
                        innerIsDeviceOpen = false;
                        break;
                    default:
                        throw BuildException(s);
                }
            }
            finally
            {
                mutexCallScanAPI.ReleaseMutex();
            }
        }

        /// <summary>
        /// Returns the library's code as it is instead of throwing, so callers can test for states
        /// such as SR_SCANNER_NOT_OPEN.
        /// </summary>
        public ScanResult ScanGetStatus()
        {
            mutexCallScanAPI.WaitOne();
            ScanResult s = (ScanResult)(APIWrapper.ScanGetStatus(scannerHandle));
            mutexCallScanAPI.ReleaseMutex();
            return s;
        }

        /// <summary>
        /// Triggers a scan.
        ///	The trigger can be cancelled with ScanAbort.
        /// </summary>
        public void ScanTrigger()
        {
            validateScannerHandle();
            mutexCallScanAPI.WaitOne();
            try
            {
                // No scan data comes back from this call. Data notifications arrive separately as
                // ScannerDataMsg messages, registered in ScanOpenDevice, and raise ScannerData.
                ScanResult s = (ScanResult)(APIWrapper.ScanTrigger(scannerHandle));

                switch (s)
                {
                    case ScanResult.SR_SUCCESS:
                        break;
                    default:
                        throw BuildException(s);
                }
            }
            finally
            {
                mutexCallScanAPI.ReleaseMutex();
            }
        }

        /// <summary>
        /// Aborts an in-progress trigger scan.
        /// </summary>
        public void ScanAbort()
        {
            validateScannerHandle();
            mutexCallScanAPI.WaitOne();
            try
            {
                ScanResult s = (ScanResult)(APIWrapper.ScanAbort(scannerHandle));

                switch (s)
                {
                    case ScanResult.SR_SUCCESS:
                        break;
                    default:
                        throw BuildException(s);
                }
            }
            finally
            {
                mutexCallScanAPI.ReleaseMutex();
            }
        }

        public void ScanEnableCHS()
        {
            mutexCallScanAPI.WaitOne();
            try
            {
                // This call passes the hidden window's handle rather than scannerHandle; CHS
                // notifications then arrive as ScannerCHSMsg messages.
                ScanResult s = (ScanResult)(APIWrapper.ScanEnableCHS(hiddenWindow.Hwnd, (uint)WindowMessages.ScannerCHSMsg));

                switch (s)
                {
                    case ScanResult.SR_SUCCESS:
                        break;
                    default:
                        throw BuildException(s);
                }
            }
            finally
            {
                mutexCallScanAPI.ReleaseMutex();
            }
        }

        public void ScanDisableCHS()
        {
            validateScannerHandle();
            mutexCallScanAPI.WaitOne();
            try
            {
                // Disabling takes scannerHandle, whereas enabling took the window handle.
                ScanResult s = (ScanResult)(APIWrapper.ScanDisableCHS(scannerHandle));

                switch (s)
                {
                    case ScanResult.SR_SUCCESS:
                        break;
                    default:
                        throw BuildException(s);
                }
            }
            finally
            {
                mutexCallScanAPI.ReleaseMutex();
            }
        }


        public bool IsScannerConnected()
        {
            int i = 0;

            mutexCallScanAPI.WaitOne();
            // The library returns an int; only exactly 1 counts as connected, so any other value
            // reads as false.
            i = APIWrapper.IsScannerConnected();
            mutexCallScanAPI.ReleaseMutex();

            return (i==1);
        }


        /// <summary>
        /// Sends a raw command buffer through the library with the given Timeout, holding the mutex
        /// and converting a failure code into an exception.
        /// </summary>
        unsafe public void ScanSendCmdtoCHS(byte[] paramIn, int Timeout)
        {    
            validateScannerHandle();
            mutexCallScanAPI.WaitOne();
            try
            {
                // Pins the array so the garbage collector cannot move it during the native call.
                // Indexing element 0 throws for a null or empty array before anything is sent, and
                // the finally block still releases the mutex.
                fixed (byte* paramInArray = &paramIn[0])
                {
                    // The length is passed separately because the library receives only a raw
                    // pointer.
                    ScanResult s = (ScanResult)(APIWrapper.ScanSendCmdtoCHS(scannerHandle, paramInArray, (uint)paramIn.Length, Timeout));

                    switch (s)
                    {
                        case ScanResult.SR_SUCCESS:
                            break;
                        default:
                            throw BuildException(s);
                    }
                }
            }
            finally
            {
                mutexCallScanAPI.ReleaseMutex();
            }
        }

        #endregion // public methods



        #region event setup

        /// <summary>
        /// Custom accessors keep handlers in private delegates so the On… methods can invoke them
        /// directly. Synchronized locks on the instance, so subscribe and unsubscribe calls from
        /// different threads run one at a time.
        /// </summary>
        public event ScannerInsertionEventHandler ScannerInsertion
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { internalScannerInsertion += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { internalScannerInsertion -= value; }
        }
        public event ScannerRemovalEventHandler ScannerRemoval
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { internalScannerRemoval += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { internalScannerRemoval -= value; }
        }
        public event ScannerDataEventHandler ScannerData
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { internalScannerData += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { internalScannerData -= value; }
        }
        public event ScannerCHSEventHandler ScannerCHSEvent
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { internalScannerCHSEvent += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { internalScannerCHSEvent -= value; }
        }

        #endregion

        #region event handlers

        //called by ScanWindowWrapper window when dealing with non-control messages
        internal void OnWindowMessage(WindowEventArgs arg)
        {
            // Dispatches the library's posted messages by number; any other message is ignored.
            switch (arg.msg)
            {
                case (uint)WindowMessages.ScannerInsertionMsg:
                    // For insertion and removal messages, lParam carries the scanner handle.
                    ScannerEventArgs bsargs = new ScannerEventArgs((IntPtr)arg.lParam);
                    OnScannerInsertion(bsargs);
                    break;
                case (uint)WindowMessages.ScannerRemovalMsg:
                    ScannerEventArgs crargs = new ScannerEventArgs((IntPtr)arg.lParam);
                    OnScannerRemoval(crargs);
                    break;
                case (uint)WindowMessages.ScannerDataMsg:
                    OnScannerData();
                    break;
                case (uint)WindowMessages.ScannerCHSMsg:
                    // For CHS messages the event code is in wParam; it is narrowed to 32 bits and
                    // cast to CHSEvents.
                    ScannerCHSEventArgs ceargs = new ScannerCHSEventArgs((CHSEvents)((IntPtr)(arg.wParam)).ToInt32());
                    OnScannerCHSEvent(ceargs);
                    break;

                default:
                    break;
            }
        }

        //called by window wrapper 
        internal void OnScannerInsertion(ScannerEventArgs args)
        {
            // Stored before the handlers run, so a subscriber can call ScanOpenDevice from inside
            // the insertion event.
            scannerHandle = args.hScanner;
            // With no subscribers the delegate is null, so the check avoids a
            // NullReferenceException.
            if (internalScannerInsertion != null)
            {
                internalScannerInsertion(args);
            }
        }
        /// <summary>
        /// Clears the open flag but leaves scannerHandle as it was; handlers receive the handle
        /// carried by the removal message.
        /// </summary>
        internal void OnScannerRemoval(ScannerEventArgs args)
        {
            // The message source no longer has a valid handle.
            innerIsDeviceOpen = false;

            if (internalScannerRemoval != null)
            {
                internalScannerRemoval(args);
            }
        }
        /// <summary>
        /// Raises ScannerData with no arguments, since the data message carries nothing this class
        /// passes on.
        /// </summary>
        internal void OnScannerData()
        {
            if (internalScannerData != null)
            {
                internalScannerData();
            }
        }


        /// <summary>
        /// Forwards the CHSEvents value decoded in OnWindowMessage to any subscribers.
        /// </summary>
        internal void OnScannerCHSEvent(ScannerCHSEventArgs args)
        {

            if (internalScannerCHSEvent != null)
            {
                internalScannerCHSEvent(args);
            }
        }


        #endregion // event handlers
    }
}
