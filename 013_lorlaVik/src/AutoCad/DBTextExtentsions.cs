using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Text.RegularExpressions;
using System;

namespace lorlaVik.AutoCad
{
    /// <summary>
    /// A extension class to manage functions related to DBText objects.
    /// </summary>
    public static class DBTextExtentsions
    {
        /// <summary>
        /// This function removes the wildcard characters from the input string.
        /// </summary>
        /// <param name="rstr">Input string to remove the wildcard from.</param>
        /// <returns>Returns the input string with the wildcard removed.</returns>
        public static string RemoveWildcard(this string rstr)
        {
            // Handles the escaped percent first, so the "%%" inside "%%%" is not read as the start
            // of a control code.
            rstr = Regex.Replace(rstr, "%%%", "%", RegexOptions.IgnoreCase);
            // Overline and underline toggles carry no visible character and are dropped.
            rstr = Regex.Replace(rstr, "%%O", "", RegexOptions.IgnoreCase);
            rstr = Regex.Replace(rstr, "%%D", "°", RegexOptions.IgnoreCase);
            rstr = Regex.Replace(rstr, "%%P", "±", RegexOptions.IgnoreCase);
            rstr = Regex.Replace(rstr, "%%C", "∅", RegexOptions.IgnoreCase);
            rstr = Regex.Replace(rstr, "%%U", "", RegexOptions.IgnoreCase);
            return rstr;
        }
        /// <summary>
        /// DB Text generator
        /// </summary>
        /// <param name="TextString">The text string of the new DBText object.</param>
        /// <param name="AlignmentPoint">The alignment point of the new DBText object.</param>
        /// <param name="height">The height of the new DBText object.</param>
        /// <param name="style">The style of the new DBText object.</param>
        /// <param name="ColorIndex">The color index of the new DBText object.</param>
        /// <returns>A new DBText object with the specified properties.</returns>
        public static DBText NewDBText(this string TextString, Point3d AlignmentPoint, double height, string style = "", int ColorIndex = 256)
        {
            DBText dBText = new DBText();
            // Keeps the height positive: a zero or negative height becomes 0.001.
            dBText.Height = Maths.Max(0.001, height);
            dBText.TextString = TextString;
            // A null or empty style keeps the default text style.
            if (style != null && style != "")
                dBText.SetTextStyle(style);
            // Values 0 to 256 are applied; anything else leaves the default color.
            if (Maths.Inside(ColorIndex, 0, 256)) dBText.ColorIndex = ColorIndex;
            dBText.Position = AlignmentPoint;
            return dBText;
        }
        /// <summary>
        /// DB text generator for line break
        /// </summary>
        /// <param name="TextString">The text string of the new DBText object.</param>
        /// <param name="AlignmentPoint">The alignment point of the new DBText object.</param>
        /// <param name="height">The height of the new DBText object.</param>
        /// <returns>A new DBText object with the specified properties and the text is splits into multiple lines using "\n" as the delimiter.</returns>
        public static List<DBText> NewDBTextCollection(this string TextString, Point3d AlignmentPoint, double height,
                                                        int ColorIndex, CellAlignment al = CellAlignment.MiddleCenter)
        {
            List<DBText> dBTexts = new List<DBText>();
            // Empty or blank lines are skipped, but j still advances, so a blank line leaves a
            // gap. For example with height 2.5 the third line is placed 7.5 units below the first.
            var lns = TextString.Split("\n");
            for (int j = 0; j < lns.Length; j++)
            {
                if (lns[j].Trim() == "") continue;
                dBTexts.Add(lns[j].Trim()
                                  .NewDBText(AlignmentPoint.Move(0, -1.5 * j * height, 0), height, ColorIndex, al));
            }
            return dBTexts;
        }

        /// <summary>
        /// Create db text.
        /// </summary>
        /// <param name="TextString">Text contents</param>
        /// <param name="AlignmentPoint">Alignment point</param>
        /// <param name="height">Text height</param>
        /// <param name="ColorIndex">Color index number</param>
        /// <param name="al">CellAlignment</param>
        /// <returns>New db text</returns>
        public static DBText NewDBText(this string TextString, Point3d AlignmentPoint, double height,
                                        int ColorIndex, CellAlignment al = CellAlignment.MiddleCenter)
        {
            DBText dBText = new DBText();
            dBText.Height = Maths.Max(0.001, height);
            dBText.TextString = TextString;
            if (Maths.Inside(ColorIndex, 0, 256)) dBText.ColorIndex = ColorIndex;
            dBText.Position = AlignmentPoint;
            // Alignments not listed below keep the default left-baseline placement at
            // AlignmentPoint.
            if (al == CellAlignment.MiddleCenter)
            {
                dBText.VerticalMode = TextVerticalMode.TextVerticalMid;
                dBText.HorizontalMode = TextHorizontalMode.TextCenter;
                // Position is set to the text's lower-left estimate first, then AlignmentPoint is
                // set. Non-left modes anchor on AlignmentPoint, so both are set.
                dBText.Position = AlignmentPoint.Move(-0.5 * dBText.Width(), - 0.5 * DBObjectCollectionExtensions.Height(dBText), 0);
                dBText.AlignmentPoint = AlignmentPoint;
            }
            else if (al == CellAlignment.MiddleLeft)
            {
                dBText.VerticalMode = TextVerticalMode.TextVerticalMid;
                dBText.HorizontalMode = TextHorizontalMode.TextLeft;
                dBText.Position = AlignmentPoint.Move(0, - 0.5 * DBObjectCollectionExtensions.Height(dBText), 0);
                dBText.AlignmentPoint = AlignmentPoint;
            }
            else if (al == CellAlignment.MiddleRight)
            {
                dBText.VerticalMode = TextVerticalMode.TextVerticalMid;
                dBText.HorizontalMode = TextHorizontalMode.TextRight;
                // This shifts the position right by the full width, unlike the other branches,
                // which shift left or not at all.
                dBText.Position = AlignmentPoint.Move(dBText.Width(), - 0.5 * DBObjectCollectionExtensions.Height(dBText), 0);
                dBText.AlignmentPoint = AlignmentPoint;
            }
            else if (al == CellAlignment.TopCenter)
            {
                dBText.VerticalMode = TextVerticalMode.TextTop;
                dBText.HorizontalMode = TextHorizontalMode.TextCenter;
                dBText.Position = AlignmentPoint.Move(-0.5 * dBText.Width(), - DBObjectCollectionExtensions.Height(dBText), 0);
                dBText.AlignmentPoint = AlignmentPoint;
            }
            else if (al == CellAlignment.TopLeft)
            {
                dBText.VerticalMode = TextVerticalMode.TextTop;
                dBText.HorizontalMode = TextHorizontalMode.TextLeft;
                dBText.Position = AlignmentPoint.Move(0, - DBObjectCollectionExtensions.Height(dBText), 0);
                dBText.AlignmentPoint = AlignmentPoint;
            }
            else if (al == CellAlignment.BottomCenter)
            {
                dBText.VerticalMode = TextVerticalMode.TextBottom;
                dBText.HorizontalMode = TextHorizontalMode.TextCenter;
                dBText.Position = AlignmentPoint.Move(-0.5 * dBText.Width(), 0, 0);
                dBText.AlignmentPoint = AlignmentPoint;
            }
            return dBText;
        }
    }
}
