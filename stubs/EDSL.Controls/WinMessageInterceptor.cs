// Stand-in for the maker's controls library (EDSL.Controls): WinMessageInterceptor, a message window whose handle the host programs are given to report progress to.
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace EDSL.Controls
{
    public class WinMessageInterceptor : NativeWindow, IDisposable
    {
        /// <summary>The host's progress message (WM_USER + 1).</summary>
        public const int WM_PROGRESS = 0x400 + 1;

        public delegate void WindowMessageReceivedHandler(Message m);
        public delegate void TasMessageRecievedHandler(TasMessage M);
        public delegate void T3DDaylightProgressHandler(TasDaylightStage stage, int progress);
        public delegate void T3DAnalysisModelHandler(TasAnalysisModelStage stage);
        public delegate void T3DCompleteHandler();

        /// <summary>Every message the window receives.</summary>
        public event WindowMessageReceivedHandler WindowMessageReceived;
        /// <summary>Each progress message, as a TasMessage.</summary>
        public event TasMessageRecievedHandler TasMessageRecieved;
        /// <summary>Each progress message, read as a daylight stage and a percentage.</summary>
        public event T3DDaylightProgressHandler T3DDaylightProgressEvent;
        /// <summary>Each progress message, read as an analysis-model stage.</summary>
        public event T3DAnalysisModelHandler T3DAnalysisModelEvent;
        /// <summary>The progress message that reports a finished daylight calculation.</summary>
        public event T3DCompleteHandler T3DCompleteEvent;

        private static readonly Dictionary<IntPtr, WinMessageInterceptor> open = new Dictionary<IntPtr, WinMessageInterceptor>();

        // the thread the window was made on, where a message sent from a thread without a window of its own is
        // handled (as a posted window message is)
        private readonly System.Threading.SynchronizationContext context = System.Threading.SynchronizationContext.Current;
        private readonly System.Threading.Thread thread = System.Threading.Thread.CurrentThread;

        public WinMessageInterceptor()
        {
            CreateHandle(new CreateParams { Caption = "" });
            lock (open) open[Handle] = this;
        }

        /// <summary>The window handle as the host programs take it.</summary>
        public int getHandle() { return Handle.ToInt32(); }

        /// <summary>Hands a message to the interceptor that owns <paramref name="handle"/> (the managed
        /// equivalent of posting a window message); False when no interceptor has that handle.</summary>
        public static bool Send(IntPtr handle, int msg, IntPtr wParam, IntPtr lParam)
        {
            WinMessageInterceptor target;
            lock (open) open.TryGetValue(handle, out target);
            if (target == null) return false;
            var m = Message.Create(handle, msg, wParam, lParam);
            if (target.context != null && target.thread.IsAlive && System.Threading.SynchronizationContext.Current == null)
                target.context.Post(_ => target.Receive(m), null);
            else
                target.Receive(m);
            return true;
        }

        protected override void WndProc(ref Message m)
        {
            Receive(m);
            base.WndProc(ref m);
        }

        private void Receive(Message m)
        {
            WindowMessageReceived?.Invoke(m);
            if (m.Msg != WM_PROGRESS) return;
            int kind = m.WParam.ToInt32();
            TasMessageRecieved?.Invoke(new TasMessage((TasMessageType)kind, m.LParam));
            T3DDaylightProgressEvent?.Invoke((TasDaylightStage)kind, m.LParam.ToInt32());
            T3DAnalysisModelEvent?.Invoke((TasAnalysisModelStage)kind);
            if ((TasDaylightStage)kind == TasDaylightStage.TasDaylightCompleted) T3DCompleteEvent?.Invoke();
        }

        public void Dispose()
        {
            lock (open) open.Remove(Handle);
            DestroyHandle();
        }
    }
}
