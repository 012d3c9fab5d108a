// A plain stand-in for AutoCAD's .NET API (Windows), written for this project: the main window, the
// palette set (a plain Windows Forms form that holds its controls) and the host's file and colour dialogs.
using System;
using System.Collections.Generic;
using System.Drawing;
using Color = Autodesk.AutoCAD.Colors.Color;
using Autodesk.AutoCAD.Colors;
using AcStandIn;

namespace Autodesk.AutoCAD.Windows
{
    public partial class Window
    {
        public IntPtr Handle => IntPtr.Zero;
        public virtual string Text { get; set; } = "AutoCAD";
        public virtual bool Visible { get; set; } = true;
        public virtual Point Location { get; set; }
        public virtual Size Size { get; set; } = new Size(1280, 720);
        public System.Windows.Forms.FormWindowState WindowState { get; set; } = System.Windows.Forms.FormWindowState.Maximized;
        public Icon Icon { get; set; }
        public void Focus() { }
    }

    [Flags]
    public enum PaletteSetStyles
    {
        ShowPropertiesMenu = 2, ShowAutoHideButton = 4, ShowCloseButton = 8, Snappable = 16, UsePaletteNameAsTitleForSingle = 128, PauseAutoRollupForChildModalDialog = 2048
    }
    [Flags] public enum DockSides { None = 0, Left = 4096, Right = 8192, Top = 16384, Bottom = 32768 }
    public enum StateEventIndex { Hide = 0, Show = 1 }

    public partial class Palette
    {
        internal Palette(PaletteSet owner, string name) { PaletteSet = owner; Name = name; }
        public string Name { get; set; }
        public PaletteSet PaletteSet { get; }
    }

    public delegate void PaletteActivatedEventHandler(object sender, PaletteActivatedEventArgs e);
    public delegate void PaletteSetStateEventHandler(object sender, PaletteSetStateEventArgs e);
    public partial class PaletteSetStateEventArgs : EventArgs
    {
        public PaletteSetStateEventArgs(StateEventIndex s) { NewState = s; }
        public StateEventIndex NewState { get; }
    }

    /// <summary>Holds its Windows Forms controls on a plain form that is shown while the set is visible.
    /// WPF visuals are kept but not shown.</summary>
    public partial class PaletteSet : Window, IDisposable
    {
        internal readonly System.Windows.Forms.Form form = new System.Windows.Forms.Form();
        public System.Drawing.Size MaximumSize { get => form.MaximumSize; set => form.MaximumSize = value; }
        private readonly System.Windows.Forms.TabControl tabs = new System.Windows.Forms.TabControl { Dock = System.Windows.Forms.DockStyle.Fill };
        private readonly List<Palette> palettes = new List<Palette>();
        private readonly List<object> visuals = new List<object>();
        public PaletteSet(string name) : this(name, Guid.Empty) { }
        public PaletteSet(string name, Guid toolId) : this(name, null, toolId) { }
        public PaletteSet(string name, string cmd, Guid toolId)
        {
            Name = name; form.Text = name; form.Name = "PaletteSet"; form.Controls.Add(tabs); form.Size = new Size(300, 600);
            form.FormClosing += (s, e) => { if (e.CloseReason == System.Windows.Forms.CloseReason.UserClosing) { e.Cancel = true; Visible = false; } };
        }
        public string Name { get => form.Text; set => form.Text = value; }
        public int Count => palettes.Count;
        public Palette this[int i] => palettes[i];
        public Palette Add(string name, System.Windows.Forms.Control control)
        {
            var page = new System.Windows.Forms.TabPage(name);
            control.Dock = System.Windows.Forms.DockStyle.Fill;
            page.Controls.Add(control); tabs.TabPages.Add(page);
            var p = new Palette(this, name); palettes.Add(p); return p;
        }
        public Palette Add(string name, Uri htmlPage) { var p = new Palette(this, name); palettes.Add(p); return p; }
        public Palette AddVisual(string name, System.Windows.Media.Visual control) => AddVisual(name, control, true);
        public Palette AddVisual(string name, System.Windows.Media.Visual control, bool bResizeContentToPaletteSize)
        {
            visuals.Add(control); var p = new Palette(this, name); palettes.Add(p); return p;
        }
        public void Remove(int index) { palettes.RemoveAt(index); if (index < tabs.TabPages.Count) tabs.TabPages.RemoveAt(index); }
        public void Activate(int index) { if (index < tabs.TabPages.Count) tabs.SelectedIndex = index; }
        public override string Text { get => form.Text; set => form.Text = value; }
        public override bool Visible
        {
            get => form.Visible;
            set
            {
                if (value == form.Visible) return;
                if (value) { Host.Write("\n[palette \"" + Name + "\" shown]"); form.Show(); }
                else form.Hide();
                StateChanged?.Invoke(this, new PaletteSetStateEventArgs(value ? StateEventIndex.Show : StateEventIndex.Hide));
            }
        }
        public override Size Size { get => form.Size; set => form.Size = value; }
        public Size MinimumSize { get => form.MinimumSize; set => form.MinimumSize = value; }
        public override Point Location { get => form.Location; set => form.Location = value; }
        public DockSides Dock { get; set; }
        public DockSides DockEnabled { get; set; } = DockSides.Left | DockSides.Right;
        public PaletteSetStyles Style { get; set; }
        public int Opacity { get; set; } = 100;
        public void SetSize(Size s) { form.Size = s; }
        public void Close() { Visible = false; }
        public void Dispose() { form.Dispose(); }
        public event PaletteSetStateEventHandler StateChanged;
        public event EventHandler Load;
        public event EventHandler SizeChanged;
        public event PaletteActivatedEventHandler PaletteActivated;
    }

    /// <summary>A colour choice dialog: a plain form with an index box, driven by the host's dialog answers.</summary>
    public partial class ColorDialog : IDisposable
    {
        public Color Color { get; set; } = Color.FromColorIndex(ColorMethod.ByAci, 7);
        public bool IncludeByBlockByLayer { get; set; }
        public System.Windows.Forms.DialogResult ShowDialog()
        {
            using (var f = new System.Windows.Forms.Form { Name = "ColorDialog", Text = "Select Color", Width = 240, Height = 140 })
            {
                var box = new System.Windows.Forms.TextBox { Name = "txtColor", Text = Color.ColorIndex.ToString(), Left = 10, Top = 10, Width = 200 };
                var ok = new System.Windows.Forms.Button { Name = "btnOK", Text = "OK", Left = 10, Top = 40, DialogResult = System.Windows.Forms.DialogResult.OK };
                var cancel = new System.Windows.Forms.Button { Name = "btnCancel", Text = "Cancel", Left = 110, Top = 40, DialogResult = System.Windows.Forms.DialogResult.Cancel };
                f.Controls.AddRange(new System.Windows.Forms.Control[] { box, ok, cancel }); f.AcceptButton = ok; f.CancelButton = cancel;
                var r = f.ShowDialog();
                if (r == System.Windows.Forms.DialogResult.OK)
                {
                    var t = box.Text.Trim();
                    var rgb = t.Split(',');
                    if (rgb.Length == 3) Color = Color.FromRgb(byte.Parse(rgb[0]), byte.Parse(rgb[1]), byte.Parse(rgb[2]));
                    else if (string.Equals(t, "bylayer", StringComparison.OrdinalIgnoreCase)) Color = Color.FromColorIndex(ColorMethod.ByLayer, 256);
                    else if (string.Equals(t, "byblock", StringComparison.OrdinalIgnoreCase)) Color = Color.FromColorIndex(ColorMethod.ByBlock, 0);
                    else Color = Color.FromColorIndex(ColorMethod.ByAci, short.Parse(t));
                }
                return r;
            }
        }
        public void Dispose() { }
    }

    /// <summary>The host's file dialogs: the file name is taken from the next answer line.</summary>
    public partial class OpenFileDialog
    {
        public OpenFileDialog(string title, string defaultName, string extension, string dialogName, OpenFileDialogFlags flags) { Title = title; Filename = defaultName; }
        public string Title { get; }
        public string Filename { get; private set; }
        public System.Windows.Forms.DialogResult ShowDialog()
        {
            var a = Host.Ask(Title);
            if (a == null || Host.IsCancel(a)) return System.Windows.Forms.DialogResult.Cancel;
            Filename = a; return System.Windows.Forms.DialogResult.OK;
        }
        [Flags]
        public enum OpenFileDialogFlags { AllowMultiple = 64 }
    }

    public partial class SaveFileDialog
    {
        public SaveFileDialog(string title, string defaultName, string extension, string dialogName, SaveFileDialogFlags flags) { Title = title; Filename = defaultName; }
        public string Title { get; }
        public string Filename { get; private set; }
        public System.Windows.Forms.DialogResult ShowDialog()
        {
            var a = Host.Ask(Title);
            if (a == null || Host.IsCancel(a)) return System.Windows.Forms.DialogResult.Cancel;
            Filename = a; return System.Windows.Forms.DialogResult.OK;
        }
        [Flags]
        public enum SaveFileDialogFlags { }
    }
}
