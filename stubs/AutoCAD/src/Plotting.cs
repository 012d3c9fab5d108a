// Plotting.cs - part of the AutoCAD stand-in, written for the lorlaVik plug-in (EVVEFEN/AutoToc): a plain
// stand-in for the plotter device. One device, "DWG to PDF.pc3", with a few ISO paper sizes; plot settings
// and validators keep what the callers set; the publish engine writes each sheet as one PDF page (the
// curves of the plotted layout inside the plot window, scaled to the paper, with PDFsharp) and records the
// sheet in PlotEngine.Plotted and on the command line; the preview engine asks on the command line how the
// preview ends (Plot/Next/Previous/Cancel).
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.PlottingServices;
using PdfSharp.Drawing;
using PdfSharp.Pdf;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum PlotType { Display = 0, Extents = 1, Limits = 2, View = 3, Window = 4, Layout = 5 }
    public enum PlotRotation { Degrees000 = 0, Degrees090 = 1, Degrees270 = 3 }
    public enum PlotPaperUnit { Millimeters = 1, Pixels = 2 }
    public enum StdScaleType { ScaleToFit = 0 }
    public struct CustomScale
    {
        public CustomScale(double numerator, double denominator) { Numerator = numerator; Denominator = denominator; }
        public double Numerator { get; }
        public double Denominator { get; }
    }

    public partial class PlotSettings
    {
        public PlotType PlotType { get; internal set; } = PlotType.Layout;
        public PlotRotation PlotRotation { get; internal set; }
        public string PlotViewName { get; internal set; } = "";
        public bool UseStandardScale { get; internal set; } = true;
        public StdScaleType StdScaleType { get; internal set; } = StdScaleType.ScaleToFit;
        public PlotPaperUnit PlotPaperUnits { get; internal set; } = PlotPaperUnit.Millimeters;
        public CustomScale CustomPrintScale { get; internal set; } = new CustomScale(1, 1);
        /// <summary>Paper width and height in millimetres, read from the canonical media name.</summary>
        public Point2d PlotPaperSize => PlotSettingsValidator.PaperSize(CanonicalMediaName);
        internal void CopySettings(PlotSettings o)
        {
            PlotConfigurationName = o.PlotConfigurationName; CanonicalMediaName = o.CanonicalMediaName;
            CurrentStyleSheet = o.CurrentStyleSheet; PlotCentered = o.PlotCentered; PlotWindowArea = o.PlotWindowArea;
            PlotType = o.PlotType; PlotRotation = o.PlotRotation; PlotViewName = o.PlotViewName;
            UseStandardScale = o.UseStandardScale; StdScaleType = o.StdScaleType; PlotPaperUnits = o.PlotPaperUnits;
            CustomPrintScale = o.CustomPrintScale;
        }
    }

    /// <summary>Sets plot settings, checking the device and paper against the stand-in's device list.</summary>
    public partial class PlotSettingsValidator
    {
        public static PlotSettingsValidator Current { get; } = new PlotSettingsValidator();
        internal static readonly string[] Media =
        {
            "ISO_full_bleed_A4_(210.00_x_297.00_MM)", "ISO_full_bleed_A3_(297.00_x_420.00_MM)",
            "ISO_full_bleed_A2_(420.00_x_594.00_MM)", "ISO_full_bleed_A1_(594.00_x_841.00_MM)",
            "ISO_full_bleed_A0_(841.00_x_1189.00_MM)",
        };
        internal static Point2d PaperSize(string media)
        {
            var m = Regex.Match(media ?? "", @"\(([\d.]+)_x_([\d.]+)_MM\)");
            return m.Success ? new Point2d(double.Parse(m.Groups[1].Value, CultureInfo.InvariantCulture), double.Parse(m.Groups[2].Value, CultureInfo.InvariantCulture)) : new Point2d(297, 420);
        }
        public void RefreshLists(PlotSettings ps) { }
        public void SetPlotConfigurationName(PlotSettings ps, string device, string media)
        {
            if (!PlotConfigManager.DeviceNames.Contains(device, StringComparer.OrdinalIgnoreCase))
                throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "no plot device " + device);
            if (media != null && !Media.Contains(media)) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "no paper " + media);
            ps.PlotConfigurationName = device;
            ps.CanonicalMediaName = media ?? Media[1];
        }
        public StringCollection GetCanonicalMediaNameList(PlotSettings ps)
        {
            var c = new StringCollection();
            if (ps.PlotConfigurationName != "") c.AddRange(Media);
            return c;
        }
        public string GetLocaleMediaName(PlotSettings ps, string canonical) => canonical.Replace("_", " ");
        public StringCollection GetPlotStyleSheetList() { var c = new StringCollection(); c.AddRange(PlotConfigManager.ColorDependentPlotStyles.Cast<string>().ToArray()); return c; }
        public void SetCurrentStyleSheet(PlotSettings ps, string name) => ps.CurrentStyleSheet = name;
        public void SetPlotRotation(PlotSettings ps, PlotRotation r) => ps.PlotRotation = r;
        public void SetPlotWindowArea(PlotSettings ps, Extents2d area) => ps.PlotWindowArea = area;
        public void SetPlotType(PlotSettings ps, PlotType t) => ps.PlotType = t;
        public void SetPlotViewName(PlotSettings ps, string name) => ps.PlotViewName = name;
        public void SetUseStandardScale(PlotSettings ps, bool useStandardScale) => ps.UseStandardScale = useStandardScale;
        public void SetStdScaleType(PlotSettings ps, StdScaleType t) => ps.StdScaleType = t;
        public void SetPlotPaperUnits(PlotSettings ps, PlotPaperUnit u) => ps.PlotPaperUnits = u;
        public void SetCustomPrintScale(PlotSettings ps, CustomScale s) { ps.CustomPrintScale = s; ps.UseStandardScale = false; }
        public void SetPlotCentered(PlotSettings ps, bool value) => ps.PlotCentered = value;
    }
}

namespace Autodesk.AutoCAD.PlottingServices
{
    using Autodesk.AutoCAD.DatabaseServices;

    public enum ProcessPlotState { NotPlotting = 0, ForegroundPlotting = 1 }
    public enum PreviewEndPlotStatus { Normal = 0, Plot = 1, Cancel = 2, Next = 3, Previous = 4 }
    [Flags] public enum PreviewEngineFlags { Plot = 1, NextSheet = 2, PreviousSheet = 4 }
    public enum MatchingPolicy { MatchEnabled = 2 }
    public enum PlotMessageIndex
    {
        DialogTitle = 0, CancelJobButtonMessage = 1, CancelSheetButtonMessage = 2, SheetSetProgressCaption = 3,
        SheetProgressCaption = 4, Status = 5, StatusMsg = 6,
    }

    public class PlotConfigInfoCollection : List<PlotConfigInfo> { }
    public partial class PlotConfigInfo
    {
        public PlotConfigInfo(string name) { DeviceName = name; }
        public string DeviceName { get; }
    }
    /// <summary>The stand-in's one plot device and its plot-style tables.</summary>
    public static partial class PlotConfigManager
    {
        internal static readonly string[] DeviceNames = { "DWG to PDF.pc3" };
        public static PlotConfigInfoCollection Devices { get { var c = new PlotConfigInfoCollection(); c.AddRange(DeviceNames.Select(d => new PlotConfigInfo(d))); return c; } }
        public static StringCollection ColorDependentPlotStyles { get { var c = new StringCollection(); c.AddRange(new[] { "acad.ctb", "monochrome.ctb" }); return c; } }
        public static StringCollection NamedPlotStyles { get { var c = new StringCollection(); c.Add("acad.stb"); return c; } }
    }

    public class PlotInfo : IDisposable
    {
        public ObjectId Layout { get; set; }
        public PlotSettings OverrideSettings { get; set; }
        public PlotSettings ValidatedSettings { get; internal set; }
        public void Dispose() { }
    }
    public class PlotInfoValidator : IDisposable
    {
        public MatchingPolicy MediaMatchingPolicy { get; set; }
        /// <summary>The override settings win; without them the layout's own settings are used.</summary>
        public void Validate(PlotInfo info)
        {
            var s = new PlotSettings(false);
            if (info.Layout.GetObject(OpenMode.ForRead) is Layout l) s.CopySettings(l);
            if (info.OverrideSettings != null) s.CopySettings(info.OverrideSettings);
            if (s.PlotConfigurationName == "") s.PlotConfigurationName = PlotConfigManager.DeviceNames[0];
            if (s.CanonicalMediaName == "") s.CanonicalMediaName = PlotSettingsValidator.Media[1];
            info.ValidatedSettings = s;
        }
        public void Dispose() { }
    }
    public class PlotPageInfo : IDisposable { public void Dispose() { } }
    public class PreviewEndPlotInfo { public PreviewEndPlotStatus Status { get; set; } }
    public class PlotProgress
    {
        public int LowerPlotProgressRange { get; set; }
        public int UpperPlotProgressRange { get; set; }
        public int PlotProgressPos { get; set; }
        public int LowerSheetProgressRange { get; set; }
        public int UpperSheetProgressRange { get; set; }
        public int SheetProgressPos { get; set; }
    }
    public partial class PlotProgressDialog : PlotProgress, IDisposable
    {
        readonly Dictionary<PlotMessageIndex, string> msgs = new Dictionary<PlotMessageIndex, string>();
        public PlotProgressDialog(bool isPreview, int numberOfSheets, bool showCancelSheetButton) { }
        public void set_PlotMsgString(PlotMessageIndex i, string s) => msgs[i] = s;
        public string get_PlotMsgString(PlotMessageIndex i) => msgs.TryGetValue(i, out var s) ? s : "";
        public bool IsVisible { get; set; }
        public void OnBeginPlot() { }
        public void OnEndPlot() { }
        public void OnBeginSheet() { }
        public void OnEndSheet() { }
        public void Dispose() { }
    }

    public static class PlotFactory
    {
        public static ProcessPlotState ProcessPlotState { get; internal set; } = ProcessPlotState.NotPlotting;
        public static PlotEngine CreatePublishEngine() => new PlotEngine(false, 0);
        public static PlotEngine CreatePreviewEngine(int flags) => new PlotEngine(true, flags);
    }

    /// <summary>
    /// Publish: each page becomes one PDF page of the document's file. Preview: the end of each page
    /// asks on the command line how the preview was closed.
    /// </summary>
    public partial class PlotEngine : IDisposable
    {
        readonly bool preview; readonly int flags;
        PdfDocument pdf; string file; PlotInfo page;
        internal PlotEngine(bool preview, int flags) { this.preview = preview; this.flags = flags; }
        public void BeginPlot(PlotProgressDialog dlg, object parameters) => PlotFactory.ProcessPlotState = ProcessPlotState.ForegroundPlotting;
        public void BeginDocument(PlotInfo info, string documentName, object parameters, int copies, bool plotToFile, string fileName)
        {
            file = plotToFile ? fileName : null;
            pdf = new PdfDocument();
        }
        public void BeginPage(PlotPageInfo pageInfo, PlotInfo info, bool lastPage, object parameters) => page = info;
        public void BeginGenerateGraphics(object parameters) { }
        public void EndGenerateGraphics(object parameters) { }
        public void EndPage(object parameters)
        {
            if (preview)
            {
                var keys = new List<string> { "Plot" };
                if ((flags & (int)PreviewEngineFlags.NextSheet) != 0) keys.Add("Next");
                if ((flags & (int)PreviewEngineFlags.PreviousSheet) != 0) keys.Add("Previous");
                keys.Add("Cancel");
                var ed = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor;
                var r = ed.GetKeywords("\nPreview [" + string.Join("/", keys) + "]", keys.ToArray());
                var st = r.Status != EditorInput.PromptStatus.OK ? PreviewEndPlotStatus.Cancel : (PreviewEndPlotStatus)Enum.Parse(typeof(PreviewEndPlotStatus), r.StringResult);
                if (parameters is PreviewEndPlotInfo pi) pi.Status = st;
                return;
            }
            if (page?.ValidatedSettings == null) return;
            DrawPage(pdf.AddPage(), page);
            var s = page.ValidatedSettings;
            string line = $"{s.PlotConfigurationName} | {s.CanonicalMediaName} | {((Layout)page.Layout.GetObject(OpenMode.ForRead)).LayoutName} | "
                + (s.PlotType == PlotType.Window ? $"window ({s.PlotWindowArea.MinPoint.X},{s.PlotWindowArea.MinPoint.Y})-({s.PlotWindowArea.MaxPoint.X},{s.PlotWindowArea.MaxPoint.Y})" : s.PlotType.ToString())
                + " | " + (file ?? "-");
            Plotted.Add(line);
            ApplicationServices.Application.DocumentManager.MdiActiveDocument?.Editor.WriteMessage("\nPlot: " + line);
        }
        /// <summary>One line per plotted sheet: device | paper | layout | window | file (or -).</summary>
        public static List<string> Plotted { get; } = new List<string>();
        public void EndDocument(object parameters)
        {
            if (!preview && file != null && pdf.PageCount > 0) pdf.Save(file);
        }
        public void EndPlot(object parameters) => PlotFactory.ProcessPlotState = ProcessPlotState.NotPlotting;
        public void Dispose() { pdf?.Dispose(); PlotFactory.ProcessPlotState = ProcessPlotState.NotPlotting; }

        /// <summary>The layout's curves inside the plot window (or all of them), fitted onto the paper.</summary>
        static void DrawPage(PdfPage p, PlotInfo info)
        {
            var s = info.ValidatedSettings;
            var paper = s.PlotPaperSize;
            bool turn = s.PlotRotation == PlotRotation.Degrees090 || s.PlotRotation == PlotRotation.Degrees270;
            p.Width = XUnit.FromMillimeter(turn ? paper.Y : paper.X);
            p.Height = XUnit.FromMillimeter(turn ? paper.X : paper.Y);
            var layout = (Layout)info.Layout.GetObject(OpenMode.ForRead);
            var curves = new List<Curve>();
            foreach (ObjectId id in (BlockTableRecord)layout.BlockTableRecordId.GetObject(OpenMode.ForRead))
                if (id.GetObject(OpenMode.ForRead) is Entity e && e.Visible) Collect(e, curves, 0);
            Extents3d win;
            if (s.PlotType == PlotType.Window)
                win = new Extents3d(new Point3d(s.PlotWindowArea.MinPoint.X, s.PlotWindowArea.MinPoint.Y, 0), new Point3d(s.PlotWindowArea.MaxPoint.X, s.PlotWindowArea.MaxPoint.Y, 0));
            else
            {
                win = new Extents3d();
                foreach (var c in curves) win.AddExtents(c.GeometricExtents);
            }
            double w = Math.Max(win.MaxPoint.X - win.MinPoint.X, 1e-9), h = Math.Max(win.MaxPoint.Y - win.MinPoint.Y, 1e-9);
            double k = Math.Min(p.Width.Point / w, p.Height.Point / h);
            double ox = (p.Width.Point - w * k) / 2, oy = (p.Height.Point - h * k) / 2;
            using var g = XGraphics.FromPdfPage(p);
            var pen = new XPen(XColors.Black, 0.5);
            foreach (var c in curves)
            {
                var pts = new List<XPoint>();
                int n = c is Line ? 1 : 48;
                for (int i = 0; i <= n; i++)
                {
                    var q = c.GetPointAtParameter(c.StartParam + (c.EndParam - c.StartParam) * i / n);
                    pts.Add(new XPoint(ox + (q.X - win.MinPoint.X) * k, p.Height.Point - oy - (q.Y - win.MinPoint.Y) * k));
                }
                var inside = c.GeometricExtents;
                if (inside.MaxPoint.X < win.MinPoint.X || inside.MinPoint.X > win.MaxPoint.X || inside.MaxPoint.Y < win.MinPoint.Y || inside.MinPoint.Y > win.MaxPoint.Y) continue;
                g.DrawLines(pen, pts.ToArray());
            }
        }
        static void Collect(Entity e, List<Curve> curves, int depth)
        {
            if (e is Curve c) { curves.Add(c); return; }
            if (!(e is BlockReference) || depth > 8) return;
            var parts = new DBObjectCollection();
            try { e.Explode(parts); } catch (Runtime.Exception) { return; }
            foreach (DBObject o in parts) if (o is Entity pe && pe.Visible) Collect(pe, curves, depth + 1);
        }
    }
}
