/*
 * Prompt and geometry helpers for picking regions. GetRegion asks for a window, a keyword or a
 * GetText pick and reports which path was taken through its three ref strings. HasValue checks
 * that extents have a usable size. Trans maps extents through matrices. GetContentsInTab collects
 * blocks and text from the current space.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Runtime;
using EVVEFEN;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.Controls;
using lorlaVik.WinForm;
using static lorlaVik.AutoCad.Markups;

using static lorlaVik.AutoCad.AcCore;
using static lorlaVik.AutoCad.AcCustomEntities;
using static lorlaVik.AutoCad.AcDataRecord;
using static lorlaVik.AutoCad.AcDialogs;
using static lorlaVik.AutoCad.AcDocEditor;
using static lorlaVik.AutoCad.AcDocEditorEx;
using static lorlaVik.AutoCad.AcEditorSelection;
using static lorlaVik.AutoCad.AcEntities;
using static lorlaVik.AutoCad.AcExceptionFilter;
using static lorlaVik.AutoCad.AcLayer;
using static lorlaVik.AutoCad.AcLayout;
using static lorlaVik.AutoCad.AcTransform;
using static lorlaVik.AutoCad.TypedValues;
using static lorlaVik.Colors;
using static lorlaVik.WinForm.Dialogs;
using static lorlaVik.Cl;
using AcColors = Autodesk.AutoCAD.Colors;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Application;
using System.Windows.Media.Media3D;
using lorlaVik.Utilities;
using lorlaVik.AutoCad.CommunityTool;


namespace AutoToc;
internal static class cmdAssignRegions
{
	public static void DrawToc(this List<BlockToPlot> CurrentBLS)
	{}
	/// <summary>
	/// Width and height must both lie in [min, max]. With the defaults, a box 0.0005 wide fails, an
	/// all-zero box fails, and a box with MaxPoint left of or below MinPoint has a negative size
	/// and fails.
	/// </summary>
	public static bool HasValue(this Extents3d e3d, double min = 0.001, double max = 1_000_000_000_000_000) => e3d.MaxPoint.X - e3d.MinPoint.X >= min && e3d.MaxPoint.Y - e3d.MinPoint.Y >= min && e3d.MaxPoint.X - e3d.MinPoint.X <= max && e3d.MaxPoint.Y - e3d.MinPoint.Y <= max;
	public static Extents3d GetRegion(this Editor ed, string variable, ref string kw, ref string value, ref string tag, string type, string mes1 = "\nSpecify first corner", string mes2 = "\nSecond corner")
	{
		kw = ""; value = ""; tag = "";
		// This box has zero size, so HasValue is false and the current-setting line is printed. It
		// is also the result of every path that does not return a point pick or GetText. Every
		// path returns or breaks, so the loop body runs once.
		Extents3d extents = new(new(), new());
		while (true)
		{
			if (!extents.HasValue())
				ed.WriteLine($"\nCurrent {type} {variable}");
			var prk = ed.KeyWordsIff3d(out var k1, out var p3, msg: mes1, additionalKeywords: "GetText");
			// An empty k1 with status OK returns the picked p3. An empty k1 with the GetText
			// keyword fills kw, value and tag and returns zero extents. Any other status falls
			// through to the zero box.
			if (k1.Length == 0)
			{
				if (prk.Status == PromptStatus.OK)
				{
					return p3;
				}
				else if (prk.Status == PromptStatus.Keyword && prk.StringResult == "GetText")
				{
					kw = "GetText";
					value = GetNText(ref tag);
					return new();
				}
			}
			else
			{
				// On this path tag is set to null rather than "", so callers can tell it apart
				// from the reset at the start.
				kw = k1;
				value = prk.StringResult;
				tag = null;
			}
			break;
		}
		return extents;
	}
	public static string GetNText(ref string tag, bool vie = false)
	{
		tag = null;
		return default;
	}
	/// <summary>
	/// Transforms four corners through each matrix in the order given: MinPoint, MaxPoint and the
	/// two mixed corners at MinPoint.Z. It then rebuilds the box from their smallest and largest
	/// coordinates. With no matrices the input comes back unchanged. For example, a box from 0,0 to
	/// 2,1 turned 90 degrees about the origin gives X from -1 to 0 and Y from 0 to 2. Other angles
	/// give the larger axis-aligned box around the turned one.
	/// </summary>
	public static Extents3d Trans(this Extents3d e3d, params Matrix3d[] m3ds)
	{
		if (m3ds.Length <= 0) return e3d;
		Point3d
			a = e3d.MinPoint,
			c = e3d.MaxPoint,
			b = new(c.X, a.Y, a.Z),
			d = new(a.X, c.Y, a.Z);
		foreach (var m3d in m3ds)
		{
			a = a.Trans(m3d);
			b = b.Trans(m3d);
			c = c.Trans(m3d);
			d = d.Trans(m3d);
		}
		return new(new(a.X.Min(b.X, c.X, d.X), a.Y.Min(b.Y, c.Y, d.Y), a.Z.Min(b.Z, c.Z, d.Z)), new(a.X.Max(b.X, c.X, d.X), a.Y.Max(b.Y, c.Y, d.Y), a.Z.Max(b.Z, c.Z, d.Z)));
	}

	/// <summary>
	/// Keeps the ids of block references whose GetVisibilityName equals CTAB, plus every DBText and
	/// MText; all other entities are dropped. Because &amp;&amp; binds tighter than ||, the CTAB
	/// test applies only to block references.
	/// </summary>
	public static List<ObjectId> GetContentsInTab(this Editor ed, string CTAB) => ed
		.GetSelectionForCurrentSpaceNoFrozenNoRegen()
		.GetEntitiesForWritingInsideCurrentTab()
		.Where(e =>
			e is BlockReference br && br.GetVisibilityName() == CTAB ||
			e is DBText || e is MText)
		.Select(e => e.ObjectId)
		.ToList();

	public static List<Entity> DrawTOC()
	{
		return null;
	}

}
