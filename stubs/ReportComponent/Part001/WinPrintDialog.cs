// Stand-in for the viewer's Win32 print-dialog interop (GrapeCity.ActiveReports.Viewer.Wpf.WinPrintDialog),
// written for this project from what part 001's CustomPrintDialog calls. Instead of the Windows print dialog it
// shows a plain WinForms dialog with the same control IDs (printer box cmb4, Properties button 1025, range
// buttons rad1-rad3 with From/To boxes edt1/edt2, copies edt3, collate chx2, print to file chx1, OK 1, Cancel 2),
// calls the print hook with WM_INITDIALOG and WM_ACTIVATE as Windows does, and does the window calls the hook
// makes on those WinForms controls. It runs wherever WinForms runs; the DEVMODE/DEVNAMES handles are passed
// through untouched, and the printer properties are shown in a property grid.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;

namespace GrapeCity.ActiveReports.Viewer.Wpf
{
    /// <summary>
    /// Every window function finds its control with Control.FromHandle, and the dialog-item ones
    /// also look the ID up in the PrintDlgForm's own ID table, so these calls only act on handles
    /// of this process's WinForms controls, above all the form that PrintDlg shows.
    /// </summary>
    public static class WinPrintDialog
    {
        public const int WM_INITDIALOG = 0x0110;
        public const int WM_ACTIVATE = 0x0006;

        public const int PD_ALLPAGES = 0x0;
        public const int PD_PAGENUMS = 0x2;
        public const int PD_NOSELECTION = 0x4;
        public const int PD_NOPAGENUMS = 0x8;
        public const int PD_COLLATE = 0x10;
        public const int PD_PRINTTOFILE = 0x20;
        public const int PD_ENABLEPRINTHOOK = 0x1000;
        public const int PD_USEDEVMODECOPIESANDCOLLATE = 0x40000;
        public const int PD_DISABLEPRINTTOFILE = 0x80000;
        public const int PD_NONETWORKBUTTON = 0x200000;
        private const int PD_SELECTION = 0x1;
        private const int RangeMask = 0x400003;

        public const int chx2 = 0x0411;
        public const int cmb4 = 0x0473;
        public const int edt3 = 0x0482;
        private const int chx1 = 0x0410, rad1 = 0x0420, rad2 = 0x0421, rad3 = 0x0422, edt1 = 0x0480, edt2 = 0x0481, psh2 = 0x0401;

        public static readonly HandleRef NullHandleRef = new HandleRef(null, IntPtr.Zero);

        public delegate IntPtr PrintHookProc(IntPtr hdlg, int msg, IntPtr wParam, IntPtr lParam);

        /// <summary>The fields of the print dialog's setup and result (PRINTDLG).</summary>
        public interface IPrintDlgSettings
        {
            IntPtr Owner { get; set; }
            IntPtr DevMode { get; set; }
            IntPtr DevNames { get; set; }
            short MinPage { get; set; }
            short FromPage { get; set; }
            short MaxPage { get; set; }
            short ToPage { get; set; }
            short Copies { get; set; }
            int Flags { get; set; }
            PrintHookProc PrintHook { get; set; }
        }

        public struct RECT
        {
            public int left, top, right, bottom;
        }

        public struct POINT
        {
            public int x, y;
        }

        public enum ShowWindowCommands
        {
            Hide = 0,
        }

        [Flags]
        public enum WindowPositionFlags
        {
            SWP_NOSIZE = 0x1,
            SWP_NOZORDER = 0x4,
            SWP_NOACTIVATE = 0x10,
        }

        public static IPrintDlgSettings CreatePrintDlgSettings() => new PrintDlgSettings();

        /// <summary>Shows the dialog; true when the user pressed OK, with the choices written back to settings.</summary>
        public static bool PrintDlg(IPrintDlgSettings settings)
        {
            using (var dialog = new PrintDlgForm(settings))
                return dialog.ShowDialog(Control.FromHandle(settings.Owner)) == DialogResult.OK;
        }

        public static IntPtr GetDlgItem(IntPtr hdlg, int id) => Item(hdlg, id)?.Handle ?? IntPtr.Zero;

        public static bool ShowWindow(IntPtr hWnd, ShowWindowCommands command)
        {
            var control = Control.FromHandle(hWnd);
            var wasVisible = control.Visible;
            control.Visible = command != ShowWindowCommands.Hide;
            return wasVisible;
        }

        public static IntPtr SetParent(IntPtr child, IntPtr parent)
        {
            var control = Control.FromHandle(child);
            var old = control.Parent;
            control.Parent = Control.FromHandle(parent);
            return old?.Handle ?? IntPtr.Zero;
        }

        public static IntPtr SetFocus(HandleRef hWnd)
        {
            // This always returns IntPtr.Zero. Win32 SetFocus instead returns the handle of the
            // window that had the focus before.
            Control.FromHandle(hWnd.Handle)?.Focus();
            return IntPtr.Zero;
        }

        /// <summary>Queues the message for the dialog's hook.</summary>
        public static bool PostMessage(HandleRef hWnd, int msg, int wParam, int lParam)
        {
            var dialog = Control.FromHandle(hWnd.Handle) as PrintDlgForm;
            // Only a PrintDlgForm handle is accepted; any other window gets false and nothing is
            // posted. Win32 PostMessage instead posts to any window's queue.
            if (dialog == null)
                return false;
            dialog.BeginInvoke(new Action(() => dialog.Hook(msg, (IntPtr)wParam, (IntPtr)lParam)));
            return true;
        }

        /// <summary>The window's bounds in screen coordinates.</summary>
        public static bool GetWindowRect(IntPtr hWnd, ref RECT rect)
        {
            var control = Control.FromHandle(hWnd);
            var r = control.Parent == null ? control.Bounds : control.Parent.RectangleToScreen(control.Bounds);
            rect = new RECT { left = r.Left, top = r.Top, right = r.Right, bottom = r.Bottom };
            return true;
        }

        public static bool SetWindowPos(HandleRef hWnd, HandleRef hWndInsertAfter, int x, int y, int cx, int cy, WindowPositionFlags flags)
        {
            // hWndInsertAfter and the SWP_NOZORDER and SWP_NOACTIVATE flags are ignored, so the
            // z-order never changes and the location is always set. Win32 reorders the window
            // whenever SWP_NOZORDER is absent.
            var control = Control.FromHandle(hWnd.Handle);
            control.Location = new Point(x, y);
            if ((flags & WindowPositionFlags.SWP_NOSIZE) == 0)
                control.Size = new Size(cx, cy);
            return true;
        }

        public static bool ScreenToClient(IntPtr hWnd, ref POINT point)
        {
            var p = Control.FromHandle(hWnd).PointToClient(new Point(point.x, point.y));
            point.x = p.X;
            point.y = p.Y;
            return true;
        }

        public static int GetWindowTextLength(IntPtr hWnd) => Control.FromHandle(hWnd)?.Text.Length ?? 0;

        public static int GetWindowText(IntPtr hWnd, StringBuilder text, int maxCount)
        {
            var s = Control.FromHandle(hWnd)?.Text ?? "";
            if (s.Length > maxCount - 1)
                s = s.Substring(0, Math.Max(0, maxCount - 1));
            text.Clear().Append(s);
            return s.Length;
        }

        public static int GetDlgItemInt(IntPtr hdlg, int id, bool translated, bool signed)
        {
            int value;
            // translated and signed are ignored. The text is always parsed as a signed int, and a
            // failed parse gives 0 with no flag set. Win32 instead reads the text as unsigned when
            // signed is false and reports success through translated.
            return int.TryParse(Item(hdlg, id)?.Text, out value) ? value : 0;
        }

        public static bool SetDlgItemInt(IntPtr hdlg, int id, uint value, bool signed)
        {
            // signed is ignored, so the value always shows as unsigned. Win32 shows it as a signed
            // int when signed is true.
            Item(hdlg, id).Text = value.ToString();
            return true;
        }

        public static int IsDlgButtonChecked(IntPtr hdlg, int id) => (Item(hdlg, id) as CheckBox)?.Checked == true ? 1 : 0;

        public static bool CheckDlgButton(IntPtr hdlg, int id, uint check)
        {
            ((CheckBox)Item(hdlg, id)).Checked = check != 0;
            return true;
        }

        /// <summary>Lets the user edit the printer settings, in a property grid.</summary>
        public static void OpenPrinterPropertiesDialog(IntPtr hdlg, PrinterSettings settings, IntPtr pdlg)
        {
            using (var form = new Form { Text = settings.PrinterName, ClientSize = new Size(360, 420), StartPosition = FormStartPosition.CenterParent })
            {
                form.Controls.Add(new PropertyGrid { Dock = DockStyle.Fill, SelectedObject = settings });
                form.ShowDialog(Control.FromHandle(hdlg));
            }
        }

        private static Control Item(IntPtr hdlg, int id) => (Control.FromHandle(hdlg) as PrintDlgForm)?.Item(id);

        private sealed class PrintDlgSettings : IPrintDlgSettings
        {
            public IntPtr Owner { get; set; }
            public IntPtr DevMode { get; set; }
            public IntPtr DevNames { get; set; }
            public short MinPage { get; set; }
            public short FromPage { get; set; }
            public short MaxPage { get; set; }
            public short ToPage { get; set; }
            public short Copies { get; set; }
            public int Flags { get; set; }
            public PrintHookProc PrintHook { get; set; }
        }

        private sealed class PrintDlgForm : Form
        {
            private readonly IPrintDlgSettings _settings;
            private readonly Dictionary<int, Control> _items = new Dictionary<int, Control>();

            public PrintDlgForm(IPrintDlgSettings settings)
            {
                _settings = settings;
                var flags = settings.Flags;
                Text = "Print";
                FormBorderStyle = FormBorderStyle.FixedDialog;
                MinimizeBox = MaximizeBox = false;
                StartPosition = FormStartPosition.CenterScreen;
                ClientSize = new Size(380, 210);

                Controls.Add(new Label { Text = "Printer:", Bounds = new Rectangle(12, 15, 60, 20) });
                var printers = new ComboBox { Bounds = new Rectangle(75, 12, 200, 21) };
                foreach (string name in PrinterSettings.InstalledPrinters)
                    printers.Items.Add(name);
                printers.Text = new PrinterSettings().PrinterName;
                Add(cmb4, printers);
                Add(psh2, new Button { Text = "Properties...", Bounds = new Rectangle(285, 11, 85, 23) });

                var range = flags & RangeMask;
                Add(rad1, new RadioButton { Text = "All", Bounds = new Rectangle(12, 50, 120, 20), Checked = range == PD_ALLPAGES });
                Add(rad2, new RadioButton { Text = "Selection", Bounds = new Rectangle(12, 75, 120, 20), Checked = range == PD_SELECTION, Enabled = (flags & PD_NOSELECTION) == 0 });
                Add(rad3, new RadioButton { Text = "Pages", Bounds = new Rectangle(12, 100, 60, 20), Checked = range == PD_PAGENUMS, Enabled = (flags & PD_NOPAGENUMS) == 0 });
                Add(edt1, new TextBox { Text = settings.FromPage.ToString(), Bounds = new Rectangle(75, 100, 40, 20) });
                Add(edt2, new TextBox { Text = settings.ToPage.ToString(), Bounds = new Rectangle(125, 100, 40, 20) });

                Controls.Add(new Label { Text = "Copies:", Bounds = new Rectangle(200, 50, 60, 20) });
                Add(edt3, new TextBox { Text = settings.Copies.ToString(), Bounds = new Rectangle(265, 48, 50, 20) });
                Add(chx2, new CheckBox { Text = "Collate", Bounds = new Rectangle(200, 75, 120, 20), Checked = (flags & PD_COLLATE) != 0 });
                Add(chx1, new CheckBox { Text = "Print to file", Bounds = new Rectangle(200, 100, 120, 20), Checked = (flags & PD_PRINTTOFILE) != 0, Enabled = (flags & PD_DISABLEPRINTTOFILE) == 0 });

                var ok = new Button { Text = "OK", Bounds = new Rectangle(210, 170, 75, 25) };
                ok.Click += (s, e) =>
                {
                    WriteBack();
                    DialogResult = DialogResult.OK;
                };
                Add(1, ok);
                Add(2, new Button { Text = "Cancel", Bounds = new Rectangle(295, 170, 75, 25), DialogResult = DialogResult.Cancel });
                AcceptButton = ok;
                CancelButton = (Button)_items[2];

                Load += (s, e) => Hook(WM_INITDIALOG, _items[cmb4].Handle, IntPtr.Zero);
                Activated += (s, e) => Hook(WM_ACTIVATE, (IntPtr)1, IntPtr.Zero);
            }

            public Control Item(int id)
            {
                Control control;
                return _items.TryGetValue(id, out control) ? control : null;
            }

            public void Hook(int msg, IntPtr wParam, IntPtr lParam) => _settings.PrintHook?.Invoke(Handle, msg, wParam, lParam);

            private void Add(int id, Control control)
            {
                _items[id] = control;
                Controls.Add(control);
            }

            private void WriteBack()
            {
                var range = ((RadioButton)_items[rad3]).Checked ? PD_PAGENUMS : ((RadioButton)_items[rad2]).Checked ? PD_SELECTION : PD_ALLPAGES;
                var flags = _settings.Flags & ~(RangeMask | PD_COLLATE | PD_PRINTTOFILE) | range;
                if (((CheckBox)_items[chx2]).Checked)
                    flags |= PD_COLLATE;
                if (((CheckBox)_items[chx1]).Checked)
                    flags |= PD_PRINTTOFILE;
                _settings.Flags = flags;
                _settings.FromPage = Number(edt1, _settings.FromPage);
                _settings.ToPage = Number(edt2, _settings.ToPage);
                _settings.Copies = Number(edt3, _settings.Copies);
            }

            private short Number(int id, short fallback)
            {
                short value;
                return short.TryParse(_items[id].Text, out value) ? value : fallback;
            }
        }
    }
}
