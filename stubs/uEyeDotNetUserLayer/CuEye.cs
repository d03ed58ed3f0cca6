// Stand-in for the camera library (namespace uEyeDotNetUserLayer) and the camera it drives, which
// can't be had here. The camera is simulated: a 640x480 sensor whose frames are drawn from the frame
// number. Events go to the enabled windows as message 0x500, and every call and event is traced on
// standard error. UEYE_EVENTS (e.g. "4097,4098") lists camera events to raise, one a second, from a
// second after live capture first starts.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;

namespace uEyeDotNetUserLayer
{
    /// <summary>
    /// Simulated camera state lives in CuEye, and the Device, Acquisition, EnableMessage, Memory
    /// and Display objects only forward to it, returning 0 for success and -1 for failure. Init
    /// must come before memory allocation, and a memory must be allocated as active before Capture
    /// or Freeze succeed. Capture starts a background thread that repaints the active bitmap about
    /// every 100 ms and sends event code 0 after each drawn frame, delivered by calling the
    /// window's WndProc through reflection on its UI thread. Display draws only in fit-to-window
    /// mode, and Exit stops capture and disposes every allocated memory.
    /// </summary>
    public class CuEye
    {
        const int Ok = 0, Error = -1;
        const int Width = 640, Height = 480;

        public Device Device { get; }
        public Acquisition Acquisition { get; }
        public EnableMessage EnableMessage { get; }
        public Memory Memory { get; }
        public Display Display { get; }

        readonly Dictionary<int, int> windows = new Dictionary<int, int>();
        readonly Dictionary<int, Bitmap> memories = new Dictionary<int, Bitmap>();
        bool open;
        int lastMemId, activeMemId, frame;
        Thread live, cameraEvents;
        volatile bool stopping;

        public CuEye()
        {
            Device = new Device(this);
            Acquisition = new Acquisition(this);
            EnableMessage = new EnableMessage(this);
            Memory = new Memory(this);
            Display = new Display(this);
        }

        static int Trace(int ret, string call, params object[] args)
        {
            Console.Error.WriteLine("uEye: {0}({1}) = {2}", call, string.Join(", ", args), ret);
            return ret;
        }

        internal int Init(int cameraId, int hWnd)
        {
            int ret = open ? Error : Ok;
            open = true;
            return Trace(ret, "Device.Init", cameraId, hWnd);
        }

        internal int Exit()
        {
            int ret = open ? Ok : Error;
            StopLive();
            lock (memories)
            {
                foreach (Bitmap b in memories.Values)
                    b.Dispose();
                memories.Clear();
            }
            open = false;
            activeMemId = 0;
            return Trace(ret, "Device.Exit");
        }

        internal int AllocateDefault(ref int memId, bool activate)
        {
            int ret = Error;
            if (open)
            {
                lock (memories)
                    memories[memId = ++lastMemId] = new Bitmap(Width, Height);
                if (activate)
                    activeMemId = memId;
                ret = Ok;
            }
            return Trace(ret, "Memory.AllocateDefault", memId, activate);
        }

        internal int Capture(int wait)
        {
            int ret = CanCapture ? Ok : Error;
            if (ret == Ok && live == null)
            {
                stopping = false;
                live = new Thread(() => { while (!stopping) { CaptureFrame(); Thread.Sleep(100); } }) { IsBackground = true };
                live.Start();
                if (cameraEvents == null)
                {
                    string[] codes = (Environment.GetEnvironmentVariable("UEYE_EVENTS") ?? "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                    cameraEvents = new Thread(() => { foreach (string code in codes) { Thread.Sleep(1000); Send(int.Parse(code.Trim())); } }) { IsBackground = true };
                    cameraEvents.Start();
                }
            }
            return Trace(ret, "Acquisition.Capture", wait);
        }

        internal int Freeze(int wait)
        {
            int ret = CanCapture ? Ok : Error;
            Trace(ret, "Acquisition.Freeze", wait);
            if (ret == Ok)
                CaptureFrame();
            return ret;
        }

        internal int Stop(int wait)
        {
            StopLive();
            return Trace(Ok, "Acquisition.Stop", wait);
        }

        void StopLive()
        {
            if (live == null)
                return;
            stopping = true;
            live.Join();
            live = null;
        }

        bool CanCapture => open && activeMemId != 0;

        // The simulated sensor: a band that moves across a dark field, with the frame number written in.
        void CaptureFrame()
        {
            lock (memories)
            {
                Bitmap image;
                if (!memories.TryGetValue(activeMemId, out image))
                    return;
                frame++;
                using (Graphics g = Graphics.FromImage(image))
                using (Font font = new Font(FontFamily.GenericSansSerif, 24))
                {
                    g.Clear(Color.FromArgb(20, 20, 40));
                    g.FillRectangle(Brushes.LightGreen, frame * 16 % Width, 0, 40, Height);
                    g.DrawString("frame " + frame, font, Brushes.White, 20, 20);
                }
            }
            Send(0);
        }

        internal int Enable(int code, int hWnd)
        {
            lock (windows)
            {
                if (hWnd == 0)
                    windows.Remove(code);
                else
                    windows[code] = hWnd;
            }
            return Trace(Ok, "EnableMessage.Enable", code, hWnd);
        }

        static readonly MethodInfo wndProc = typeof(Control).GetMethod("WndProc", BindingFlags.Instance | BindingFlags.NonPublic);

        // Posts message 0x500 with the event code to the window enabled for it; dropped where none is.
        void Send(int code)
        {
            int hWnd;
            lock (windows)
                if (!windows.TryGetValue(code, out hWnd))
                    return;
            Control window = Control.FromHandle(new IntPtr(hWnd));
            if (window == null || window.IsDisposed)
                return;
            Console.Error.WriteLine("uEye: event {0} to window {1}", code, hWnd);
            try
            {
                window.BeginInvoke((Action)(() =>
                {
                    if (!window.IsDisposed)
                        wndProc.Invoke(window, new object[] { Message.Create(new IntPtr(hWnd), 0x500, new IntPtr(code), IntPtr.Zero) });
                }));
            }
            catch (InvalidOperationException)
            {
                // the window went away meanwhile
            }
        }

        internal int Set(int memId, int hWnd, IDisplayImage.RenderMode mode)
        {
            Control window = Control.FromHandle(new IntPtr(hWnd));
            int ret = Error;
            Size size = Size.Empty;
            lock (memories)
            {
                Bitmap image;
                if (memories.TryGetValue(memId, out image) && window != null && mode == IDisplayImage.RenderMode.RenderFitToWindow)
                {
                    size = window.ClientSize;
                    using (Graphics g = window.CreateGraphics())
                        g.DrawImage(image, new Rectangle(Point.Empty, size));
                    ret = Ok;
                }
            }
            return Trace(ret, "Display.DisplayImage.Set", memId, hWnd, (int)mode, "drawn " + size.Width + "x" + size.Height);
        }
    }

    public class Device
    {
        readonly CuEye camera;
        internal Device(CuEye camera) { this.camera = camera; }
        public int Init(int cameraId, int hWnd) => camera.Init(cameraId, hWnd);
        public int Exit() => camera.Exit();
    }

    public class Acquisition
    {
        readonly CuEye camera;
        internal Acquisition(CuEye camera) { this.camera = camera; }
        public int Capture(int wait) => camera.Capture(wait);
        public int Freeze(int wait) => camera.Freeze(wait);
        public int Stop(int wait) => camera.Stop(wait);
    }

    public class EnableMessage
    {
        readonly CuEye camera;
        internal EnableMessage(CuEye camera) { this.camera = camera; }
        public int Enable(int code, int hWnd) => camera.Enable(code, hWnd);
    }

    public class Memory
    {
        readonly CuEye camera;
        internal Memory(CuEye camera) { this.camera = camera; }
        public int AllocateDefault(ref int memId, bool activate) => camera.AllocateDefault(ref memId, activate);
    }

    public interface IDisplayImage
    {
        enum RenderMode { RenderFitToWindow = 2 }

        int Set(int memId, int hWnd, RenderMode mode);
    }

    public class Display : IDisplayImage
    {
        readonly CuEye camera;
        internal Display(CuEye camera) { this.camera = camera; }
        public IDisplayImage DisplayImage => this;
        public int Set(int memId, int hWnd, IDisplayImage.RenderMode mode) => camera.Set(memId, hWnd, mode);
    }

    public class CuEyeUnsafe
    {
    }
}
