using System;
using System.Windows.Forms;

namespace FenleRio.Scan
{
    internal class WindowEventArgs : EventArgs
    {
        public WindowEventArgs(uint msg, IntPtr wParam, IntPtr lParam)
        {
            this.msg = msg;
            this.wParam = wParam;
            this.lParam = lParam;
        }

        public readonly uint msg;
        public readonly IntPtr wParam;
        public readonly IntPtr lParam;
    }

    internal delegate void WindowMessageEventHandler(WindowEventArgs arg);

    /// <summary>
    /// The hidden window whose handle the native layer posts its messages to.
    /// </summary>
    internal interface IScanWindow
    {
        IntPtr Hwnd { get; }
        event WindowMessageEventHandler WindowMessageEvent;
    }

    /// <summary>
    /// Owns the hidden window: created with the Scanner, destroyed by Dispose.
    /// </summary>
    internal class ScanWindowWrapper : IDisposable
    {
        public ScanWindowWrapper()
        {
            window = new ScanWindow();
        }

        private readonly ScanWindow window;

        public IScanWindow theWindow
        {
            get { return window; }
        }

        public void Dispose()
        {
            // Mono's DestroyHandle takes every window for a control's and throws
            // InvalidCastException; releasing detaches the window, so no message reaches it.
            window.ReleaseHandle();
        }

        private class ScanWindow : NativeWindow, IScanWindow
        {
            public ScanWindow()
            {
                // Mono's CreateHandle needs a caption.
                CreateHandle(new CreateParams { Caption = "ScanWindow" });
            }

            public IntPtr Hwnd
            {
                get { return Handle; }
            }

            public event WindowMessageEventHandler WindowMessageEvent;

            protected override void WndProc(ref Message m)
            {
                if (WindowMessageEvent != null)
                {
                    WindowMessageEvent(new WindowEventArgs((uint)m.Msg, m.WParam, m.LParam));
                }
                base.WndProc(ref m);
            }
        }
    }
}
