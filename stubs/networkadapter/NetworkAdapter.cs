// NetworkAdapter.cs - stand-in for the "Network Adapter" program (NetworkAdapter.exe) that
// MB-Comm starts for Device > Connect via Internet. It carries the device traffic between
// MB-Comm's window messages and a TCP connection to the server given on the command line:
//
//   NetworkAdapter.exe --ip_address ADDRESS --port PORT
//
// Its window is titled "MB-Comm Network Adapter"; MB-Comm finds it with FindWindow and talks
// to it with the message registered under that same name (RegisterWindowMessage).
//
// MB-Comm -> adapter (wParam, lParam):
//   (MB-Comm's window, 100)  remember the window and connect to the server; on success post
//                            control code 2 (connect) back
//   (1, 200)                 close the link and exit
//   (byte, anything else)    one data byte for the server (MB-Comm sends lParam 3)
// Adapter -> MB-Comm:
//   (byte, 0)                one byte received from the server
//   (2, 5)                   control: the link is up, MB-Comm runs its connect sequence
//   (3, 5) then (100, 5)     control: the link is gone (server closed it, connect failed or
//                            a send failed). 3 makes a connected MB-Comm disconnect (which
//                            posts 200 here), 100 makes MB-Comm drop this adapter's window in
//                            any case. The adapter then exits.
//
// Under Mono, "user32" is mapped to the stand-in libwinapi.so (stubs/winapi) by the <dllmap>
// in NetworkAdapter.exe.config. Every FindWindow/PostMessage/RegisterWindowMessage call here is
// made on the UI thread: the socket reader hands received bytes over with BeginInvoke.
using System;
using System.Drawing;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;

namespace NetworkAdapter
{
    internal static class NativeMethods
    {
        [DllImport("user32", EntryPoint = "RegisterWindowMessageA", CharSet = CharSet.Ansi)]
        internal static extern uint RegisterWindowMessage(string lpString);

        [DllImport("user32", EntryPoint = "PostMessageA")]
        internal static extern uint PostMessage(uint hwnd, uint msg, uint wParam, uint lParam);
    }

    internal sealed class AdapterForm : Form
    {
        internal const string Title = "MB-Comm Network Adapter";
        private const uint CodeConnect = 100, CodeClose = 200, Control = 5;

        private readonly string address;
        private readonly int port;
        private readonly bool verbose;
        private readonly Label status;
        private uint message;          // registered message id
        private uint mbcomm;           // MB-Comm's window, from the 100 message
        private TcpClient client;      // set once connected
        private NetworkStream stream;
        private bool connecting, closing;

        internal AdapterForm(string address, int port, bool verbose)
        {
            this.address = address;
            this.port = port;
            this.verbose = verbose;
            Text = Title;
            ClientSize = new Size(320, 60);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            status = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter };
            Controls.Add(status);
            SetStatus("Waiting for MB-Comm");
        }

        protected override bool ShowWithoutActivation => true;

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            message = NativeMethods.RegisterWindowMessage(Title);
            Log("window 0x{0:x}, message 0x{1:x}", Handle.ToInt64(), message);
        }

        private void SetStatus(string text) => status.Text = $"Server {address}:{port}\n{text}";

        private void Log(string format, params object[] args) =>
            Console.Error.WriteLine("NetworkAdapter: " + string.Format(format, args));

        private void Post(uint wParam, uint lParam)
        {
            if (mbcomm != 0 && NativeMethods.PostMessage(mbcomm, message, wParam, lParam) == 0)
                Log("posting ({0}, {1}) to MB-Comm's window 0x{2:x} failed", wParam, lParam, mbcomm);
        }

        protected override void WndProc(ref Message m)
        {
            if (message != 0 && (uint)m.Msg == message)
            {
                var wParam = (uint)m.WParam.ToInt64();
                switch ((uint)m.LParam.ToInt64())
                {
                    case CodeConnect:
                        mbcomm = wParam;
                        Log("MB-Comm window 0x{0:x}", mbcomm);
                        if (client != null)
                            Post(2, Control);  // already linked: tell the (new) window
                        else if (!connecting)
                            StartConnect();
                        break;
                    case CodeClose:
                        Log("MB-Comm closes the link");
                        Shutdown();
                        break;
                    default:
                        Send((byte)wParam);
                        break;
                }
                return;
            }
            base.WndProc(ref m);
        }

        private void StartConnect()
        {
            connecting = true;
            SetStatus("Connecting");
            new Thread(Run) { IsBackground = true, Name = "server link" }.Start();
        }

        // Background thread: connect, then read until the server closes the link or it fails.
        private void Run()
        {
            TcpClient c = new TcpClient { NoDelay = true };
            try
            {
                c.Connect(address, port);
            }
            catch (Exception ex)
            {
                c.Close();
                OnUi(() => LinkLost("connect to " + address + ":" + port + " failed: " + ex.Message));
                return;
            }
            OnUi(() =>
            {
                connecting = false;
                if (closing)
                {
                    c.Close();
                    return;
                }
                client = c;
                stream = c.GetStream();
                SetStatus("Connected");
                Log("connected to {0}:{1}", address, port);
                Post(2, Control);
            });
            var buffer = new byte[4096];
            string reason = "server closed the connection";
            try
            {
                int n;
                while ((n = c.GetStream().Read(buffer, 0, buffer.Length)) > 0)
                {
                    var bytes = new byte[n];
                    Array.Copy(buffer, bytes, n);
                    OnUi(() =>
                    {
                        if (verbose)
                            Log("from server: {0}", BitConverter.ToString(bytes));
                        foreach (var b in bytes)
                            Post(b, 0);
                    });
                }
            }
            catch (Exception ex)
            {
                reason = "connection failed: " + ex.Message;
            }
            OnUi(() => LinkLost(reason));
        }

        private void OnUi(Action action)
        {
            try
            {
                if (!IsDisposed)
                    BeginInvoke(action);
            }
            catch (InvalidOperationException)
            {
                // the window is gone: the adapter is exiting
            }
        }

        private void Send(byte b)
        {
            if (stream == null)
            {
                Log("no server link, byte {0} dropped", b);
                return;
            }
            if (verbose)
                Log("to server: {0:X2}", b);
            try
            {
                stream.WriteByte(b);
            }
            catch (Exception ex)
            {
                LinkLost("send failed: " + ex.Message);
            }
        }

        private void LinkLost(string reason)
        {
            if (closing)
                return;
            Log(reason);
            Post(3, Control);
            Post(100, Control);
            Shutdown();
        }

        private void Shutdown()
        {
            if (closing)
                return;
            closing = true;
            client?.Close();
            client = null;
            stream = null;
            Close();
        }
    }

    internal static class Program
    {
        [STAThread]
        private static int Main(string[] args)
        {
            string address = "127.0.0.1";
            int port = 1944;
            bool verbose = false;
            for (int i = 0; i < args.Length; i++)
            {
                string a = args[i], value = null;
                int eq = a.IndexOf('=');
                if (eq > 0)
                {
                    value = a.Substring(eq + 1);
                    a = a.Substring(0, eq);
                }
                else if ((a == "--ip_address" || a == "--port") && i + 1 < args.Length)
                {
                    value = args[++i];
                }
                if (a == "--ip_address" && !string.IsNullOrEmpty(value))
                    address = value;
                else if (a == "--port" && int.TryParse(value, out int p) && p > 0 && p < 65536)
                    port = p;
                else if (a == "--verbose")
                    verbose = true;
                else
                {
                    Console.Error.WriteLine("usage: NetworkAdapter.exe --ip_address ADDRESS --port PORT [--verbose]");
                    return 2;
                }
            }
            Application.EnableVisualStyles();
            Application.Run(new AdapterForm(address, port, verbose));
            return 0;
        }
    }
}
