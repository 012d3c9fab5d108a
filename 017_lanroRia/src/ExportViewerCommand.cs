/*
 * Turns Revit elements into the data and page for a standalone 4D construction viewer. GetTypeKey
 * maps each element's category to a type key, and that key indexes the order, color and label
 * tables. The two level helpers place the element on a level by elevation and by name.
 * ExtractTriangles walks the element's geometry into model-coordinate triangles and sums solid
 * volume and surface area through ref parameters. TriangleData, MeshExportData and PhaseData hold
 * these results. GenerateHtml wraps a prepared phases JSON string and the project name into one
 * HTML page whose script plays the phases back as formwork and then concrete.
 */
using System;
using System.Text.Json;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.Attributes;

namespace lanroRia
{
    [Transaction(TransactionMode.ReadOnly)]
    public partial class ExportViewerCommand : IExternalCommand
    {
        /// <summary>
        /// Build-sequence rank for each type key, from 0 for foundations up to 5 for anything
        /// unclassified. Sorting ascending by rank puts foundations first and unclassified elements
        /// last. The alias keys share a rank with their main key, so "footing" sorts with
        /// "foundation" at 0 and "slab" sorts with "floor" at 3.
        /// </summary>
        private static readonly Dictionary<string, int> TypeOrder = new()
        {
            { "foundation", 0 }, { "footing", 0 },
            { "column", 1 },
            { "beam", 2 }, { "framing", 2 },
            { "floor", 3 }, { "slab", 3 },
            { "wall", 4 },
            { "other", 5 }
        };

        /// <summary>
        /// Hex fill color for each main type key, as a string the viewer script can pass straight
        /// to a three.js color. The legend in GenerateHtml hard-codes the same hex values, so a
        /// change here needs a matching change there. Alias keys have no entry and get the fallback
        /// from GetTypeColor.
        /// </summary>
        private static readonly Dictionary<string, string> TypeColors = new()
        {
            { "foundation", "#8C8C91" },
            { "column",     "#A0A0A0" },
            { "beam",       "#BEBEBE" },
            { "floor",      "#C8C3B9" },
            { "wall",       "#DCBEAA" },
            { "other",      "#B0B0B0" },
        };

        /// <summary>
        /// Vietnamese display label for each main type key, with the same key set as TypeColors.
        /// GetTypeLabel falls back to the "other" label for any missing key.
        /// </summary>
        private static readonly Dictionary<string, string> TypeLabels = new()
        {
            { "foundation", "Móng" },
            { "column",     "Cột" },
            { "beam",       "Dầm" },
            { "floor",      "Sàn" },
            { "wall",       "Tường" },
            { "other",      "Khác" },
        };

        /// <summary>
        /// Classifies an element by its category alone, ignoring family, material and structural
        /// usage. It returns one of five main keys or "other". It never returns the alias keys that
        /// TypeOrder also lists.
        /// </summary>
        private string GetTypeKey(Element elem)
        {
            // For built-in categories the numeric id is the negative enum value, so this cast
            // gives the matching BuiltInCategory. An id outside the listed categories matches no
            // case below and falls to "other". The element must have a category, because Category
            // is read without a null check.
            var catId = (BuiltInCategory)elem.Category.Id.Value;
            // Only five categories are recognised. For example, a structural column gives
            // "column", while an architectural column (OST_Columns) or a roof gives "other".
            switch (catId)
            {
                case BuiltInCategory.OST_Walls: return "wall";
                case BuiltInCategory.OST_StructuralColumns: return "column";
                // Every member of the structural framing category, including braces and joists, is
                // grouped as "beam".
                case BuiltInCategory.OST_StructuralFraming: return "beam";
                case BuiltInCategory.OST_Floors: return "floor";
                case BuiltInCategory.OST_StructuralFoundation: return "foundation";
                // Anything unrecognised goes to "other", which ranks last (5) and takes the
                // "other" color and label.
                default: return "other";
            }
        }

        /// <summary>
        /// Returns an elevation for sorting or grouping the element, in Revit internal units
        /// (feet). It tries the element's own level first, then a level taken from one of three
        /// base-level parameters, and finally the bottom of the model bounding box. If none of
        /// these gives a value, it returns 0.
        /// </summary>
        private double GetElementLevelElevation(Document doc, Element elem)
        {
            // Hosted elements such as walls and floors usually carry a valid LevelId. Some
            // families report InvalidElementId here and store their level only in a parameter.
            var levelId = elem.LevelId;
            // Both the null and the InvalidElementId cases lead to the parameter fallback. A valid
            // LevelId skips the parameter lookup entirely.
            if (levelId == null || levelId == ElementId.InvalidElementId)
            {
                // The ?? chain takes the first parameter that exists on the element, not the first
                // one that holds a usable level. If FAMILY_BASE_LEVEL_PARAM exists but is empty,
                // the wall and foundation parameters are never tried.
                Parameter p = elem.get_Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
                           ?? elem.get_Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
                           ?? elem.get_Parameter(BuiltInParameter.FOUNDATION_LEVEL_PARAM);
                // AsElementId is checked against InvalidElementId because an unset level parameter
                // returns that id rather than null. In that case levelId stays invalid and the
                // bounding-box fallback is used.
                if (p != null && p.AsElementId() != null && p.AsElementId() != ElementId.InvalidElementId)
                    levelId = p.AsElementId();
            }

            // Reached with either the original LevelId or the one taken from a parameter. Both
            // paths need a valid id before the document lookup.
            if (levelId != null && levelId != ElementId.InvalidElementId)
            {
                // The type pattern also guards against an id that resolves to something other than
                // a Level. Such an id falls through to the bounding box instead of throwing.
                if (doc.GetElement(levelId) is Level lvl) return lvl.Elevation;
            }
            
            // Passing null asks for the model bounding box rather than one tied to a view. Min.Z
            // is the lowest point of the element, so a footing without a level reports the
            // elevation of its underside.
            var bbox = elem.get_BoundingBox(null);
            if (bbox != null) return bbox.Min.Z;

            // An element with no level and no bounding box lands at elevation 0 and sorts with
            // anything that sits exactly at the project origin height.
            return 0.0;
        }

        /// <summary>
        /// Uses the same level resolution as GetElementLevelElevation, parameter order included, so
        /// both helpers agree on which level an element belongs to. When no level is found it
        /// returns a fixed Vietnamese placeholder name instead of a bounding-box value.
        /// </summary>
        private string GetElementLevelName(Document doc, Element elem)
        {
            var levelId = elem.LevelId;
            if (levelId == null || levelId == ElementId.InvalidElementId)
            {
                // Uses the same first-existing-parameter rule as the elevation lookup. Changing
                // the order here without changing it there would let an element report one level's
                // name and another level's elevation.
                Parameter p = elem.get_Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
                           ?? elem.get_Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
                           ?? elem.get_Parameter(BuiltInParameter.FOUNDATION_LEVEL_PARAM);
                if (p != null && p.AsElementId() != null && p.AsElementId() != ElementId.InvalidElementId)
                    levelId = p.AsElementId();
            }

            // Only a resolvable Level yields a real name. Every other case ends at the placeholder
            // below.
            if (levelId != null && levelId != ElementId.InvalidElementId)
            {
                if (doc.GetElement(levelId) is Level lvl) return lvl.Name;
            }
            // Every element without a resolvable level shares this one name, so grouping by level
            // name puts them all in a single bucket.
            return "Không xác định";
        }

        /// <summary>
        /// Unknown keys rank 5, the same as "other". For example "beam" gives 2, "slab" gives 3,
        /// and "roof" gives 5.
        /// </summary>
        private int GetTypeOrder(string typeKey) => TypeOrder.ContainsKey(typeKey) ? TypeOrder[typeKey] : 5;
        /// <summary>
        /// The fallback color equals the "other" entry, so keys missing from TypeColors, including
        /// the alias keys, look like unclassified elements.
        /// </summary>
        private string GetTypeColor(string typeKey) => TypeColors.ContainsKey(typeKey) ? TypeColors[typeKey] : "#B0B0B0";
        /// <summary>
        /// The fallback label equals the "other" label, for the same reason as the color fallback.
        /// </summary>
        private string GetTypeLabel(string typeKey) => TypeLabels.ContainsKey(typeKey) ? TypeLabels[typeKey] : "Khác";

        /// <summary>
        /// Collects every triangle of the element's solids and adds their volume and surface area
        /// onto the caller's running vol and area. Because these are ref accumulators, the caller
        /// must reset them before each element if it wants per-element figures. Otherwise the
        /// values keep growing across calls.
        /// </summary>
        private List<TriangleData> ExtractTriangles(Element elem, Options opts, ref double vol, ref double area)
        {
            var result = new List<TriangleData>();
            // The caller's Options decide detail level and view context. get_Geometry returns null
            // for elements that have no geometry under those options.
            var geomElem = elem.get_Geometry(opts);
            // An element without geometry yields an empty list and leaves vol and area unchanged.
            if (geomElem == null) return result;
            // The walk starts from the identity transform, so the emitted points stay in the
            // coordinates the geometry is given in.
            ExtractFromGeometry(geomElem, Transform.Identity, result, ref vol, ref area);
            return result;
        }

        /// <summary>
        /// One triangle in model coordinates (feet), kept as three Revit points with no
        /// shared-vertex indexing.
        /// </summary>
        private class TriangleData
        {
            /// <summary>
            /// Corners in the order MeshTriangle returns them (0, 1, 2), which keeps the face's
            /// winding.
            /// </summary>
            public XYZ V0, V1, V2;
        }

        /// <summary>
        /// Recursive walk over a geometry tree that appends triangles and accumulates quantities.
        /// Solids are triangulated face by face, and instances are expanded and walked again.
        /// Objects of any other kind, such as curves, points or loose meshes, are skipped and
        /// contribute nothing.
        /// </summary>
        private void ExtractFromGeometry(GeometryElement geomElem, Transform transform, List<TriangleData> result, ref double vol, ref double area)
        {
            // A family instance usually nests its solids inside a GeometryInstance, so most of its
            // volume is found through the recursive branch below rather than at this level.
            foreach (GeometryObject geomObj in geomElem)
            {
                // Zero-volume solids are skipped, so they add neither triangles nor quantities.
                if (geomObj is Solid solid && solid.Volume > 0)
                {
                    // Solid.Volume is in cubic feet. Two solids of 10 and 2.5 add 12.5 to vol.
                    vol += solid.Volume;
                    // SurfaceArea covers every face, including top and bottom. A 1×1×10 ft column
                    // adds 2·1 + 4·10 = 42 square feet.
                    area += solid.SurfaceArea;

                    // Each face is triangulated separately, so an edge shared by two faces gives
                    // duplicate vertices, one copy per face.
                    foreach (Face face in solid.Faces)
                    {
                        // Triangulate uses its default level of detail, so curved faces are
                        // approximated by a fixed number of triangles.
                        var mesh = face.Triangulate();
                        // A face that cannot be triangulated is skipped, but the solid's volume
                        // and area have already been counted above.
                        if (mesh == null) continue;

                        // A planar rectangular face typically yields 2 triangles, so a box-shaped
                        // solid contributes about 12.
                        for (int i = 0; i < mesh.NumTriangles; i++)
                        {
                            MeshTriangle tri = mesh.get_Triangle(i);
                            // Each vertex goes through the current transform. With the identity
                            // passed in every call, the points are added unchanged.
                            result.Add(new TriangleData
                            {
                                V0 = transform.OfPoint(tri.get_Vertex(0)),
                                V1 = transform.OfPoint(tri.get_Vertex(1)),
                                V2 = transform.OfPoint(tri.get_Vertex(2))
                            });
                        }
                    }
                }
                else if (geomObj is GeometryInstance inst)
                {
                    // GetInstanceGeometry returns the instance's geometry already placed in model
                    // coordinates. That is why the recursive call passes the identity transform
                    // instead of combining it with inst.Transform.
                    var instGeom = inst.GetInstanceGeometry();
                    // Nested instances recurse again, so geometry at any depth is reached and
                    // counted once, at the level where its solid appears.
                    if (instGeom != null)
                        ExtractFromGeometry(instGeom, Transform.Identity, result, ref vol, ref area);
                }
            }
        }

        /// <summary>
        /// Per-element record pairing geometry with its classification, level and quantities. Its
        /// items match what the viewer script reads for each mesh (coordinates, vol, area) and for
        /// each phase (level, type).
        /// </summary>
        private class MeshExportData
        {
            /// <summary>
            /// One of the keys GetTypeKey returns, and the key into TypeOrder, TypeColors and
            /// TypeLabels.
            /// </summary>
            public string TypeKey;
            /// <summary>
            /// Feet, in the same form GetElementLevelElevation returns.
            /// </summary>
            public double LevelElevation;
            /// <summary>
            /// Either a real level name or the shared placeholder from GetElementLevelName.
            /// </summary>
            public string LevelName;
            public List<XYZ> Vertices; // Raw Revit Feet
            public string ElementName;
            /// <summary>
            /// Cubic feet, as accumulated from Solid.Volume.
            /// </summary>
            public double Volume;
            /// <summary>
            /// Square feet over all faces, as accumulated from Solid.SurfaceArea.
            /// </summary>
            public double SurfaceArea;
        }

        /// <summary>
        /// Summary of one group of elements: a level name, a type key and how many elements share
        /// them.
        /// </summary>
        private class PhaseData
        {
            public string Level;
            public string Type;
            /// <summary>
            /// Counts elements, not triangles or meshes.
            /// </summary>
            public int Count;
        }

        /// <summary>
        /// Prepares text for inclusion between double quotes in JavaScript. It escapes backslashes
        /// and double quotes and drops line breaks.
        /// </summary>
        private string EscapeJs(string s)
        {
            // Null and empty input both give an empty string, so a missing project name produces a
            // blank title rather than an exception.
            if (string.IsNullOrEmpty(s)) return "";
            // Backslashes are doubled before quotes are escaped, so the backslash added for each
            // quote is not doubled again. For example, a"b\c becomes a\"b\\c. Reversing the order
            // would turn " into \\" and end the string early. Line breaks are removed rather than
            // escaped, so "A\r\nB" becomes "AB".
            return s.Replace("\\", "\\\\").Replace("\"", "\\\"").Replace("\n", "").Replace("\r", "");
        }

        /// <summary>
        /// Builds the whole viewer page as one interpolated verbatim string. Literal CSS and
        /// JavaScript braces are therefore doubled, and quotes are written as "". The project name
        /// goes in twice through EscapeJs. phasesJson is spliced in unchanged as a JavaScript
        /// literal, so it must be a JSON array whose phases carry type, level, label, color, count
        /// and a meshes list, each mesh having a flat v array of coordinate triples plus optional
        /// vol and area. In the page, five meshes split into four batches get a batch size of
        /// ceil(5/4) = 2, giving three batches of 2, 2 and 1.
        /// </summary>
        private string GenerateHtml(string phasesJson, int totalPhases, string projectName)
        {
            // The script fits the ground, grid and orbit camera to the bounds of all vertices and
            // treats the second number of each triple as height. buildDisplayPhases makes two
            // steps per batch, edge-line formwork and then a solid that fades from opacity 0.15 at
            // 1.5 per second (about 0.57 s). setPhase shows every group below the current index,
            // totals formwork area and concrete volume, and prices them. Playback steps once per
            // second divided by speed, so 2x steps every 0.5 s. A sun time of 12 gives an angle of
            // π/2, with the light overhead at intensity 1.5.
            return $@"<!DOCTYPE html>
<html lang=""vi"">
<head>
<meta charset=""UTF-8"">
<meta name=""viewport"" content=""width=device-width, initial-scale=1.0"">
<title>vallaVan 4D BIM — {EscapeJs(projectName)}</title>
<style>
* {{ margin:0; padding:0; box-sizing:border-box; }}
body {{ font-family: 'Segoe UI', system-ui, sans-serif; background: #1a1a2e; color: #e0e0e0; overflow: hidden; height: 100vh; }}
#canvas-container {{ width: 100%; height: 100vh; position: relative; }}
canvas {{ display: block; }}

#controls {{
    position: fixed; bottom: 0; left: 0; right: 0;
    background: linear-gradient(transparent, rgba(10,10,30,0.97) 30%);
    padding: 24px 24px 16px; z-index: 10;
}}
#timeline-row {{ display: flex; align-items: center; gap: 10px; margin-bottom: 8px; }}
#timeline {{
    flex: 1; height: 6px; -webkit-appearance: none; appearance: none;
    background: rgba(255,255,255,0.15); border-radius: 3px; outline: none; cursor: pointer;
}}
#timeline::-webkit-slider-thumb {{
    -webkit-appearance: none; width: 18px; height: 18px; border-radius: 50%;
    background: #4fc3f7; cursor: pointer; box-shadow: 0 0 10px rgba(79,195,247,0.5);
}}
.btn {{
    width: 36px; height: 36px; border: none; border-radius: 50%;
    background: rgba(255,255,255,0.12); color: #fff; font-size: 14px;
    cursor: pointer; display: flex; align-items: center; justify-content: center;
    transition: all 0.2s; flex-shrink: 0;
}}
.btn:hover {{ background: rgba(79,195,247,0.3); }}
.btn.active {{ background: #4fc3f7; color: #1a1a2e; }}
#info-row {{ display: flex; gap: 16px; align-items: center; flex-wrap: wrap; }}
#phase-label {{ font-size: 16px; font-weight: 600; color: #4fc3f7; }}
#phase-info {{ font-size: 13px; opacity: 0.8; }}
#progress {{ font-size: 12px; opacity: 0.5; }}
#speed-label {{ font-size: 11px; opacity: 0.5; min-width: 24px; text-align: center; }}

#header {{
    position: fixed; top: 0; left: 0; right: 0;
    background: linear-gradient(rgba(10,10,30,0.92), transparent);
    padding: 14px 20px; z-index: 10; display: flex; align-items: center; gap: 14px;
}}
#logo {{ font-size: 20px; font-weight: 700; color: #4fc3f7; }}
#project-name {{ font-size: 13px; opacity: 0.6; }}

#legend {{
    position: fixed; top: 60px; right: 16px; z-index: 10;
    background: rgba(20,20,40,0.88); border-radius: 10px;
    padding: 12px 14px; font-size: 11px; backdrop-filter: blur(10px);
    border: 1px solid rgba(255,255,255,0.08);
}}
.legend-item {{ display: flex; align-items: center; gap: 6px; margin: 3px 0; }}
.legend-dot {{ width: 10px; height: 10px; border-radius: 2px; }}
.legend-wire {{ width: 10px; height: 10px; border: 1.5px dashed; border-radius: 2px; background: transparent; }}

/* Stats panel */
#stats {{
    position: fixed; top: 60px; left: 16px; z-index: 10;
    background: rgba(20,20,40,0.88); border-radius: 10px;
    padding: 14px 16px; font-size: 12px; backdrop-filter: blur(10px);
    border: 1px solid rgba(255,255,255,0.08); min-width: 200px;
}}
.stat-row {{ display: flex; justify-content: space-between; margin: 4px 0; }}
.stat-label {{ opacity: 0.6; }}
.stat-val {{ font-weight: 600; color: #4fc3f7; }}
#progress-bar-wrap {{
    height: 4px; background: rgba(255,255,255,0.1); border-radius: 2px; margin-top: 8px;
}}
#progress-bar {{
    height: 100%; background: linear-gradient(90deg, #4fc3f7, #81d4fa); border-radius: 2px;
    transition: width 0.5s ease; width: 0%;
}}

/* Settings panel */
#settings-panel {{
    position: fixed; top: 50%; left: 50%; transform: translate(-50%, -50%);
    background: rgba(20, 20, 45, 0.96); border-radius: 16px;
    padding: 24px 28px; z-index: 100; min-width: 340px;
    backdrop-filter: blur(20px); border: 1px solid rgba(79,195,247,0.2);
    box-shadow: 0 20px 60px rgba(0,0,0,0.5); display: none;
}}
#settings-panel.show {{ display: block; }}
#settings-overlay {{
    position: fixed; inset: 0; background: rgba(0,0,0,0.5); z-index: 99; display: none;
}}
#settings-overlay.show {{ display: block; }}
.settings-title {{ font-size: 16px; font-weight: 700; color: #4fc3f7; margin-bottom: 16px; }}
.setting-row {{
    display: flex; align-items: center; justify-content: space-between;
    padding: 8px 0; border-bottom: 1px solid rgba(255,255,255,0.06);
}}
.setting-row:last-child {{ border-bottom: none; }}
.setting-label {{ font-size: 13px; display: flex; align-items: center; gap: 8px; }}
.setting-icon {{ font-size: 16px; }}
.batch-select {{
    background: rgba(255,255,255,0.1); border: 1px solid rgba(255,255,255,0.15);
    color: #fff; padding: 4px 10px; border-radius: 6px; font-size: 13px;
    cursor: pointer; outline: none;
}}
.batch-select:focus {{ border-color: #4fc3f7; }}
.settings-btn {{
    width: 100%; padding: 10px; margin-top: 16px; border: none;
    background: linear-gradient(135deg, #4fc3f7, #29b6f6); color: #1a1a2e;
    font-weight: 700; font-size: 14px; border-radius: 8px; cursor: pointer;
    transition: transform 0.1s;
}}
.settings-btn:hover {{ transform: scale(1.02); }}
.settings-btn:active {{ transform: scale(0.98); }}

.stat-group-title {{
    font-size: 10px; font-weight: 700; color: #fff; text-transform: uppercase;
    margin-top: 10px; margin-bottom: 2px; border-bottom: 1px solid rgba(255,255,255,0.1);
    padding-bottom: 2px;
}}
.cost-total {{ margin-top: 12px; border-top: 1px dashed rgba(255,255,255,0.2); padding-top: 8px; }}

#sun-control {{
    display: flex; align-items: center; gap: 8px; font-size: 12px;
    background: rgba(255,255,255,0.1); padding: 4px 10px; border-radius: 12px;
}}
#sun-slider {{
    width: 60px; -webkit-appearance: none; appearance: none;
    background: rgba(255,150,0,0.5); height: 4px; border-radius: 2px; outline: none;
}}
#sun-slider::-webkit-slider-thumb {{
    -webkit-appearance: none; width: 12px; height: 12px; background: #ffb74d;
    border-radius: 50%; cursor: pointer;
}}

#gantt-container {{
    position: fixed; bottom: 84px; left: 24px; right: 24px; height: 12px;
    background: rgba(20,20,40,0.8); border-radius: 6px; display: flex;
    overflow: hidden; z-index: 10;
    border: 1px solid rgba(255,255,255,0.1); backdrop-filter: blur(5px);
}}
.gantt-bar {{
    flex: 1; height: 100%; cursor: pointer; transition: all 0.2s;
    border-right: 1px solid rgba(0,0,0,0.2); opacity: 0.3;
}}
.gantt-bar:hover {{ opacity: 0.8; }}
.gantt-bar.active {{ opacity: 1; border-bottom: 2px solid #fff; }}

</style>
</head>
<body>

<div id=""header"">
    <div id=""logo"">🏗️ vallaVan 4D</div>
    <div id=""project-name"">{EscapeJs(projectName)}</div>
</div>

<div id=""stats"">
    <div class=""stat-row""><span class=""stat-label"">📦 Cấu kiện</span><span class=""stat-val"" id=""st-count"">0 / 0</span></div>
    <div class=""stat-row""><span class=""stat-label"">🔄 Giai đoạn</span><span class=""stat-val"" id=""st-phase"">0 / 0</span></div>
    <div class=""stat-row""><span class=""stat-label"">📐 Tiến độ</span><span class=""stat-val"" id=""st-pct"">0%</span></div>
    <div id=""progress-bar-wrap""><div id=""progress-bar""></div></div>

    <div class=""stat-group-title"">Phần Móng</div>
    <div class=""stat-row""><span class=""stat-label"">Bê tông</span><span class=""stat-val"" id=""st-fnd-vol"">0 / 0 m³</span></div>
    <div class=""stat-row""><span class=""stat-label"">Ván khuôn</span><span class=""stat-val"" id=""st-fnd-area"">0 / 0 m²</span></div>

    <div class=""stat-group-title"">Phần Cột</div>
    <div class=""stat-row""><span class=""stat-label"">Bê tông</span><span class=""stat-val"" id=""st-col-vol"">0 / 0 m³</span></div>
    <div class=""stat-row""><span class=""stat-label"">Ván khuôn</span><span class=""stat-val"" id=""st-col-area"">0 / 0 m²</span></div>

    <div class=""stat-group-title"">Phần Dầm</div>
    <div class=""stat-row""><span class=""stat-label"">Bê tông</span><span class=""stat-val"" id=""st-beam-vol"">0 / 0 m³</span></div>
    <div class=""stat-row""><span class=""stat-label"">Ván khuôn</span><span class=""stat-val"" id=""st-beam-area"">0 / 0 m²</span></div>

    <div class=""stat-group-title"">Phần Sàn</div>
    <div class=""stat-row""><span class=""stat-label"">Bê tông</span><span class=""stat-val"" id=""st-floor-vol"">0 / 0 m³</span></div>
    <div class=""stat-row""><span class=""stat-label"">Ván khuôn</span><span class=""stat-val"" id=""st-floor-area"">0 / 0 m²</span></div>

    <div class=""stat-group-title"">Phần Tường</div>
    <div class=""stat-row""><span class=""stat-label"">Khối xây</span><span class=""stat-val"" id=""st-wall-vol"">0 / 0 m³</span></div>
    <div class=""stat-row""><span class=""stat-label"">Trát 2 mặt</span><span class=""stat-val"" id=""st-wall-area"">0 / 0 m²</span></div>

    <div class=""stat-row cost-total"">
        <span class=""stat-label"">💰 Tổng Chi Phí:</span>
        <span class=""stat-val"" id=""st-total-cost"">0 đ</span>
    </div>
</div>

<div id=""legend"">
    <div class=""legend-item""><div class=""legend-wire"" style=""border-color:#8C8C91""></div> Ván khuôn</div>
    <div class=""legend-item""><div class=""legend-dot"" style=""background:#8C8C91""></div> Móng</div>
    <div class=""legend-item""><div class=""legend-dot"" style=""background:#A0A0A0""></div> Cột</div>
    <div class=""legend-item""><div class=""legend-dot"" style=""background:#BEBEBE""></div> Dầm</div>
    <div class=""legend-item""><div class=""legend-dot"" style=""background:#C8C3B9""></div> Sàn</div>
    <div class=""legend-item""><div class=""legend-dot"" style=""background:#DCBEAA""></div> Tường</div>
</div>

<div id=""canvas-container""></div>

<div id=""settings-overlay"" onclick=""toggleSettings()""></div>
<div id=""settings-panel"">
    <div class=""settings-title"">⚙️ Thiết lập phân đợt thi công</div>
    <div class=""setting-row"">
        <span class=""setting-label""><span class=""setting-icon"">🧱</span> Móng</span>
        <select class=""batch-select"" id=""batch-foundation""><option>1</option><option selected>2</option><option>3</option><option>4</option><option>5</option></select>
    </div>
    <div class=""setting-row"">
        <span class=""setting-label""><span class=""setting-icon"">🏛️</span> Cột</span>
        <select class=""batch-select"" id=""batch-column""><option>1</option><option selected>2</option><option>3</option><option>4</option><option>5</option></select>
    </div>
    <div class=""setting-row"">
        <span class=""setting-label""><span class=""setting-icon"">📐</span> Dầm + Sàn</span>
        <select class=""batch-select"" id=""batch-beamfloor""><option>1</option><option selected>2</option><option>3</option><option>4</option><option>5</option></select>
    </div>
    <div class=""setting-row"">
        <span class=""setting-label""><span class=""setting-icon"">🧱</span> Tường</span>
        <select class=""batch-select"" id=""batch-wall""><option>1</option><option selected>2</option><option>3</option><option>4</option><option>5</option></select>
    </div>
    <button class=""settings-btn"" onclick=""applySettings()"">🔄 Cập nhật Timeline</button>
</div>

<div id=""gantt-container""></div>
<div id=""controls"">
    <div id=""timeline-row"">
        <button class=""btn"" id=""btn-prev"" title=""Lùi"">⏪</button>
        <button class=""btn"" id=""btn-play"" title=""Phát"">▶</button>
        <button class=""btn"" id=""btn-next"" title=""Tiến"">⏩</button>
        <input type=""range"" id=""timeline"" min=""0"" max=""1"" value=""0"" step=""1"">
        <span id=""speed-label"">1x</span>
        <button class=""btn"" id=""btn-speed"" title=""Tốc độ"">⚡</button>
        <button class=""btn"" id=""btn-heatmap"" title=""Bản đồ nhiệt chi phí"">🔥</button>
        <button class=""btn"" id=""btn-settings"" title=""Thiết lập"">⚙</button>
        <div id=""sun-control"" title=""Giờ mặt trời"">☀️ <input type=""range"" id=""sun-slider"" min=""6"" max=""18"" value=""10"" step=""0.1""></div>
    </div>
    <div id=""info-row"">
        <div id=""phase-label"">Bấm ▶ để xem thi công</div>
        <div id=""phase-info""></div>
        <div id=""progress""></div>
    </div>
</div>

<script src=""https://cdnjs.cloudflare.com/ajax/libs/three.js/r128/three.min.js""></script>
<script>
// ====== RAW DATA FROM REVIT ======
const RAW_PHASES = {phasesJson};

// ====== THREE.JS SETUP ======
const container = document.getElementById('canvas-container');
const scene = new THREE.Scene();
scene.background = new THREE.Color(0x1a1a2e);
scene.fog = new THREE.Fog(0x1a1a2e, 100, 250);

const camera = new THREE.PerspectiveCamera(50, window.innerWidth / window.innerHeight, 0.1, 500);
const renderer = new THREE.WebGLRenderer({{ antialias: true, alpha: true }});
renderer.setSize(window.innerWidth, window.innerHeight);
renderer.setPixelRatio(Math.min(window.devicePixelRatio, 2));
renderer.shadowMap.enabled = true;
renderer.shadowMap.type = THREE.PCFSoftShadowMap;
container.appendChild(renderer.domElement);

// Lights
const ambientLight = new THREE.AmbientLight(0xffffff, 0.5);
scene.add(ambientLight);
const dirLight = new THREE.DirectionalLight(0xffffff, 0.8);
dirLight.position.set(30, 50, 20);
dirLight.castShadow = true;
dirLight.shadow.mapSize.width = 2048;
dirLight.shadow.mapSize.height = 2048;
scene.add(dirLight);
scene.add(new THREE.DirectionalLight(0x8090b0, 0.3)).position.set(-20, 10, -10);

// Ground + Grid
const ground = new THREE.Mesh(
    new THREE.PlaneGeometry(200, 200),
    new THREE.MeshStandardMaterial({{ color: 0x2a2a3e, roughness: 0.9 }})
);
ground.rotation.x = -Math.PI / 2; ground.receiveShadow = true;
scene.add(ground);
const grid = new THREE.GridHelper(100, 50, 0x3a3a5e, 0x2a2a4e);
scene.add(grid);

// ====== COMPUTE ALL BOUNDS (from raw data) ======
let allBounds = new THREE.Box3();
RAW_PHASES.forEach(p => {{
    p.meshes.forEach(m => {{
        for (let i = 0; i < m.v.length; i += 3) {{
            allBounds.expandByPoint(new THREE.Vector3(m.v[i], m.v[i+1], m.v[i+2]));
        }}
    }});
}});

const sceneCenter = allBounds.isEmpty() ? new THREE.Vector3() : allBounds.getCenter(new THREE.Vector3());
const sceneSize = allBounds.isEmpty() ? new THREE.Vector3(10,10,10) : allBounds.getSize(new THREE.Vector3());
if (!allBounds.isEmpty()) {{
    ground.position.set(sceneCenter.x, allBounds.min.y - 0.01, sceneCenter.z);
    grid.position.set(sceneCenter.x, allBounds.min.y - 0.005, sceneCenter.z);
    dirLight.target.position.copy(sceneCenter);
    scene.add(dirLight.target);
}}

// ====== ORBIT CAMERA ======
let isDown = false, prevX = 0, prevY = 0;
let theta = Math.PI / 4, phi = Math.PI / 3.5;
let radius = Math.max(sceneSize.x, sceneSize.y, sceneSize.z) * 0.9;
let camTarget = sceneCenter.clone();

function updateCameraOrbit() {{
    camera.position.x = sceneCenter.x + radius * Math.sin(phi) * Math.cos(theta);
    camera.position.y = sceneCenter.y + radius * Math.cos(phi);
    camera.position.z = sceneCenter.z + radius * Math.sin(phi) * Math.sin(theta);
    camera.lookAt(sceneCenter);
}}
updateCameraOrbit();

renderer.domElement.addEventListener('mousedown', e => {{ isDown = true; prevX = e.clientX; prevY = e.clientY; }});
window.addEventListener('mouseup', () => {{ isDown = false; }});
window.addEventListener('mousemove', e => {{
    if (!isDown) return;
    theta -= (e.clientX - prevX) * 0.005;
    phi -= (e.clientY - prevY) * 0.005;
    phi = Math.max(0.1, Math.min(Math.PI - 0.1, phi));
    prevX = e.clientX; prevY = e.clientY;
    updateCameraOrbit();
}});
renderer.domElement.addEventListener('wheel', e => {{
    radius *= e.deltaY > 0 ? 1.08 : 0.92;
    radius = Math.max(2, Math.min(200, radius));
    updateCameraOrbit();
}});
renderer.domElement.addEventListener('touchstart', e => {{
    if (e.touches.length === 1) {{ isDown = true; prevX = e.touches[0].clientX; prevY = e.touches[0].clientY; }}
}}, {{passive: true}});
renderer.domElement.addEventListener('touchmove', e => {{
    if (!isDown || e.touches.length !== 1) return;
    theta -= (e.touches[0].clientX - prevX) * 0.005;
    phi -= (e.touches[0].clientY - prevY) * 0.005;
    phi = Math.max(0.1, Math.min(Math.PI - 0.1, phi));
    prevX = e.touches[0].clientX; prevY = e.touches[0].clientY;
    updateCameraOrbit();
}}, {{passive: true}});
renderer.domElement.addEventListener('touchend', () => {{ isDown = false; }});

// ====== BATCH SPLITTING + SUB-PHASE ENGINE ======
let displayPhases = [];
let displayGroups = []; // three.js groups for display phases
let totalDisplayPhases = 0;
let totalElementCount = 0;

function getBatchCount(typeKey) {{
    if (typeKey === 'foundation' || typeKey === 'footing') return parseInt(document.getElementById('batch-foundation').value) || 2;
    if (typeKey === 'column') return parseInt(document.getElementById('batch-column').value) || 2;
    if (typeKey === 'beam' || typeKey === 'framing' || typeKey === 'floor' || typeKey === 'slab') return parseInt(document.getElementById('batch-beamfloor').value) || 2;
    if (typeKey === 'wall') return parseInt(document.getElementById('batch-wall').value) || 2;
    return 1;
}}

function getMeshCentroid(mesh) {{
    const v = mesh.v;
    let cx = 0, cy = 0, cz = 0;
    const n = v.length / 3;
    for (let i = 0; i < v.length; i += 3) {{ cx += v[i]; cy += v[i+1]; cz += v[i+2]; }}
    return {{ x: cx/n, y: cy/n, z: cz/n }};
}}

function splitMeshes(meshes, numBatches) {{
    if (numBatches <= 1 || meshes.length <= 1) return [meshes];
    // Sort by position (X + Z combined) for spatial batching
    const withPos = meshes.map(m => ({{ m, c: getMeshCentroid(m) }}));
    withPos.sort((a, b) => (a.c.x + a.c.z) - (b.c.x + b.c.z));
    const batches = [];
    const batchSize = Math.ceil(withPos.length / numBatches);
    for (let i = 0; i < withPos.length; i += batchSize) {{
        batches.push(withPos.slice(i, i + batchSize).map(w => w.m));
    }}
    return batches;
}}

function buildDisplayPhases() {{
    // Clear previous groups
    displayGroups.forEach(dg => scene.remove(dg.groupWire));
    displayGroups.forEach(dg => scene.remove(dg.groupSolid));
    displayGroups = [];
    displayPhases = [];
    totalElementCount = 0;
    totalTotals = {{ fnd: {{v:0, a:0}}, col: {{v:0, a:0}}, beam: {{v:0, a:0}}, floor: {{v:0, a:0}}, wall: {{v:0, a:0}} }};

    RAW_PHASES.forEach(phase => {{
        const numBatches = getBatchCount(phase.type);
        const batches = splitMeshes(phase.meshes, numBatches);
        totalElementCount += phase.count;

        let key = '';
        if (phase.type === 'foundation' || phase.type === 'footing') key = 'fnd';
        else if (phase.type === 'column') key = 'col';
        else if (phase.type === 'beam' || phase.type === 'framing') key = 'beam';
        else if (phase.type === 'floor' || phase.type === 'slab') key = 'floor';
        else if (phase.type === 'wall') key = 'wall';
        
        if (key) {{
            phase.meshes.forEach(m => {{
                totalTotals[key].v += (m.vol || 0);
                totalTotals[key].a += (m.area || 0);
            }});
        }}

        batches.forEach((batch, bIdx) => {{
            const batchLabel = batches.length > 1 ? ` (Đợt ${{bIdx+1}}/${{batches.length}})` : '';

            // SUB-PHASE 1: Wireframe (Ván khuôn)
            displayPhases.push({{
                level: phase.level,
                type: phase.type,
                label: phase.label + batchLabel,
                color: phase.color,
                subPhase: 'formwork',
                subLabel: '🔲 Ván khuôn',
                meshes: batch,
                meshCount: batch.length
            }});

            // SUB-PHASE 2: Solid (Đổ bê tông)
            displayPhases.push({{
                level: phase.level,
                type: phase.type,
                label: phase.label + batchLabel,
                color: phase.color,
                subPhase: 'concrete',
                subLabel: '🏗️ Đổ bê tông',
                meshes: batch,
                meshCount: batch.length
            }});
        }});
    }});

    totalDisplayPhases = displayPhases.length;

    // Build three.js groups
    displayPhases.forEach((dp, idx) => {{
        const color = new THREE.Color(dp.color);

        if (dp.subPhase === 'formwork') {{
            // Wireframe group
            const groupWire = new THREE.Group();
            groupWire.visible = false;
            dp.meshes.forEach(m => {{
                const geo = new THREE.BufferGeometry();
                geo.setAttribute('position', new THREE.BufferAttribute(new Float32Array(m.v), 3));
                geo.computeVertexNormals();
                const edges = new THREE.EdgesGeometry(geo);
                const mat = new THREE.LineBasicMaterial({{ color: color, transparent: true, opacity: 0 }});
                groupWire.add(new THREE.LineSegments(edges, mat));
            }});
            scene.add(groupWire);
            displayGroups.push({{ groupWire, groupSolid: null, dp, fadeState: 0 }});
        }} else {{
            // Solid group
            const groupSolid = new THREE.Group();
            groupSolid.visible = false;
            dp.meshes.forEach(m => {{
                const geo = new THREE.BufferGeometry();
                geo.setAttribute('position', new THREE.BufferAttribute(new Float32Array(m.v), 3));
                geo.computeVertexNormals();
                const mat = new THREE.MeshStandardMaterial({{
                    color: color, roughness: 0.7, metalness: 0.1,
                    transparent: true, opacity: 0
                }});
                const mesh = new THREE.Mesh(geo, mat);
                mesh.castShadow = true;
                mesh.receiveShadow = true;
                groupSolid.add(mesh);
            }});
            scene.add(groupSolid);
            displayGroups.push({{ groupWire: null, groupSolid, dp, fadeState: 0 }});
        }}
    }});

    const ganttContainer = document.getElementById('gantt-container');
    ganttContainer.innerHTML = '';
    displayPhases.forEach((dp, idx) => {{
        const bar = document.createElement('div');
        bar.className = 'gantt-bar';
        bar.style.backgroundColor = dp.color;
        bar.title = `Giai đoạn ${{idx + 1}}: ${{dp.label}} - ${{dp.subLabel}}`;
        bar.onclick = () => setPhase(idx + 1);
        ganttContainer.appendChild(bar);
    }});

    // Update timeline
    timeline.max = totalDisplayPhases;
    timeline.value = 0;
    currentPhase = 0;
    setPhase(0);
}}

// ====== ANIMATION STATE ======
let currentPhase = 0;
let playing = false;
let speed = 1;
const speeds = [0.5, 1, 2, 4];
let speedIdx = 1;
let animTimer = 0;

const timeline = document.getElementById('timeline');
const btnPlay = document.getElementById('btn-play');
const phaseLabel = document.getElementById('phase-label');
const phaseInfo = document.getElementById('phase-info');
const progressEl = document.getElementById('progress');
const speedLabel = document.getElementById('speed-label');

function getGroupBounds(idx) {{
    const dg = displayGroups[idx];
    const group = dg.groupWire || dg.groupSolid;
    if (!group) return null;
    const box = new THREE.Box3();
    group.traverse(child => {{
        if (child.isLineSegments || child.isMesh) {{
            const geo = child.geometry;
            geo.computeBoundingBox();
            const b = geo.boundingBox.clone();
            box.expandByPoint(b.min);
            box.expandByPoint(b.max);
        }}
    }});
    return box.isEmpty() ? null : box;
}}

function setPhase(p) {{
    currentPhase = Math.max(0, Math.min(totalDisplayPhases, p));
    timeline.value = currentPhase;

    // Show/hide groups
    displayGroups.forEach((dg, i) => {{
        const shouldShow = i < currentPhase;
        const isActive = (i === currentPhase - 1);

        if (dg.groupWire) {{
            // Wireframe: visible when formwork is active, hide when concrete for same batch is done
            // Find corresponding solid phase (next index)
            const solidDone = (i + 1) < currentPhase;
            dg.groupWire.visible = shouldShow;
            dg.groupWire.traverse(child => {{
                if (child.isLineSegments) {{
                    if (solidDone) {{
                        child.material.opacity = 0;
                        child.visible = false;
                    }} else if (shouldShow) {{
                        child.material.opacity = 1;
                        child.visible = true;
                    }}
                }}
            }});
        }}

        if (dg.groupSolid) {{
            dg.groupSolid.visible = shouldShow;
            if (isActive) {{
                dg.fadeState = 0.15;
                dg.groupSolid.traverse(child => {{
                    if (child.isMesh) {{
                        child.material.transparent = true;
                        child.material.opacity = 0.15;
                    }}
                }});
            }} else if (shouldShow) {{
                dg.fadeState = 1;
                dg.groupSolid.traverse(child => {{
                    if (child.isMesh) {{
                        child.material.opacity = 1;
                        child.material.transparent = false;
                    }}
                }});
            }}
        }}
    }});



    // Update UI
    if (currentPhase > 0 && currentPhase <= totalDisplayPhases) {{
        const dp = displayPhases[currentPhase - 1];
        phaseLabel.textContent = dp.level + ' — ' + dp.label;
        phaseInfo.textContent = dp.subLabel + ' (' + dp.meshCount + ' cấu kiện)';
    }} else {{
        phaseLabel.textContent = 'Bấm ▶ để xem thi công';
        phaseInfo.textContent = '';
    }}

    // Stats (#4)
    let shownCount = 0;
    let curTotals = {{ fnd: {{v:0, a:0}}, col: {{v:0, a:0}}, beam: {{v:0, a:0}}, floor: {{v:0, a:0}}, wall: {{v:0, a:0}} }};

    for (let i = 0; i < currentPhase && i < displayPhases.length; i++) {{
        const dp = displayPhases[i];
        if (dp.subPhase === 'concrete') shownCount += dp.meshCount;

        let key = '';
        if (dp.type === 'foundation' || dp.type === 'footing') key = 'fnd';
        else if (dp.type === 'column') key = 'col';
        else if (dp.type === 'beam' || dp.type === 'framing') key = 'beam';
        else if (dp.type === 'floor' || dp.type === 'slab') key = 'floor';
        else if (dp.type === 'wall') key = 'wall';

        if(key) {{
            if (dp.subPhase === 'formwork') {{
                curTotals[key].a += dp.meshes.reduce((sum, m) => sum + (m.area||0), 0);
            }} else if (dp.subPhase === 'concrete') {{
                curTotals[key].v += dp.meshes.reduce((sum, m) => sum + (m.vol||0), 0);
            }}
        }}
    }}

    const pct = totalDisplayPhases > 0 ? Math.round(currentPhase / totalDisplayPhases * 100) : 0;
    document.getElementById('st-count').textContent = shownCount + ' / ' + totalElementCount;
    document.getElementById('st-phase').textContent = currentPhase + ' / ' + totalDisplayPhases;
    document.getElementById('st-pct').textContent = pct + '%';
    document.getElementById('progress-bar').style.width = pct + '%';
    progressEl.textContent = currentPhase + ' / ' + totalDisplayPhases;

    const keys = ['fnd', 'col', 'beam', 'floor', 'wall'];
    keys.forEach(k => {{
        const elV = document.getElementById('st-' + k + '-vol');
        const elA = document.getElementById('st-' + k + '-area');
        if (elV) elV.textContent = curTotals[k].v.toFixed(1) + ' / ' + totalTotals[k].v.toFixed(1) + ' m³';
        if (elA) elA.textContent = curTotals[k].a.toFixed(1) + ' / ' + totalTotals[k].a.toFixed(1) + ' m²';
    }});

    // Gantt Sync
    const ganttBars = document.querySelectorAll('.gantt-bar');
    ganttBars.forEach((b, idx) => {{
        if (idx < currentPhase) b.classList.add('active');
        else b.classList.remove('active');
    }});

    // Cost Calculator
    const UNIT_PRICES = {{ fnd_vol: 2000000, fnd_area: 200000, col_vol: 3200000, col_area: 250000, beam_vol: 3000000, beam_area: 220000, floor_vol: 2600000, floor_area: 200000, wall_vol: 2200000, wall_area: 200000 }};
    let finalCost = 0;
    keys.forEach(k => {{
        finalCost += (curTotals[k].v * UNIT_PRICES[k + '_vol'] || 0) + (curTotals[k].a * UNIT_PRICES[k + '_area'] || 0);
    }});
    document.getElementById('st-total-cost').textContent = Math.round(finalCost).toLocaleString('vi-VN') + ' VNĐ';

    if (isHeatmapMode) applyHeatmapColors();
}}

// Controls
btnPlay.addEventListener('click', () => {{
    playing = !playing;
    btnPlay.textContent = playing ? '⏸' : '▶';
    btnPlay.classList.toggle('active', playing);
    if (playing && currentPhase >= totalDisplayPhases) currentPhase = 0;
}});

document.getElementById('btn-prev').addEventListener('click', () => {{ setPhase(currentPhase - 1); }});
document.getElementById('btn-next').addEventListener('click', () => {{ setPhase(currentPhase + 1); }});
timeline.addEventListener('input', () => {{ setPhase(parseInt(timeline.value)); }});

document.getElementById('btn-speed').addEventListener('click', () => {{
    speedIdx = (speedIdx + 1) % speeds.length;
    speed = speeds[speedIdx];
    speedLabel.textContent = speed + 'x';
}});

// Settings toggle
document.getElementById('btn-settings').addEventListener('click', toggleSettings);
function toggleSettings() {{
    document.getElementById('settings-panel').classList.toggle('show');
    document.getElementById('settings-overlay').classList.toggle('show');
}}

function applySettings() {{
    toggleSettings();
    const wasPlaying = playing;
    if (playing) {{ playing = false; btnPlay.textContent = '▶'; btnPlay.classList.remove('active'); }}
    buildDisplayPhases();
}}

// ====== 5D BIM HEATMAP ======
let isHeatmapMode = false;
const btnHeatmap = document.getElementById('btn-heatmap');
if (btnHeatmap) {{
    btnHeatmap.addEventListener('click', () => {{
        isHeatmapMode = !isHeatmapMode;
        btnHeatmap.classList.toggle('active', isHeatmapMode);
        if (!isHeatmapMode) {{
            displayGroups.forEach(dg => {{
                if (dg.groupSolid) {{
                    dg.groupSolid.traverse(child => {{
                        if (child.isMesh) child.material.color.set(dg.dp.color);
                    }});
                }}
            }});
            document.getElementById('legend').style.display = 'block';
        }} else {{
            document.getElementById('legend').style.display = 'none';
        }}
        setPhase(currentPhase);
    }});
}}

function applyHeatmapColors() {{
    const UNIT_PRICES = {{ fnd_vol: 2000000, fnd_area: 200000, col_vol: 3200000, col_area: 250000, beam_vol: 3000000, beam_area: 220000, floor_vol: 2600000, floor_area: 200000, wall_vol: 2200000, wall_area: 200000 }};
    let maxCost = 0;
    
    displayGroups.forEach((dg, idx) => {{
        if (!dg.groupSolid || idx >= currentPhase) return;
        let key = '';
        if (dg.dp.type === 'foundation' || dg.dp.type === 'footing') key = 'fnd';
        else if (dg.dp.type === 'column') key = 'col';
        else if (dg.dp.type === 'beam' || dg.dp.type === 'framing') key = 'beam';
        else if (dg.dp.type === 'floor' || dg.dp.type === 'slab') key = 'floor';
        else if (dg.dp.type === 'wall') key = 'wall';

        if (key) {{
           dg.groupSolid.children.forEach((mesh, mIdx) => {{
               const origMesh = dg.dp.meshes[mIdx];
               const cVol = (origMesh.vol || 0) * UNIT_PRICES[key + '_vol'];
               const cArea = (origMesh.area || 0) * UNIT_PRICES[key + '_area'];
               mesh.userData.cost = cVol + cArea;
               if (mesh.userData.cost > maxCost) maxCost = mesh.userData.cost;
           }});
        }}
    }});

    displayGroups.forEach((dg, idx) => {{
        if (!dg.groupSolid || idx >= currentPhase) return;
        dg.groupSolid.children.forEach(mesh => {{
            if (maxCost > 0 && mesh.userData.cost !== undefined) {{
                const ratio = Math.min(1, mesh.userData.cost / maxCost);
                // Green to Red heatmap
                const r = ratio < 0.5 ? 2 * ratio : 1;
                const g = ratio < 0.5 ? 1 : 1 - 2 * (ratio - 0.5);
                mesh.material.color.setRGB(r, Math.max(0, g), 0);
            }}
        }});
        if (isHeatmapMode && dg.groupWire) dg.groupWire.visible = false;
    }});
}}

// ====== SUN & SHADOW ANALYSIS ======
const sunSlider = document.getElementById('sun-slider');
if (sunSlider) {{
    function updateSun() {{
        const t = parseFloat(sunSlider.value);
        const angle = (t - 6) / 12 * Math.PI; // Sunrise to Sunset (0 to PI)
        const Math_PI = Math.PI;
        const r = Math.max(200, sceneSize.x * 1.5, sceneSize.z * 1.5);
        // Sunlight revolves around x axis 
        dirLight.position.set(sceneCenter.x + Math.cos(Math_PI - angle) * r, sceneCenter.y + Math.sin(angle) * r, sceneCenter.z + 50);
        dirLight.intensity = Math.max(0.1, Math.sin(angle) * 1.5);
    }}
    sunSlider.addEventListener('input', updateSun);
    updateSun();
}}

// ====== RENDER LOOP ======
const clock = new THREE.Clock();

function animate() {{
    requestAnimationFrame(animate);
    const delta = clock.getDelta();

    // Auto-play
    if (playing) {{
        animTimer += delta * speed;
        if (animTimer >= 1.0) {{
            animTimer = 0;
            setPhase(currentPhase + 1);
            if (currentPhase >= totalDisplayPhases) {{
                playing = false;
                btnPlay.textContent = '▶';
                btnPlay.classList.remove('active');
            }}
        }}
    }}

    // Smooth fade-in for solid meshes
    displayGroups.forEach(dg => {{
        if (!dg.groupSolid || !dg.groupSolid.visible) return;
        dg.groupSolid.traverse(child => {{
            if (child.isMesh && child.material.transparent && child.material.opacity < 1) {{
                child.material.opacity = Math.min(1, child.material.opacity + delta * 1.5);
                if (child.material.opacity >= 0.99) {{
                    child.material.opacity = 1;
                    child.material.transparent = false;
                }}
            }}
        }});
    }});



    renderer.render(scene, camera);
}}

animate();

// Resize
window.addEventListener('resize', () => {{
    camera.aspect = window.innerWidth / window.innerHeight;
    camera.updateProjectionMatrix();
    renderer.setSize(window.innerWidth, window.innerHeight);
}});

// ====== INIT: Build with default 2 batches ======
buildDisplayPhases();
</script>
</body>
</html>";
        }
    }
}
