/*
 * Shows a borderless, gradient-painted launcher window with two launch buttons and an exit button.
 * Both launch handlers first record the application folder in the current user's registry. They
 * then hide the buttons and start a two-stage timer chain that fades the window out and ends the
 * process. Next they drive AutoCAD over late-bound COM, sending a NETLOAD of WelnoNo.dll followed
 * by the ISSCAD command. The first button starts a new AutoCAD instance; on any failure it writes
 * a startup script and launches acad.exe, found by a registry and folder search. The second button
 * only attaches to an instance that is already running, and every path that shows an error box
 * first stops the timer chain and restores the buttons so the user can try again.
 */
using System;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;
using System.IO;
using System.Diagnostics;

namespace FancyWinFormApp
{
    /// <summary>
    /// Borderless launcher window. Each launch button stores the application folder under HKCU,
    /// loads WelnoNo.dll into AutoCAD over COM and then fades the window out and ends the process.
    /// </summary>
    public class Form1 : Form
    {
        private Button btnPokreniCAD;
        private Button btnPokreniAI;
        private Button btnIzlaz;
        private Label titleLabel;
        private Label copyright;
        private Label loadingLabel;
        /// <summary>
        /// A one-shot 2-second delay that hands over to fadeOutTimer. Both timers are created in
        /// InitializeFancyUI, so the launch handlers depend on that method having run.
        /// </summary>
        private System.Windows.Forms.Timer zatvoriTimer;
        private System.Windows.Forms.Timer fadeOutTimer;
        /// <summary>
        /// Nothing in this class ever assigns this field, so it stays null and Dispose skips it.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        public Form1()
        {
            // The order matters: InitializeComponent sets an 800x450 size and the title "Form1",
            // and InitializeFancyUI then overwrites both.
            InitializeComponent();
            InitializeFancyUI();

            // Učitavanje ikone
            string iconPath = Path.Combine(Application.StartupPath, "ISScad_Zoom.ico");
            // The icon is loaded only when the file sits beside the executable; otherwise the form
            // keeps its default icon.
            if (File.Exists(iconPath))
                this.Icon = new Icon(iconPath);
        }

        private void InitializeFancyUI()
        {
            this.Text = "ISScad v25";
            // With no border there is no title bar to drag, so OnMouseDown makes the whole client
            // area act as one.
            this.FormBorderStyle = FormBorderStyle.None;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ClientSize = new Size(900, 600 + 45);
            this.DoubleBuffered = true;

            // The full background is repainted on every Paint. Labels with a Transparent BackColor
            // let this gradient show through behind their text.
            this.Paint += (s, e) =>
            {
                using (LinearGradientBrush brush = new LinearGradientBrush(this.ClientRectangle,
                    Color.FromArgb(70, 130, 210), Color.FromArgb(20, 30, 70), LinearGradientMode.ForwardDiagonal))
                {
                    e.Graphics.FillRectangle(brush, this.ClientRectangle);
                }

                using (SolidBrush overlayBrush = new SolidBrush(Color.FromArgb(60, Color.White)))
                {
                    // The ellipse starts at negative coordinates, so only its lower-right part
                    // shows, as a soft highlight in the top-left corner.
                    e.Graphics.FillEllipse(overlayBrush, -200, -150, 600, 400);
                }
            };

            titleLabel = new Label();
            titleLabel.Text = "ISScad v25";
            titleLabel.Font = new Font("Segoe UI", 30, FontStyle.Bold);
            titleLabel.ForeColor = Color.White;
            titleLabel.BackColor = Color.Transparent;
            titleLabel.AutoSize = true;
            titleLabel.Location = new Point(40, 50);
            this.Controls.Add(titleLabel);

            int buttonWidth = 375;
            int buttonHeight = 75;
            int gap = 60;

            int yStart = 200;

            // Worked layout for the two top buttons: centerX = 900/2 = 450, totalWidth = 375*2 +
            // 60 = 810 and xStart = 450 - 405 = 45. The second button therefore starts at 45 + 375
            // + 60 = 480 and ends at 855.
            int centerX = this.ClientSize.Width / 2;
            int totalWidth = buttonWidth * 2 + gap;
            int xStart = centerX - totalWidth / 2;

            btnPokreniCAD = CreateFancyButton("Pokreni s AutoCAD-om", new Point(xStart, yStart), buttonWidth, buttonHeight);
            btnPokreniCAD.Click += PokreniCAD_Click;

            btnPokreniAI = CreateFancyButton("Pokreni samo ISScad", new Point(xStart + buttonWidth + gap, yStart), buttonWidth, buttonHeight);
            btnPokreniAI.Click += PokreniAI_Click;

            // The exit button is centred under the pair. Its x is 450 - 375/2 = 450 - 187 = 263
            // (integer division), and its y is 200 + 75 + 120 = 395.
            btnIzlaz = CreateFancyButton("Izlaz", new Point(centerX - buttonWidth / 2, yStart + buttonHeight + 120), buttonWidth, buttonHeight);
            btnIzlaz.Click += (s, e) => this.Close();

            loadingLabel = new Label();
            loadingLabel.Text = "Pokretanje u tijeku...";
            loadingLabel.Font = new Font("Segoe UI", 20, FontStyle.Italic);
            loadingLabel.ForeColor = Color.White;
            loadingLabel.BackColor = Color.Transparent;
            loadingLabel.AutoSize = true;
            loadingLabel.Visible = false;
            // Places the label at (290, 220), in the area the launch buttons cover, and it is only
            // shown once they are hidden.
            loadingLabel.Location = new Point(centerX - 160, yStart + 20);
            this.Controls.Add(loadingLabel);

            copyright = new Label();
            copyright.Text = "© 2025 Bralevel d.o.o.";
            copyright.Font = new Font("Segoe UI", 12, FontStyle.Italic);
            copyright.ForeColor = Color.FromArgb(200, 220, 220, 220);
            copyright.BackColor = Color.Transparent;
            copyright.Dock = DockStyle.Bottom;
            copyright.Height = 35;
            copyright.TextAlign = ContentAlignment.MiddleCenter;
            this.Controls.Add(this.btnPokreniCAD);
            this.Controls.Add(this.btnPokreniAI);
            this.Controls.Add(this.btnIzlaz);
            this.Controls.Add(copyright);

            zatvoriTimer = new System.Windows.Forms.Timer();
            zatvoriTimer.Interval = 2000; // 2000 ms = 2 sekunde
            // Stopping first makes this tick fire only once before the fade takes over.
            zatvoriTimer.Tick += (s, e) =>
            {
                zatvoriTimer.Stop();
                fadeOutTimer.Start();
            };

            fadeOutTimer = new System.Windows.Forms.Timer();
            fadeOutTimer.Interval = 20; // brzina fade-a
            fadeOutTimer.Tick += (s, e) =>
            {
                // Each 20 ms tick lowers opacity by 0.05, so from 1 the fade takes roughly 20
                // ticks, about 0.4 s, before the else branch runs.
                if (this.Opacity > 0)
                    this.Opacity -= 0.05; // postepeno smanjivanje
                else
                {
                    fadeOutTimer.Stop();
                    this.Close();
                    // Close alone would end Application.Run for this main form. Environment.Exit
                    // then also ends the process outright with exit code 0.
                    Environment.Exit(0); // potpuno zatvara aplikaciju
                }
            };
        }

        /// <summary>
        /// Builds a flat, borderless button whose corners are clipped round, and which lightens
        /// while the mouse is over it.
        /// </summary>
        private Button CreateFancyButton(string text, Point location, int width, int height)
        {
            Button btn = new Button();
            btn.Text = text;
            btn.Font = new Font("Segoe UI", 17, FontStyle.Bold);
            btn.Size = new Size(width, height);
            btn.Location = location;
            btn.FlatStyle = FlatStyle.Flat;
            btn.FlatAppearance.BorderSize = 0;
            btn.BackColor = Color.FromArgb(90, 150, 240);
            btn.ForeColor = Color.White;
            btn.Cursor = Cursors.Hand;

            // Each arc's bounding square is 25 px, so the corners are rounded with a 12.5 px
            // radius. Setting Region clips both drawing and clicks, so the clipped corners do not
            // respond.
            GraphicsPath path = new GraphicsPath();
            int radius = 25;
            Rectangle rect = new Rectangle(0, 0, btn.Width, btn.Height);
            path.AddArc(rect.X, rect.Y, radius, radius, 180, 90);
            path.AddArc(rect.Right - radius, rect.Y, radius, radius, 270, 90);
            path.AddArc(rect.Right - radius, rect.Bottom - radius, radius, radius, 0, 90);
            path.AddArc(rect.X, rect.Bottom - radius, radius, radius, 90, 90);
            path.CloseAllFigures();
            btn.Region = new Region(path);

            // The colour set on MouseLeave must match the BackColor set above, or the button keeps
            // a different colour after the first hover.
            btn.MouseEnter += (s, e) => btn.BackColor = Color.FromArgb(120, 180, 255);
            btn.MouseLeave += (s, e) => btn.BackColor = Color.FromArgb(90, 150, 240);

            return btn;
        }

        /// <summary>
        /// Starts a new AutoCAD instance over COM, loads WelnoNo.dll and runs ISSCAD. If any step
        /// fails, it falls back to writing a startup script and starting acad.exe with it.
        /// </summary>
        private void PokreniCAD_Click(object sender, EventArgs e)
        {
            string appPath = Application.StartupPath;
            // Makes sure the stored folder ends with a separator, for example "C:\ISScad" becomes
            // "C:\ISScad\".
            if (!appPath.EndsWith("\\")) appPath += "\\";

            // CreateSubKey opens the key or creates it if missing, and the folder is written under
            // the value name "Putanja".
            RegistryKey cadKey = Registry.CurrentUser.CreateSubKey(@"Software\CADProgrami");
            if (cadKey != null)
            {
                cadKey.SetValue("Putanja", appPath, RegistryValueKind.String);
                cadKey.Close();
            }

            object acadApp = null;
            object doc = null;

            string dllPath = Path.Combine(Application.StartupPath, "WelnoNo.dll");
            // Returns before the closing sequence starts, so a missing DLL leaves the window fully
            // usable.
            if (!File.Exists(dllPath))
            {
                MessageBox.Show("Nije pronađen WelnoNo.dll u folderu aplikacije:\n" + dllPath, "ISScad - Greška", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            try
            {
                // The fade-out timer starts here, before AutoCAD is created. The window then
                // closes on its own schedule unless an error box is shown below, which stops the
                // sequence and brings the buttons back.
                PokreniSekvencuZatvaranja();

                // Kreiranje AutoCAD aplikacije
                Type acadAppType = Type.GetTypeFromProgID("AutoCAD.Application");
                if (acadAppType == null) throw new Exception("AutoCAD COM objekt nije pronađen.");

                // Creating the type from its ProgID starts a fresh AutoCAD instance. It is then
                // made visible by setting Visible through reflection.
                acadApp = Activator.CreateInstance(acadAppType);
                acadAppType.InvokeMember("Visible", System.Reflection.BindingFlags.SetProperty, null, acadApp, new object[] { true });

                // Čekanje dostupnosti dokumenta
                for (int i = 0; i < 40; i++)
                {
                    // Reading ActiveDocument throws while AutoCAD is still starting. Each failure
                    // waits 500 ms, so 40 failed attempts wait about 20 s in total.
                    try
                    {
                        doc = acadAppType.InvokeMember("ActiveDocument", System.Reflection.BindingFlags.GetProperty, null, acadApp, null);
                        if (doc != null)
                        {
                            break;
                        }
                    }
                    catch
                    {
                        Thread.Sleep(500);
                    }
                }

                // Throwing here sends control to the script fallback below.
                if (doc == null) throw new Exception("AutoCAD dokument nije dostupan.");

                Type docType = doc.GetType();
                // Backslash is an escape character inside the quoted LISP string, so it is
                // doubled; for example C:\App\WelnoNo.dll becomes C:\\App\\WelnoNo.dll.
                string escapedDllPath = dllPath.Replace("\\", "\\\\");
                string cmd = $"(command \"netload\" \"{escapedDllPath}\")\n";
                docType.InvokeMember("SendCommand", System.Reflection.BindingFlags.InvokeMethod, null, doc, new object[] { cmd });
                // Gives NETLOAD time to finish before ISSCAD is sent. This handler runs on the UI
                // thread, so the timer Tick events, and with them the fade, only run after it
                // returns.
                Thread.Sleep(1200);
                docType.InvokeMember("SendCommand", System.Reflection.BindingFlags.InvokeMethod, null, doc, new object[] { "ISSCAD\n" });
            }
            catch (Exception)
            {
                // Fallback strategija koristeći skriptu
                if (acadApp != null)
                {
                    // Shuts down the instance started above before launching acad.exe with the
                    // script. Errors here are ignored because the fallback continues either way.
                    try { acadApp.GetType().InvokeMember("Quit", System.Reflection.BindingFlags.InvokeMethod, null, acadApp, null); } catch { }
                }
                try
                {
                    // The script has a fixed name in the temp folder and is rewritten on every
                    // fallback. A failed delete is ignored, but a failed write lands in the catch
                    // below.
                    string tempDir = Path.GetTempPath();
                    string scrPath = Path.Combine(tempDir, "ISScad_auto_run.scr");

                    if (File.Exists(scrPath))
                    {
                        try { File.Delete(scrPath); } catch { }
                    }

                    string loadLine = $"_.NETLOAD \"{dllPath}\"\r\n";
                    string runLine = "_.ISSCAD\r\n";
                    File.WriteAllText(scrPath, loadLine + runLine, Encoding.ASCII);

                    // FindAutoCADExecutable returns an empty string when nothing is found, and
                    // File.Exists("") is false, so that case goes to the warning branch.
                    string exePath = FindAutoCADExecutable();
                    if (File.Exists(exePath))
                    {
                        // The /b switch makes AutoCAD run the script at startup. The launcher does
                        // not wait for AutoCAD, and its own fade still closes it.
                        Process.Start(exePath, $"/b \"{scrPath}\"");
                    }
                    else
                    {
                        // The timers are stopped before the modal box, because the box keeps
                        // pumping messages; otherwise the fade could end the process while the
                        // warning is still open.
                        ZaustaviSekvencuZatvaranja();
                        MessageBox.Show("AutoCAD nije pronađen u registru ni COM objektu.\nPokreni ga ručno i učitaj WelnoNo.dll.",
                            "ISScad - Upozorenje", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
                catch (Exception ex2)
                {
                    // Stops the closing sequence for the same reason as above, before reporting
                    // the script error.
                    ZaustaviSekvencuZatvaranja();
                    MessageBox.Show("Greška prilikom pokušaja pokretanja putem skripte:\n" + ex2.Message, "ISScad - Greška", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// Unlike the first button, this handler never starts AutoCAD. It only attaches to a
        /// running instance, does not retry and has no script fallback.
        /// </summary>
        private void PokreniAI_Click(object sender, EventArgs e)
        {
            string appPath = Application.StartupPath;
            if (!appPath.EndsWith("\\")) appPath += "\\";

            RegistryKey cadKey = Registry.CurrentUser.CreateSubKey(@"Software\CADProgrami");
            if (cadKey != null)
            {
                cadKey.SetValue("Putanja", appPath, RegistryValueKind.String);
                cadKey.Close();
            }

            object acadApp = null;
            object doc = null;

            string dllPath = Path.Combine(Application.StartupPath, "WelnoNo.dll");
            try
            {
                PokreniSekvencuZatvaranja();

                Type acadAppType = Type.GetTypeFromProgID("AutoCAD.Application");
                if (acadAppType == null) throw new Exception("AutoCAD COM objekt nije pronađen.");

                // GetActiveObject throws when no AutoCAD instance is running, which lands in the
                // warning below.
                acadApp = Marshal.GetActiveObject("AutoCAD.Application");
                acadAppType.InvokeMember("Visible", System.Reflection.BindingFlags.SetProperty, null, acadApp, new object[] { true });

                // There is no wait loop here. A null ActiveDocument makes doc.GetType() throw and
                // reaches the same catch.
                doc = acadAppType.InvokeMember("ActiveDocument", System.Reflection.BindingFlags.GetProperty, null, acadApp, null);
                Type docType = doc.GetType();
                string escapedDllPath = dllPath.Replace("\\", "\\\\");
                string cmd = $"(command \"netload\" \"{escapedDllPath}\")\n";
                docType.InvokeMember("SendCommand", System.Reflection.BindingFlags.InvokeMethod, null, doc, new object[] { cmd });
                Thread.Sleep(1200);
                docType.InvokeMember("SendCommand", System.Reflection.BindingFlags.InvokeMethod, null, doc, new object[] { "ISSCAD\n" });
            }
            catch (Exception)
            {
                ZaustaviSekvencuZatvaranja();
                // Every failure, including a failed NETLOAD or SendCommand, shows this one
                // message.
                MessageBox.Show("Aplikacija ne može pronaći otvoren AutoCAD 3D program.", "ISScad - Upozorenje", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Shared by both launch paths. After this the form can no longer be used, and it closes 2
        /// seconds later plus the fade time, unless ZaustaviSekvencuZatvaranja stops it first.
        /// </summary>
        private void PokreniSekvencuZatvaranja()
        {
            // Sakrij kontrole
            btnPokreniCAD.Visible = false;
            btnPokreniAI.Visible = false;
            btnIzlaz.Visible = false;
            loadingLabel.Visible = true;

            // Pokreni tajmer zatvaranja programa
            zatvoriTimer.Start();
        }

        /// <summary>
        /// Undoes PokreniSekvencuZatvaranja. Opacity is reset because the fade may already have
        /// lowered it, and calling Stop on a timer that is not running has no effect.
        /// </summary>
        private void ZaustaviSekvencuZatvaranja()
        {
            zatvoriTimer.Stop();
            fadeOutTimer.Stop();
            this.Opacity = 1;
            btnPokreniCAD.Visible = true;
            btnPokreniAI.Visible = true;
            btnIzlaz.Visible = true;
            loadingLabel.Visible = false;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button == MouseButtons.Left)
            {
                // Releases mouse capture and sends the standard non-client left-button-down
                // message with the caption hit-test code, so Windows moves the borderless form as
                // if its title bar were dragged.
                this.Capture = false;
                System.Windows.Forms.Message m = System.Windows.Forms.Message.Create(this.Handle, 0xA1, new IntPtr(2), IntPtr.Zero);
                this.DefWndProc(ref m);
            }
        }

        /// <summary>
        /// Returns the full path of the first acad.exe that exists, or an empty string if none is
        /// found. It searches the registry first and then a fixed list of install folders.
        /// </summary>
        private string FindAutoCADExecutable()
        {
            try
            {
                string[] keyPaths = new string[]
                {
                    "SOFTWARE\\Autodesk\\AutoCAD",
                    "SOFTWARE\\WOW6432Node\\Autodesk\\AutoCAD"
                };

                foreach (string keyPath in keyPaths)
                {
                    // Both the native and the WOW6432Node branches of HKLM are searched. Inside
                    // each, the walk goes product key, then version subkeys, then release subkeys,
                    // in the order the registry lists them.
                    using (RegistryKey autocadKey = Registry.LocalMachine.OpenSubKey(keyPath))
                    {
                        if (autocadKey == null) continue;

                        foreach (string subKeyName in autocadKey.GetSubKeyNames())
                        {
                            using (RegistryKey versionKey = autocadKey.OpenSubKey(subKeyName))
                            {
                                if (versionKey == null) continue;

                                foreach (string releaseKeyName in versionKey.GetSubKeyNames())
                                {
                                    using (RegistryKey releaseKey = versionKey.OpenSubKey(releaseKeyName))
                                    {
                                        if (releaseKey == null) continue;

                                        // AcadLocation is preferred, and Location is used only
                                        // when AcadLocation is missing or not a string.
                                        string location = releaseKey.GetValue("AcadLocation") as string ??
                                                          releaseKey.GetValue("Location") as string;
                                        if (!string.IsNullOrEmpty(location))
                                        {
                                            string exePath = Path.Combine(location, "acad.exe");
                                            if (File.Exists(exePath)) return exePath;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch { }

            // Standardne fallback putanje
            string[] standardPaths = new string[]
            {
                @"C:\Program Files\Autodesk\AutoCAD 2028\acad.exe",
                @"C:\Program Files\Autodesk\AutoCAD 2027\acad.exe",
                @"C:\Program Files\Autodesk\AutoCAD 2026\acad.exe",
                @"C:\Program Files\Autodesk\AutoCAD 2025\acad.exe",
                @"C:\Program Files\Autodesk\AutoCAD 2024\acad.exe",
                @"C:\Program Files\Autodesk\AutoCAD 2023\acad.exe",
                @"C:\Program Files\Autodesk\AutoCAD 2022\acad.exe",
                @"C:\Program Files\Autodesk\AutoCAD 2021\acad.exe",
                @"C:\Program Files\Autodesk\AutoCAD 2020\acad.exe",
                @"C:\Program Files\Autodesk\AutoCAD 2019\acad.exe",
                @"C:\Program Files\Autodesk\AutoCAD 2018\acad.exe"
            };

            // The fixed paths are checked newest first, so the highest installed version in the
            // list wins.
            foreach (string path in standardPaths)
            {
                if (File.Exists(path)) return path;
            }

            return string.Empty;
        }

        private void Form1_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Since components is never assigned, only base.Dispose does work here.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Designer defaults; InitializeFancyUI later overrides the size and title set here.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(800, 450);
            this.Name = "Form1";
            this.Text = "Form1";
            this.Load += new System.EventHandler(this.Form1_Load);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
