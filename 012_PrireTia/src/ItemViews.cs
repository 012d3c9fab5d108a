/*
 * Draws temporary on-screen labels for a list of item segments and returns the average of the
 * label anchor points. Each segment gets three stacked texts at its midpoint: name with B x H,
 * joined base levels, and note. The text height comes from the "MIVELIA\\BR" registry settings,
 * and the labels use a text style that is created when it is missing. Old markup is cleared first.
 * With fixed height off, each group is scaled around its midpoint; with it on, all groups are
 * collected and marked up as rectangles.
 */
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.Debug;
using System.Collections.Generic;
using System.Linq;

namespace PrireTia
{
    public static class ItemViews
    {
        public static Point3d CreateViews(this List<ItemSegment> SelectedFTP)
        {
            Curs.ClearImpliedSelection();
            MarkupItem.ClearMarkup();
            Database db = Curs.Database;
            // The style is looked up by name and is added under a document lock only when absent,
            // so repeated calls reuse it.
            ObjectId tsid = db.Search("BRT.TextStyle", TBType.TextStyle);
            if (tsid == ObjectId.Null)
            {
                using (Curs.LockDocument()) tsid = db.AddTextStyle("BRT.TextStyle", Defs.FontFileName);
            }
            // An empty list returns the origin, but only after the markup is cleared and the style
            // exists.
            if (!SelectedFTP.Any()) return Point3d.Origin;
            List<Point3d> leftPoints = new List<Point3d>();
            List<Point3d> midPoints = new List<Point3d>();
            List<Entity> StatusEnts = new List<Entity>();
            var ViewTextStyle = Regs.Get<bool>("MIVELIA\\BR", "ItemViewTextStyle", true);
            var msh = 0.15 * SelectedFTP.Average(x => 0.5 * (x.B + x.H));
            msh = (double)Regs.Get<int>("MIVELIA\\BR", "ItemViewTextHeight", 100);
            // A zero registry height falls back to 0.15 times the average parsed Dimension, with
            // non-numeric values counting as 0; for example, dimensions of 400 and 600 give 75.
            if (msh.Eq(0.0, 0.1)) msh = 0.15 * SelectedFTP.Average(x => Maths.ToDouble(x.Dimension, 0.0));
            if (msh.Eq(0.0, 0.1)) msh = 100.0;
            // Fixed height off forces height 1, because MarkupScaling resizes each group later.
            if (!ViewTextStyle) msh = 1.0;
            foreach (ItemSegment v in SelectedFTP)
            {
                List<Entity> TempEntities = new List<Entity>();
                DBText DrawingTextItem = new DBText();
                // Segments whose status contains "Check" are drawn red on every line.
                DrawingTextItem.ColorIndex = v.Status.Any("Check") ? 1 : 3;
                DrawingTextItem.Position = v.Start().MidPointTo(v.End());
                DrawingTextItem.Height = msh;
                DrawingTextItem.TextString = v.Name + "(" + v.B.ToString(2) + "x" + v.H.ToString(2) + ")";
                if (tsid != ObjectId.Null) DrawingTextItem.TextStyleId = tsid;
                TempEntities.Add(DrawingTextItem);
                midPoints.Add(DrawingTextItem.Position);

                // Each clone keeps the previous text's position and style. With msh 100, the
                // second line is 75 high and drops 90; the third returns to 100 and drops a
                // further 120.
                DrawingTextItem = (DBText)DrawingTextItem.Clone();
                DrawingTextItem.ColorIndex = v.Status.Any("Check") ? 1 : 4;
                DrawingTextItem.Height = 0.75 * DrawingTextItem.Height;
                DrawingTextItem.Move(0, -1.2 * DrawingTextItem.Height, 0);
                DrawingTextItem.TextString = v.BaseLevels != null ? string.Join("|", v.BaseLevels) : "";
                TempEntities.Add(DrawingTextItem);

                DrawingTextItem = (DBText)DrawingTextItem.Clone();
                DrawingTextItem.ColorIndex = v.Status.Any("Check") ? 1 : 5;
                DrawingTextItem.Height = msh;
                DrawingTextItem.Move(0, -1.2 * DrawingTextItem.Height, 0);
                DrawingTextItem.TextString = v.Note ?? "";
                TempEntities.Add(DrawingTextItem);
                if (!ViewTextStyle) TempEntities.MarkupScaling(v.Start().MidPointTo(v.End()));
                else StatusEnts.Add(TempEntities);
            }
            MarkupItem.Color = Color.FromColorIndex(ColorMethod.ByColor, 3);
            midPoints.Markup(0.01, -1, -1, 1);
            MarkupItem.Color = Color.FromColorIndex(ColorMethod.ByColor, 1);
            leftPoints.Markup(0.01, -1, -1, 1);
            if (ViewTextStyle) StatusEnts.Markup(mkh: MarkupHow.Rectangle);

            // Union drops duplicate points, so segments sharing a midpoint count once in the
            // average.
            return leftPoints.Union(midPoints).ToList().AveragePoint();
        }
    }
}
