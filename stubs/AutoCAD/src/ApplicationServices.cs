// A plain stand-in for AutoCAD's .NET API (ApplicationServices), written for this project: one
// application with its documents, system variables and dialogs. Commands sent with SendStringToExecute
// are queued for the host runner.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using AcStandIn;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public enum DocumentLockMode { Read = 4, Write = 8 }

    public sealed partial class DocumentLock : IDisposable
    {
        internal DocumentLock() { }
        public void Dispose() { }
    }

    public sealed partial class Document : DisposableWrapper
    {
        internal Document(Database db, string name)
        {
            Database = db; Name = name; Editor = new Editor(this);
        }
        public Database Database { get; }
        public Editor Editor { get; }
        public string Name { get; internal set; }
        public TransactionManager TransactionManager => Database.TransactionManager;
        public Hashtable UserData { get; } = new Hashtable();
        public bool IsActive => Application.DocumentManager.MdiActiveDocument == this;
        public bool IsReadOnly { get; internal set; }
        public bool IsNamedDrawing => System.IO.Path.IsPathRooted(Name);
        public Windows.Window Window { get; } = new Windows.Window();
        public object AcadDocument => new Interop.AcadDocument(this);
        public DocumentLock LockDocument() => new DocumentLock();
        public DocumentLock LockDocument(DocumentLockMode mode, string globalCommandName, string localCommandName, bool promptIfFails) => new DocumentLock();
        /// <summary>Queues the string; the host runs it after the current command.</summary>
        public void SendStringToExecute(string command, bool activate, bool wrapUpInactiveDoc, bool echoCommand) => Host.Queue(command);
        public override string ToString() => Name;

        internal void RaiseCommandWillStart(string name) => CommandWillStart?.Invoke(this, new CommandEventArgs(name));
        internal void RaiseCommandEnded(string name) => CommandEnded?.Invoke(this, new CommandEventArgs(name));
        internal void RaiseCommandCancelled(string name) => CommandCancelled?.Invoke(this, new CommandEventArgs(name));
        public event CommandEventHandler CommandWillStart;
        public event CommandEventHandler CommandEnded;
        public event CommandEventHandler CommandCancelled;
        public event EventHandler ImpliedSelectionChanged;
        public event DocumentBeginCloseEventHandler BeginDocumentClose;
        public event EventHandler ViewChanged;
    }

    public delegate void CommandEventHandler(object sender, CommandEventArgs e);
    public partial class CommandEventArgs : EventArgs
    {
        public CommandEventArgs(string name) { GlobalCommandName = name; }
        public string GlobalCommandName { get; }
    }
    public delegate void DocumentBeginCloseEventHandler(object sender, DocumentBeginCloseEventArgs e);
    public partial class DocumentBeginCloseEventArgs : EventArgs { }
    public delegate void DocumentCollectionEventHandler(object sender, DocumentCollectionEventArgs e);
    public partial class DocumentCollectionEventArgs : EventArgs
    {
        public DocumentCollectionEventArgs(Document d) { Document = d; }
        public Document Document { get; }
    }
    public delegate void DocumentDestroyedEventHandler(object sender, DocumentDestroyedEventArgs e);
    public partial class DocumentDestroyedEventArgs : EventArgs
    {
        public DocumentDestroyedEventArgs(string fileName) { FileName = fileName; }
        public string FileName { get; }
        /// <summary>The drawing is closed when this is raised, so no document is left.</summary>
        public Document Document => null;
    }

    public sealed partial class DocumentCollection : IEnumerable
    {
        private readonly List<Document> docs = new List<Document>();
        private Document active;
        internal DocumentCollection() { }
        public Document MdiActiveDocument
        {
            get { if (active == null) { active = NewDocument("Drawing1.dwg", new Database(true, false)); } return active; }
            set { if (value != null && value != active) { var old = active; active = value; DocumentToBeDeactivated?.Invoke(this, new DocumentCollectionEventArgs(old)); DocumentBecameCurrent?.Invoke(this, new DocumentCollectionEventArgs(value)); DocumentActivated?.Invoke(this, new DocumentCollectionEventArgs(value)); } }
        }
        public Document CurrentDocument => MdiActiveDocument;
        public Document GetDocument(Database db) => docs.FirstOrDefault(d => d.Database == db);
        public int Count => docs.Count;
        internal Document NewDocument(string name, Database db)
        {
            var d = new Document(db, name); docs.Add(d);
            if (active == null) active = d;
            HostApplicationServices.WorkingDatabase = db;
            DocumentCreated?.Invoke(this, new DocumentCollectionEventArgs(d));
            return d;
        }
        internal void Remove(Document d)
        {
            DocumentToBeDestroyed?.Invoke(this, new DocumentCollectionEventArgs(d));
            docs.Remove(d);
            if (active == d) { active = docs.FirstOrDefault(); if (active != null) HostApplicationServices.WorkingDatabase = active.Database; }
            DocumentDestroyed?.Invoke(this, new DocumentDestroyedEventArgs(d.Name));
        }
        public System.Threading.Tasks.Task ExecuteInCommandContextAsync(Func<object, System.Threading.Tasks.Task> callback, object userData) => callback(userData);
        public IEnumerator GetEnumerator() => docs.ToList().GetEnumerator();
        public event DocumentCollectionEventHandler DocumentActivated;
        public event DocumentCollectionEventHandler DocumentCreated;
        public event DocumentCollectionEventHandler DocumentToBeDestroyed;
        public event DocumentDestroyedEventHandler DocumentDestroyed;
        public event DocumentCollectionEventHandler DocumentBecameCurrent;
        public event DocumentCollectionEventHandler DocumentToBeDeactivated;
        public event DocumentCollectionEventHandler DocumentCreateStarted;
    }

    public static partial class DocumentCollectionExtension
    {
        public static Document Add(this DocumentCollection dc, string templateFileName)
        {
            var d = dc.NewDocument("Drawing" + (dc.Count + 1) + ".dwg", new Database(true, false));
            return d;
        }
        public static Document Open(this DocumentCollection dc, string fileName) => Open(dc, fileName, false, null);
        public static Document Open(this DocumentCollection dc, string fileName, bool forReadOnly) => Open(dc, fileName, forReadOnly, null);
        public static Document Open(this DocumentCollection dc, string fileName, bool forReadOnly, string password)
        {
            var db = new Database(false, true);
            db.ReadDwgFile(fileName, System.IO.FileShare.Read, true, password);
            var d = dc.NewDocument(System.IO.Path.GetFullPath(fileName), db); d.IsReadOnly = forReadOnly;
            dc.MdiActiveDocument = d;
            return d;
        }
    }

    public static partial class DocumentExtension
    {
    }

    public static partial class Application
    {
        public static DocumentCollection DocumentManager { get; } = new DocumentCollection();
        public static Windows.Window MainWindow { get; } = new Windows.Window();
        public static Version Version => new Version(24, 0);
        public static object AcadApplication { get; } = new Interop.AcadApplication();

        public static System.Windows.Forms.DialogResult ShowModalDialog(System.Windows.Forms.Form form) => ShowModalDialog(null, form, true);
        public static System.Windows.Forms.DialogResult ShowModalDialog(System.Windows.Forms.IWin32Window owner, System.Windows.Forms.Form form) => ShowModalDialog(owner, form, true);
        public static System.Windows.Forms.DialogResult ShowModalDialog(System.Windows.Forms.IWin32Window owner, System.Windows.Forms.Form form, bool persist)
        {
            Host.Write("\n[dialog " + form.Name + " \"" + form.Text + "\"]");
            // As in AutoCAD, a modal form that hides itself ends its dialog (Mono's ShowDialog would keep waiting), and
            // when it shows itself again (the user picked in the drawing) it stays open, modeless, and the user goes on in it.
            bool hid = false, shownAgain = false;
            EventHandler changed = (s, e) =>
            {
                if (!form.Modal || ByDialogLoop()) return;
                if (!form.Visible && form.DialogResult == System.Windows.Forms.DialogResult.None) { form.DialogResult = System.Windows.Forms.DialogResult.Cancel; hid = true; }
                else if (hid) shownAgain = form.Visible;
            };
            form.VisibleChanged += changed;
            var r = form.ShowDialog();
            form.VisibleChanged -= changed;
            Host.Write("\n[dialog " + form.Name + " closed: " + r + "]");
            if (shownAgain && !form.IsDisposed) { Host.Write("\n[dialog " + form.Name + " shown again, modeless]"); form.Show(); }
            return r;
        }
        /// <summary>Whether the form's visibility changes by ShowDialog itself (its start or end), not by the form's code.</summary>
        private static bool ByDialogLoop()
        {
            var swf = typeof(System.Windows.Forms.Form).Assembly;
            var caller = new System.Diagnostics.StackTrace().GetFrames().Select(f => f.GetMethod()).SkipWhile(m => m?.DeclaringType?.Assembly != swf).FirstOrDefault(m => m?.DeclaringType?.Assembly != swf);
            return caller?.DeclaringType == typeof(Application);
        }
        public static bool? ShowModalWindow(System.Windows.Window window) => ShowModalWindow(IntPtr.Zero, window, true);
        public static bool? ShowModalWindow(IntPtr owner, System.Windows.Window window) => ShowModalWindow(owner, window, true);
        public static bool? ShowModalWindow(IntPtr owner, System.Windows.Window window, bool persist) => window.ShowDialog();
        public static bool? ShowModalWindow(System.Windows.Window owner, System.Windows.Window window) => window.ShowDialog();
        public static void ShowModelessWindow(System.Windows.Window window) => window.Show();
        public static void ShowModelessWindow(IntPtr owner, System.Windows.Window window) => window.Show();
        public static void ShowModelessWindow(IntPtr owner, System.Windows.Window window, bool persist) => window.Show();
        public static void ShowAlertDialog(string message) => Host.Write("\n[alert] " + message);
        public static void UpdateScreen() { }

        public static object GetSystemVariable(string name) => SysVars.Get(name);
        public static void SetSystemVariable(string name, object value) { SysVars.Set(name, value); SystemVariableChanged?.Invoke(null, new SystemVariableChangedEventArgs(name, true)); }

        public static event EventHandler Idle;
        public static event EventHandler QuitWillStart;
        public static event EventHandler BeginQuit;
        public static event SystemVariableChangedEventHandler SystemVariableChanged;
        internal static void RaiseIdle() => Idle?.Invoke(null, EventArgs.Empty);
        internal static void RaiseQuit() { BeginQuit?.Invoke(null, EventArgs.Empty); QuitWillStart?.Invoke(null, EventArgs.Empty); }
    }

    public delegate void SystemVariableChangedEventHandler(object sender, SystemVariableChangedEventArgs e);
    public partial class SystemVariableChangedEventArgs : EventArgs
    {
        public SystemVariableChangedEventArgs(string name, bool changed) { Name = name; Changed = changed; }
        public string Name { get; }
        public bool Changed { get; }
    }

    /// <summary>System variables: those the database keeps are read from it, the rest are kept here.</summary>
    internal static partial class SysVars
    {
        private static readonly Dictionary<string, object> vals = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase)
        {
            ["OSMODE"] = (short)4133, ["CMDECHO"] = (short)1, ["FILEDIA"] = (short)1, ["PICKFIRST"] = (short)1, ["ATTREQ"] = (short)1,
            ["ATTDIA"] = (short)0, ["NOMUTT"] = (short)0, ["EXPERT"] = (short)0, ["HIGHLIGHT"] = (short)1, ["BLIPMODE"] = (short)0,
            ["SNAPMODE"] = (short)0, ["GRIDMODE"] = (short)0, ["DYNMODE"] = (short)3, ["MIRRTEXT"] = (short)0, ["PEDITACCEPT"] = (short)0,
            ["DELOBJ"] = (short)1, ["HPASSOC"] = (short)1, ["HPNAME"] = "ANSI31", ["HPSCALE"] = 1.0, ["HPANG"] = 0.0, ["PLINEWID"] = 0.0,
            ["SELECTIONPREVIEW"] = (short)3, ["QAFLAGS"] = (short)0, ["UNDOCTL"] = (short)5, ["LWDISPLAY"] = (short)0,
            ["PROXYNOTICE"] = (short)1, ["DRAGMODE"] = (short)2, ["USERR1"] = 0.0, ["USERR2"] = 0.0, ["USERR3"] = 0.0, ["USERR4"] = 0.0,
            ["USERR5"] = 0.0, ["USERI1"] = (short)0, ["USERI2"] = (short)0, ["USERI3"] = (short)0, ["USERI4"] = (short)0, ["USERI5"] = (short)0,
            ["USERS1"] = "", ["USERS2"] = "", ["USERS3"] = "", ["USERS4"] = "", ["USERS5"] = "", ["ACADVER"] = "24.0s (stand-in)",
            ["PRODUCT"] = "AutoCAD", ["PROGRAM"] = "acad", ["LOCALE"] = "ENU", ["CVPORT"] = (short)2, ["VIEWSIZE"] = 297.0,
            ["VIEWCTR"] = new Point3d(210, 148.5, 0), ["SCREENSIZE"] = new Point2d(1280, 720), ["DBMOD"] = (short)0, ["OSNAPZ"] = (short)0,
            ["ORTHOMODE"] = (short)0, ["POLARMODE"] = (short)0, ["AUTOSNAP"] = (short)63, ["PICKBOX"] = (short)3, ["APERTURE"] = (short)10,
            ["CANNOSCALEVALUE"] = 1.0, ["ISAVEPERCENT"] = (short)50, ["SDI"] = (short)0, ["TASKBAR"] = (short)1, ["WHIPTHREAD"] = (short)1,
            ["INSUNITSDEFSOURCE"] = (short)4, ["INSUNITSDEFTARGET"] = (short)4, ["LASTPOINT"] = new Point3d(), ["MENUBAR"] = (short)0,
            ["TEXTEVAL"] = (short)0, ["TRIMEXTENDMODE"] = (short)1, ["SECURELOAD"] = (short)1, ["LISPSYS"] = (short)1,
            ["BACKGROUNDPLOT"] = (short)2, ["TARGET"] = new Point3d(0, 0, 0), ["UCSICON"] = (short)3
        };
        private static Database Db => HostApplicationServices.WorkingDatabase;
        public static object Get(string name)
        {
            var d = Db;
            switch ((name ?? "").ToUpperInvariant())
            {
                case "CLAYER": return ((LayerTableRecord)d.Clayer.GetObject(OpenMode.ForRead)).Name;
                case "TEXTSTYLE": return ((TextStyleTableRecord)d.Textstyle.GetObject(OpenMode.ForRead)).Name;
                case "DIMSTYLE": return ((DimStyleTableRecord)d.Dimstyle.GetObject(OpenMode.ForRead)).Name;
                case "CELTYPE": return ((LinetypeTableRecord)d.Celtype.GetObject(OpenMode.ForRead)).Name;
                case "CECOLOR": return d.Cecolor.ToString();
                case "TEXTSIZE": return d.Textsize;
                case "DIMSCALE": return d.Dimscale;
                case "LTSCALE": return d.Ltscale;
                case "PDMODE": return (short)d.Pdmode;
                case "PDSIZE": return d.Pdsize;
                case "INSUNITS": return (short)d.Insunits;
                case "MEASUREMENT": return (short)d.Measurement;
                case "LUNITS": return (short)d.Lunits;
                case "LUPREC": return (short)d.Luprec;
                case "TILEMODE": return (short)(d.TileMode ? 1 : 0);
                case "CTAB": return LayoutManager.Current.CurrentLayout;
                case "EXTMIN": return d.Extmin;
                case "EXTMAX": return d.Extmax;
                case "INSBASE": return d.Insbase;
                case "DWGNAME": return System.IO.Path.GetFileName(Application.DocumentManager.MdiActiveDocument.Name);
                case "DWGPREFIX": { var n = Application.DocumentManager.MdiActiveDocument.Name; var dir = System.IO.Path.GetDirectoryName(n); return string.IsNullOrEmpty(dir) ? Environment.CurrentDirectory + "\\" : dir + "\\"; }
                case "DWGTITLED": return (short)(Application.DocumentManager.MdiActiveDocument.IsNamedDrawing ? 1 : 0);
                case "UCSORG": return d.Ucsorg;
                case "UCSXDIR": return d.Ucsxdir;
                case "UCSYDIR": return d.Ucsydir;
                case "DATE": return DateTime.Now.ToOADate() + 2415018.5;
                case "CDATE": return double.Parse(DateTime.Now.ToString("yyyyMMdd.HHmmss"), System.Globalization.CultureInfo.InvariantCulture);
                case "MILLISECS": return Environment.TickCount;
                case "CMDNAMES": return AcStandIn.Host.CurrentCommand ?? "";
            }
            return vals.TryGetValue(name ?? "", out var v) ? v : null;
        }
        public static void Set(string name, object value)
        {
            var d = Db;
            switch ((name ?? "").ToUpperInvariant())
            {
                case "CLAYER": d.Clayer = ((LayerTable)d.LayerTableId.GetObject(OpenMode.ForRead))[Convert.ToString(value)]; return;
                case "TEXTSTYLE": d.Textstyle = ((TextStyleTable)d.TextStyleTableId.GetObject(OpenMode.ForRead))[Convert.ToString(value)]; return;
                case "DIMSTYLE": d.Dimstyle = ((DimStyleTable)d.DimStyleTableId.GetObject(OpenMode.ForRead))[Convert.ToString(value)]; return;
                case "CELTYPE": d.Celtype = ((LinetypeTable)d.LinetypeTableId.GetObject(OpenMode.ForRead))[Convert.ToString(value)]; return;
                case "TEXTSIZE": d.Textsize = Convert.ToDouble(value); return;
                case "DIMSCALE": d.Dimscale = Convert.ToDouble(value); return;
                case "LTSCALE": d.Ltscale = Convert.ToDouble(value); return;
                case "PDMODE": d.Pdmode = Convert.ToInt32(value); return;
                case "PDSIZE": d.Pdsize = Convert.ToDouble(value); return;
                case "INSUNITS": d.Insunits = (UnitsValue)Convert.ToInt32(value); return;
                case "LUNITS": d.Lunits = Convert.ToInt32(value); return;
                case "LUPREC": d.Luprec = Convert.ToInt32(value); return;
                case "TILEMODE": d.TileMode = Convert.ToInt32(value) != 0; return;
                case "CTAB": LayoutManager.Current.CurrentLayout = Convert.ToString(value); return;
            }
            vals[name] = value;
        }
    }
}

namespace Autodesk.AutoCAD.ApplicationServices.Core
{
    /// <summary>The core application: the same application as ApplicationServices.Application.</summary>
    public static partial class Application
    {
        public static ApplicationServices.DocumentCollection DocumentManager => ApplicationServices.Application.DocumentManager;
        public static Windows.Window MainWindow => ApplicationServices.Application.MainWindow;
        public static Version Version => ApplicationServices.Application.Version;
        public static object GetSystemVariable(string name) => ApplicationServices.Application.GetSystemVariable(name);
        public static void SetSystemVariable(string name, object value) => ApplicationServices.Application.SetSystemVariable(name, value);
        public static void ShowAlertDialog(string message) => ApplicationServices.Application.ShowAlertDialog(message);
        public static void UpdateScreen() { }
        public static bool? ShowModalWindow(System.Windows.Window window) => ApplicationServices.Application.ShowModalWindow(window);
        public static bool? ShowModalWindow(IntPtr owner, System.Windows.Window window) => ApplicationServices.Application.ShowModalWindow(owner, window);
        public static void ShowModelessWindow(System.Windows.Window window) => ApplicationServices.Application.ShowModelessWindow(window);
        public static void ShowModelessWindow(IntPtr owner, System.Windows.Window window) => ApplicationServices.Application.ShowModelessWindow(owner, window);
        public static event EventHandler QuitWillStart { add => ApplicationServices.Application.QuitWillStart += value; remove => ApplicationServices.Application.QuitWillStart -= value; }
        public static event EventHandler Idle { add => ApplicationServices.Application.Idle += value; remove => ApplicationServices.Application.Idle -= value; }
        public static event ApplicationServices.SystemVariableChangedEventHandler SystemVariableChanged { add => ApplicationServices.Application.SystemVariableChanged += value; remove => ApplicationServices.Application.SystemVariableChanged -= value; }
    }
}
