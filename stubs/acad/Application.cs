// Stand-in for AutoCAD's API, written for this project: the application, its documents and
// system variables, windows and palettes (no AutoCAD code is used).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using AcadStandIn;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.ApplicationServices.Core
{
    public static class Application
    {
        internal static readonly Dictionary<string, object> Variables = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        static Application() { ResetVariables(); }
        internal static void ResetVariables()
        {
            Variables.Clear();
            // Only these six variables and CLAYER exist here; any other name throws eInvalidInput,
            // whereas AutoCAD knows many more system variables.
            foreach (var kv in new (string, object)[] { ("ACADVER", "25.0s (LMS Tech)"), ("CVPORT", (short)2), ("INSUNITS", (short)4),
                ("NEWTABMODE", (short)0), ("STARTMODE", (short)0), ("STARTUP", (short)0) })
                Variables[kv.Item1] = kv.Item2;
        }

        public static DocumentCollection DocumentManager { get; } = new DocumentCollection();
        public static Windows.Window MainWindow { get; } = new Windows.Window();

        public static object GetSystemVariable(string name)
        {
            if (name.Equals("CLAYER", StringComparison.OrdinalIgnoreCase))
                return ((SymbolTableRecord)DocumentManager.MdiActiveDocument.Database.Clayer.Obj).Name;
            if (!Variables.TryGetValue(name, out var v)) throw new Exception("eInvalidInput");
            return v;
        }

        public static void SetSystemVariable(string name, object value)
        {
            if (name.Equals("CLAYER", StringComparison.OrdinalIgnoreCase))
            {
                var db = DocumentManager.MdiActiveDocument.Database;
                db.Clayer = ((LayerTable)db.LayerTableId.Obj)[Convert.ToString(value)];
                return;
            }
            if (!Variables.TryGetValue(name, out var old) || name.Equals("ACADVER", StringComparison.OrdinalIgnoreCase)) throw new Exception("eInvalidInput");
            Variables[name] = old is short ? Convert.ToInt16(value) : value;
        }
    }
}

namespace Autodesk.AutoCAD.ApplicationServices
{
    public static class Application
    {
        public static DocumentCollection DocumentManager => Core.Application.DocumentManager;
        public static Windows.Window MainWindow => Core.Application.MainWindow;
        public static object GetSystemVariable(string name) => Core.Application.GetSystemVariable(name);
        public static void SetSystemVariable(string name, object value) => Core.Application.SetSystemVariable(name, value);
        /// <summary>Mono leaves the other windows disabled when a modal dialog ends by hiding itself
        /// (as most of the plug-ins' dialogs do); Windows enables them again, and so does this.</summary>
        public static DialogResult ShowModalDialog(Form formToShow)
        {
            Host.EnsureTimer();
            var enabled = System.Windows.Forms.Application.OpenForms.Cast<Form>().Where(f => f != formToShow && f.Enabled).ToList();
            try { return formToShow.ShowDialog(); }
            finally { enabled.ForEach(f => f.Enabled = true); }
        }
        public static void ShowModelessDialog(Form formToShow) => formToShow.Show();
    }

    public delegate void DocumentCollectionEventHandler(object sender, DocumentCollectionEventArgs e);

    public sealed class DocumentCollectionEventArgs : EventArgs
    {
        internal DocumentCollectionEventArgs(Document d) { Document = d; }
        public Document Document { get; }
    }

    public sealed class DocumentCollection
    {
        Document active;
        /// <summary>The one document; a new drawing is made at first use.</summary>
        public Document MdiActiveDocument => active ?? MakeCurrent(new Document(new Database(true, false)));
        public event DocumentCollectionEventHandler DocumentBecameCurrent;
        internal Document MakeCurrent(Document d)
        {
            active = d;
            DocumentBecameCurrent?.Invoke(this, new DocumentCollectionEventArgs(d));
            return d;
        }
    }

    /// <summary>
    /// Nothing is locked in this stub; AutoCAD's document lock holds until it is disposed.
    /// </summary>
    public sealed class DocumentLock : Runtime.DisposableWrapper { }

    public sealed class Document
    {
        internal Document(Database db) { Database = db; Editor = new Editor(this); }
        public Database Database { get; }
        public Editor Editor { get; }
        public DatabaseServices.TransactionManager TransactionManager => Database.TransactionManager;
        public DocumentLock LockDocument() => new DocumentLock();

        /// <summary>ESC characters are dropped; the rest runs as input once the current command returns.</summary>
        public void SendStringToExecute(string command, bool activate, bool wrapUpInactiveDoc, bool echoCommand)
            => Host.Defer(command.Replace("\u001b", ""));
    }
}

namespace Autodesk.AutoCAD.Windows
{
    public enum DockSides { Left = 4096 }

    public class Window
    {
        internal Window() { }
        /// <summary>
        /// Always IntPtr.Zero here, where AutoCAD gives the handle of its main window.
        /// </summary>
        public IntPtr Handle => IntPtr.Zero;
        public virtual Size Size { get; set; }
        public virtual bool Visible { get; set; }
    }

    /// <summary>A tool window that holds the palette's controls; closing it hides it.</summary>
    public class PaletteSet : Window
    {
        internal readonly Form Form;
        public PaletteSet(string name, Guid toolID)
        {
            Form = new Form { Text = name, Name = "PaletteSet", FormBorderStyle = FormBorderStyle.SizableToolWindow, ShowInTaskbar = false };
            Form.FormClosing += (s, e) => { if (e.CloseReason == CloseReason.UserClosing) { e.Cancel = true; Form.Hide(); } };
        }
        /// <summary>
        /// Each control fills the one form, so controls added to the same set overlap; AutoCAD
        /// gives each palette its own tab.
        /// </summary>
        public void Add(string name, Control control) { control.Dock = DockStyle.Fill; Form.Controls.Add(control); }
        /// <summary>
        /// Dock and DockEnabled are only stored: the form floats and never docks, unlike AutoCAD's
        /// palette set.
        /// </summary>
        public DockSides Dock { get; set; }
        public DockSides DockEnabled { get; set; }
        public Size MinimumSize { get => Form.MinimumSize; set => Form.MinimumSize = value; }
        public override Size Size { get => Form.Size; set => Form.Size = value; }
        public override bool Visible { get => Form.Visible; set { if (value) Form.Show(); else Form.Hide(); } }
    }
}

namespace Autodesk.AutoCAD.Internal
{
    public static class Utils
    {
        /// <summary>
        /// Does nothing here; AutoCAD moves the keyboard focus to the drawing view.
        /// </summary>
        public static void SetFocusToDwgView() { }
    }
}
