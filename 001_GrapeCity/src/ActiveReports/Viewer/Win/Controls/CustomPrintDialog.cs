using System;
using System.ComponentModel;
using System.Windows.Forms;
using GrapeCity.ActiveReports.Viewer.Wpf;
using HandleRef = System.Runtime.InteropServices.HandleRef;

namespace GrapeCity.ActiveReports.Viewer.Win.Controls
{
    /// <summary>
    ///     Represents a standard Windows printing dialog that can be customized.
    /// </summary>
    [ToolboxItem(false)]
    public class CustomPrintDialog : CommonDialog
    {
        // This mask excludes the PD_USEDEVMODECOPIESANDCOLLATE flag because that flag has two possible values:
        //
        // When the flag is set, it has no effect the ability to specify the number of copies to print in the
        // print dialogbox is displayed. As a result, the nCopies element of the PRINTDLG structure does the 
        // not contain the number of copies selected.
        // 
        // When the flag is cleared, the number of copies copies to print in the print dialog box is enabled 
        // for selection and the nCopies element of the PRINTDLG structure returns the number of copies to print.
        private const int PrintRangeMask = 0x400003;

        /// <summary>
        /// Invoked from the extra button with the working copy of the settings, not the committed
        /// ones.
        /// </summary>
        private readonly System.Action<System.Drawing.Printing.PrinterSettings> _advancedButtonAction;

        private readonly Button _advancedButton = new Button();
        private IntPtr _defaultControlHwnd;
        private System.Drawing.Printing.PrintDocument _document;
        private System.Drawing.Printing.PrinterSettings _printerSettings;
        /// <summary>
        /// Working copy edited while the dialog is open; PrinterSettings is only written once the
        /// dialog returns.
        /// </summary>
        private System.Drawing.Printing.PrinterSettings _printerSettingsTemp;
        private readonly Button _propertiesButton = new Button();
        private EventHandler _propertiesClickHandler;
        private EventHandler _advancedClickHandler;

        /// <summary>
        ///     Initializes a new instance of the <see cref="CustomPrintDialog" /> class.
        /// </summary>
        public CustomPrintDialog(System.Action<System.Drawing.Printing.PrinterSettings> advancedButtonAction)
        {
            _advancedButtonAction = advancedButtonAction;
        }

        /// <summary>
        ///     Gets or sets a value indicating whether the <b>Pages</b> radio button is selectable.
        /// </summary>
        /// <value>
        ///     <b>true</b> if the <b>Pages</b> radio button is selectable; otherwise, <b>false</b>. The default is
        ///     <b>false</b>.
        /// </value>
        public bool AllowSomePages { get; set; }

        /// <summary>
        ///     Gets or sets a value indicating whether the <b>Selection</b> radio button is selectable.
        /// </summary>
        /// <value>
        ///     <b>true</b> if the <b>Selection</b> radio button is selectable; otherwise, <b>false</b>. The default is
        ///     <b>false</b>.
        /// </value>
        public bool AllowSelection { get; set; }

        /// <summary>
        ///     Gets or sets a value indicating whether the <b>Shrink Output To Fit On One Page</b> radio button is selectable.
        /// </summary>
        /// <value>
        ///     <b>true</b> if the <b>Shrink Output To Fit On One Page</b> radio button is selectabl; otherwise, <b>false</b>. The
        ///     default is
        ///     <b>false</b>.
        /// </value>
        public bool ShrinkOutputToFitOnOnePage { get; set; }

        /// <summary>
        ///     Gets or sets a value indicating whether the Print to File option should be allowed when <b>Print to File</b> check
        ///     box.
        /// </summary>
        public bool AllowPrintToFile { get; set; }

        /// <summary>
        ///     Gets or sets a value indicating whether to show the Network button in the dialog box.
        /// </summary>
        /// <value>
        ///     <b>true</b> if the <b>Network</b> button is included in the dialog box; otherwise, <b>false</b>. The default
        ///     is <b>true</b>
        ///     .
        /// </value>
        public bool ShowNetwork { get; set; }

        /// <summary>
        ///     Gets or sets a value indicating whether to print to file.
        /// </summary>
        /// <returns>
        ///     <b>true</b> if to print to file; otherwise, <b>false</b>.
        /// </returns>
        public bool PrintToFile { get; set; }

        /// <summary>
        ///     Gets or sets a <b>PrinterSettings</b> that represents the printer settings of .
        /// </summary>
        /// <returns>
        ///     A <b>PrinterSettings</b>
        ///     that represents the printer settings of .
        /// </returns>
        public System.Drawing.Printing.PrinterSettings PrinterSettings
        {
            // Created lazily so the getter never returns null, even after Reset.
            get { return _printerSettings ?? (_printerSettings = new System.Drawing.Printing.PrinterSettings()); }

            set
            {
                // Replacing the settings drops the document, because its settings would no longer
                // match.
                if (value != PrinterSettings)
                {
                    _printerSettings = value;
                    _document = null;
                }
            }
        }

        /// <summary>
        ///     Gets or sets the document to print.
        /// </summary>
        /// <returns>
        ///     The document to print.
        /// </returns>
        public System.Drawing.Printing.PrintDocument Document
        {
            get { return _document; }

            set
            {
                _document = value;
                // A null document gets fresh default settings; otherwise the document's own
                // settings object is shared, not copied.
                _printerSettings = _document == null
                    ? new System.Drawing.Printing.PrinterSettings()
                    : _document.PrinterSettings;
            }
        }

        private System.Drawing.Printing.PageSettings PageSettings
        {
            get
            {
                if (Document != null)
                    return Document.DefaultPageSettings;

                return PrinterSettings.DefaultPageSettings;
            }
        }

        /// <summary>
        /// Hook for the native print dialog: on init it replaces the native Properties button with
        /// a managed one and adds the advanced button left of OK.
        /// </summary>
        private IntPtr PrintCustomizationMethod(IntPtr hdlg, int msg, IntPtr wparam, IntPtr lparam)
        {
            if (msg == WinPrintDialog.WM_INITDIALOG)
            {
                // Control 1025 is the native Properties button; it is hidden and a managed button
                // with the same text, size and place takes its spot.
                var propertiesBtnHwnd = WinPrintDialog.GetDlgItem(hdlg, 1025);
                var propertiesBtnRect = GetWindowRect(hdlg, propertiesBtnHwnd);
                var propertiesBtnText = GetWindowText(propertiesBtnHwnd);
                WinPrintDialog.ShowWindow(propertiesBtnHwnd, WinPrintDialog.ShowWindowCommands.Hide);
                WinPrintDialog.SetParent(_propertiesButton.Handle, hdlg);
                _propertiesButton.Size = propertiesBtnRect.Size;
                _propertiesButton.Location = propertiesBtnRect.Location;
                _propertiesButton.Visible = true;
                _propertiesButton.Text = propertiesBtnText;
                _propertiesButton.Font = System.Drawing.SystemFonts.DialogFont;
                // Captures lparam so the printer properties dialog can get the dialog's own
                // structure.
                _propertiesButton.Click -= _propertiesClickHandler;
                _propertiesClickHandler = (sender, args) => OnPropertiesButtonClick(hdlg, lparam);
                _propertiesButton.Click += _propertiesClickHandler;

                var okBtnHwnd = WinPrintDialog.GetDlgItem(hdlg, 1);
                var okBtnRect = GetWindowRect(hdlg, okBtnHwnd);
                var cancelBtnHwnd = WinPrintDialog.GetDlgItem(hdlg, 2);
                var cancelBtnRect = GetWindowRect(hdlg, cancelBtnHwnd);
                // Spacing between OK and Cancel is reused so the new button sits the same distance
                // left of OK.
                var spacing = cancelBtnRect.Left - okBtnRect.Right;
                WinPrintDialog.SetParent(_advancedButton.Handle, hdlg);
                // 20% wider than OK; a 75 pixel wide OK gives a 90 pixel advanced button.
                _advancedButton.Size = new System.Drawing.Size((int) (okBtnRect.Width* 1.2), okBtnRect.Height);
                _advancedButton.Location = new System.Drawing.Point(
                    okBtnRect.Left - spacing - _advancedButton.Width, okBtnRect.Top);
                _advancedButton.Visible = true;
                _advancedButton.Text = Resources.CustomPrintDialog_AdvancedButtonText;
                _advancedButton.Font = System.Drawing.SystemFonts.DialogFont;
                _advancedButton.Click -= _advancedClickHandler;
                _advancedClickHandler = (sender, args) => _advancedButtonAction.Invoke(_printerSettingsTemp);
                _advancedButton.Click += _advancedClickHandler;
            }

            if (msg == WinPrintDialog.WM_INITDIALOG)
            {
                // Dialog is being initialized
                MoveToScreenCenter(hdlg);

                // save hwnd of the default child control
                _defaultControlHwnd = wparam;

                // Set default focus to the child control
                WinPrintDialog.SetFocus(new HandleRef(null, wparam));
            }
            else if (msg == WinPrintDialog.WM_ACTIVATE)
            {
                // Dialog is being activated 
                WinPrintDialog.PostMessage(new HandleRef(null, hdlg), 1105, 0, 0);
            }
            else if (msg == 1105)
            {
                // Set the focus again after the dialog is activated. 
                WinPrintDialog.SetFocus(new HandleRef(this, _defaultControlHwnd));
            }

            // Let dialog process the message
            return IntPtr.Zero;
        }

        /// <summary>
        /// Centers horizontally and puts the window one third down the work area of the screen
        /// under the mouse.
        /// </summary>
        internal static void MoveToScreenCenter(IntPtr hWnd)
        {
            var dlgRect = new WinPrintDialog.RECT();
            WinPrintDialog.GetWindowRect(hWnd, ref dlgRect);
            var biasedRect = Screen.GetWorkingArea(Control.MousePosition);
            // For a 1920 wide work area at 0 and a 600 wide window, x is (1920-600)/2 = 660.
            var x = biasedRect.X + (biasedRect.Width - dlgRect.right + dlgRect.left)/2; //offsetX
            var y = biasedRect.Y + (biasedRect.Height - dlgRect.bottom + dlgRect.top)/3; //offsetY
            WinPrintDialog.SetWindowPos(new HandleRef(null, hWnd), WinPrintDialog.NullHandleRef, x, y, 0, 0,
                                        WinPrintDialog.WindowPositionFlags.SWP_NOSIZE |
                                        WinPrintDialog.WindowPositionFlags.SWP_NOZORDER
                                        | WinPrintDialog.WindowPositionFlags.SWP_NOACTIVATE);
        }

        /// <summary>
        /// The working copy is synced from the dialog first so the properties dialog starts from
        /// what the user has entered, and copies and collate are written back after.
        /// </summary>
        private void OnPropertiesButtonClick(IntPtr hdlg, IntPtr ptrPdlg)
        {
            UpdateSettings(hdlg);
            WinPrintDialog.OpenPrinterPropertiesDialog(hdlg, _printerSettingsTemp, ptrPdlg);
            UpdateUi(hdlg);
        }

        private void UpdateSettings(IntPtr hdlg)
        {
            // Printer name comes from the printer combo box text.
            var cbHwnd = WinPrintDialog.GetDlgItem(hdlg, WinPrintDialog.cmb4); // combobox hWnd.
            var text = GetWindowText(cbHwnd); //printer name
            if (_printerSettingsTemp.PrinterName != text)
            {
                _printerSettingsTemp.PrinterName = text;
            }
            var copies = WinPrintDialog.GetDlgItemInt(hdlg, WinPrintDialog.edt3, false, false);
            // The value is cast to short, so very large entries wrap around.
            _printerSettingsTemp.Copies = (short) copies;

            var collate = WinPrintDialog.IsDlgButtonChecked(hdlg, WinPrintDialog.chx2) != 0;
            _printerSettingsTemp.Collate = collate;
        }

        private void UpdateUi(IntPtr hdlg)
        {
            WinPrintDialog.SetDlgItemInt(hdlg, WinPrintDialog.edt3, (uint) _printerSettingsTemp.Copies, false);
            WinPrintDialog.CheckDlgButton(hdlg, WinPrintDialog.chx2, (uint)(_printerSettingsTemp.Collate ? 1 : 0));

        }

        /// <summary>
        /// Returns the child window bounds in the parent's client coordinates, which is what
        /// positioning a child button needs.
        /// </summary>
        private static System.Drawing.Rectangle GetWindowRect(IntPtr hParentWnd, IntPtr hWnd)
        {
            var rc = new WinPrintDialog.RECT();
            WinPrintDialog.GetWindowRect(hWnd, ref rc);
            var topLeft = new WinPrintDialog.POINT {x = rc.left, y = rc.top};
            WinPrintDialog.ScreenToClient(hParentWnd, ref topLeft);
            var bottomRight = new WinPrintDialog.POINT {x = rc.right, y = rc.bottom};
            WinPrintDialog.ScreenToClient(hParentWnd, ref bottomRight);
            return new System.Drawing.Rectangle(topLeft.x, topLeft.y, bottomRight.x - topLeft.x, bottomRight.y - topLeft.y);
        }

        private static string GetWindowText(IntPtr hWnd)
        {
            var textLen = WinPrintDialog.GetWindowTextLength(hWnd);
            // One extra character leaves room for the terminating null.
            var sb = new System.Text.StringBuilder(textLen + 1);
            WinPrintDialog.GetWindowText(hWnd, sb, sb.Capacity);
            return sb.ToString();
        }

        /// <summary>
        ///     Specifies a common dialog box.
        /// </summary>
        /// <param name="hwndOwner">
        ///     An <see cref="IntPtr" /> that represents the window handle of the owner window to show the common dialog
        ///     box.
        /// </param>
        /// <returns>
        ///     <b>true</b> if the dialog box was successfully run; otherwise, <b>false</b>.
        /// </returns>
        protected override bool RunDialog(IntPtr hwndOwner)
        {
            var dialogSettings = WinPrintDialog.CreatePrintDlgSettings();
            dialogSettings.Owner = hwndOwner;

            // Page settings from the document, or else from the printer, are merged into the
            // DEVMODE so the dialog opens with the current paper setup.
            dialogSettings.DevMode = (PageSettings == null)
                                         ? PrinterSettings.GetHdevmode()
                                         : PrinterSettings.GetHdevmode(PageSettings);
            dialogSettings.DevNames = PrinterSettings.GetHdevnames();
            dialogSettings.MinPage = (short) PrinterSettings.MinimumPage;
            dialogSettings.FromPage = (short) PrinterSettings.MinimumPage;
            dialogSettings.MaxPage = (short) PrinterSettings.MaximumPage;
            dialogSettings.ToPage = (short) PrinterSettings.MaximumPage;
            dialogSettings.Copies = PrinterSettings.Copies;

            if (PrinterSettings.PrintRange == System.Drawing.Printing.PrintRange.AllPages)
            {
                dialogSettings.Flags |= WinPrintDialog.PD_ALLPAGES;
            }
            else if (PrinterSettings.PrintRange == System.Drawing.Printing.PrintRange.SomePages)
            {
                dialogSettings.Flags |= WinPrintDialog.PD_PAGENUMS;
            }

            if (!AllowSelection)
            {
                dialogSettings.Flags |= WinPrintDialog.PD_NOSELECTION;
            }
            if (!AllowSomePages)
            {
                dialogSettings.Flags |= WinPrintDialog.PD_NOPAGENUMS;
            }
            if (!AllowPrintToFile)
            {
                dialogSettings.Flags |= WinPrintDialog.PD_DISABLEPRINTTOFILE;
            }
            if (!ShowNetwork)
            {
                dialogSettings.Flags |= WinPrintDialog.PD_NONETWORKBUTTON;
            }
            if (PrintToFile)
            {
                dialogSettings.Flags |= WinPrintDialog.PD_PRINTTOFILE;
            }
            if (PrinterSettings.Collate)
            {
                dialogSettings.Flags |= WinPrintDialog.PD_COLLATE;
            }

            // Without this flag the dialog ignores PrintHook and no button customization happens.
            dialogSettings.Flags |= WinPrintDialog.PD_ENABLEPRINTHOOK;

            dialogSettings.PrintHook = PrintCustomizationMethod;

            // The working copy's page settings are pointed back at the copy, so edits through
            // either reach the same object.
            _printerSettingsTemp = PrinterSettings.Clone() as System.Drawing.Printing.PrinterSettings;
            if (_printerSettingsTemp != null)
            {
                _printerSettingsTemp.DefaultPageSettings.PrinterSettings = _printerSettingsTemp;
            }

            bool retVal;

            try
            {
                retVal = WinPrintDialog.PrintDlg(dialogSettings);
                // Settings are copied back only when the dialog is accepted.
                if (retVal)
                {
                    UpdatePrinterSettings(dialogSettings);
                }
            }
            catch (Exception e)
            {
                // Any failure, including an error while copying settings back, surfaces as
                // ApplicationException with the original error inside.
                throw new ApplicationException("The current printer caused a Windows error:\n ", e);
            }

            return retVal;
        }

        private void UpdatePrinterSettings(WinPrintDialog.IPrintDlgSettings pdlg)
        {
            // Temporary settings built from the dialog's handles, used to find the printer name
            // the dialog picked.
            var ps = new System.Drawing.Printing.PrinterSettings();
            ps.SetHdevmode(pdlg.DevMode);
            ps.SetHdevnames(pdlg.DevNames);
            if (_printerSettings.PrinterName != ps.PrinterName)
            {
                _printerSettingsTemp.PrinterName = ps.PrinterName;
            }
            var devModeValue = pdlg.DevMode;
            var devNamesValue = pdlg.DevNames;
            PrinterSettings.SetHdevmode(devModeValue);
            PrinterSettings.SetHdevnames(devNamesValue);
            if (PageSettings != null)
            {
                // Paper size is taken from the working copy because the properties dialog may have
                // changed it there.
                PageSettings.SetHdevmode(devModeValue);

                // Explicitly set the PaperSize from the values provided in the print dialog box.
                PageSettings.PaperSize = _printerSettingsTemp.DefaultPageSettings.PaperSize;
            }

            // The masked flag bits are cast straight to PrintRange, whose values match the dialog
            // flags.
            PrinterSettings.PrintRange = (System.Drawing.Printing.PrintRange) (pdlg.Flags & PrintRangeMask);
            PrintToFile = ((pdlg.Flags & WinPrintDialog.PD_PRINTTOFILE) != 0);
            PrinterSettings.PrintToFile = PrintToFile;

            // Page numbers are only read back when the Pages option could be chosen.
            if (AllowSomePages)
            {
                PrinterSettings.FromPage = pdlg.FromPage;
                PrinterSettings.ToPage = pdlg.ToPage;
            }

            // When the flag is clear, the dialog itself holds the copy count; when it is set, the
            // DEVMODE already carries copies and collate.
            if ((pdlg.Flags & WinPrintDialog.PD_USEDEVMODECOPIESANDCOLLATE) == 0)
            {
                if (Environment.OSVersion.Version.Major >= 6)
                {
                    // Starting from Vista it doesn't make sense to try to merge print settings, as ps doesn't contain
                    // actual settings.
                    PrinterSettings.Copies = pdlg.Copies;
                    PrinterSettings.Collate = (pdlg.Flags & WinPrintDialog.PD_COLLATE) == WinPrintDialog.PD_COLLATE;
                }
                else
                {
                    // Before Vista the larger of the dialog count and the DEVMODE count wins; 1
                    // and 3 give 3.
                    PrinterSettings.Copies = Math.Max(pdlg.Copies, ps.Copies);
                }
            }
        }

        /// <summary>
        ///     Resets all options to their default values.
        /// </summary>
        public override void Reset()
        {
            AllowSomePages = false;
            AllowPrintToFile = false;
            AllowSelection = false;
            PrintToFile = false;
            ShowNetwork = true;
            // Dropping the settings means the next read of PrinterSettings creates fresh defaults.
            _document = null;
            _printerSettings = null;
        }
    }
}
