/*
 * Reads a JSON building model from a file the user picks, with lengths in millimetres, and
 * rebuilds it in the active Revit document inside one transaction. It runs in this order: levels,
 * then grids, then columns, beams, footings, walls and slabs, then a pass that joins each new wall
 * to the structure around it. Each element is placed on the level whose file elevation is nearest
 * its own Z, and each column, beam or footing size gets its own family type, made once and reused
 * by name. Any exception shows its message and stack trace and reports failure; the transaction is
 * then disposed uncommitted, which rolls its changes back.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Text.Json;

namespace lanroRia
{
    /// <summary>
    /// Manual mode lets Execute open and commit its own Transaction; Revit wraps no transaction
    /// around the command.
    /// </summary>
    [Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual)]
    public class ImportCommand : IExternalCommand
    {
        /// <summary>
        /// Millimetres per foot. Revit stores lengths internally in feet, so every file value is
        /// divided by this, e.g. 3000 mm / 304.8 = 9.8425 ft.
        /// </summary>
        private const double UNIT_FT_TO_MM = 304.8;

        /// <summary>
        /// Returns Cancelled when the dialog is dismissed, Failed on unparsable input or any
        /// exception, and Succeeded only after the commit.
        /// </summary>
        public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.ExternalCommandData commandData, ref string message, Autodesk.Revit.DB.ElementSet elements)
        {
            Autodesk.Revit.UI.UIApplication uiapp = commandData.Application;
            Autodesk.Revit.DB.Document doc = uiapp.ActiveUIDocument.Document;

            OpenFileDialog dialog = new OpenFileDialog();
            dialog.Filter = "sxCAD Full BIM Data (*.srvt)|*.srvt";
            dialog.Title = "Import toàn bộ công trình từ sxCAD";
            
            if (dialog.ShowDialog() != DialogResult.OK) return Autodesk.Revit.UI.Result.Cancelled;

            try
            {
                // The whole file is read into memory and mapped onto BimData by System.Text.Json,
                // which matches property names case-sensitively by default.
                string jsonStr = File.ReadAllText(dialog.FileName);
                BimData data = JsonSerializer.Deserialize<BimData>(jsonStr);

                // Deserialize returns null when the file's JSON is the literal null.
                if (data == null) { Autodesk.Revit.UI.TaskDialog.Show("sxCAD", "File JSON không hợp lệ!"); return Autodesk.Revit.UI.Result.Failed; }

                // Base types are picked before the transaction opens. A null result makes the loop
                // skip every element of that kind; walls and slabs need no base family.
                FamilySymbol columnType = GetConcreteFamily(doc, BuiltInCategory.OST_StructuralColumns);
                FamilySymbol beamType = GetConcreteFamily(doc, BuiltInCategory.OST_StructuralFraming);
                FamilySymbol footingType = GetConcreteFamily(doc, BuiltInCategory.OST_StructuralFoundation);

                using (Transaction t = new Transaction(doc, "Import Full BIM sxCAD"))
                {
                    t.Start();

                    // Keyed by the level's elevation in the file, in millimetres; GetClosestLevel
                    // searches these keys, so element Z values are compared in millimetres too.
                    Dictionary<double, Level> mapLevels = new Dictionary<double, Level>();
                    // Also receives each level created below, so a later file level at nearly the
                    // same height matches it instead of making a second one.
                    List<Level> existingLevels = new FilteredElementCollector(doc).OfClass(typeof(Level)).Cast<Level>().ToList();

                    if (data.Levels != null)
                    {
                        foreach (var l in data.Levels)
                        {
                            double zFeet = l.Z / UNIT_FT_TO_MM;
                            // The nearest existing level by elevation. It is reused when within
                            // 0.1 ft (about 30 mm): a file level at 3000 mm (9.8425 ft) matches a
                            // level at 9.85 ft, a difference of 0.0075 ft.
                            Level match = existingLevels.OrderBy(lvl => Math.Abs(lvl.Elevation - zFeet)).FirstOrDefault();
                            if (match != null && Math.Abs(match.Elevation - zFeet) < 0.1) { mapLevels[l.Z] = match; }
                            else {
                                // No close match, so a new level is made. A failed rename (for
                                // example a name already taken) is ignored and the level keeps
                                // Revit's own name.
                                Level newLevel = Level.Create(doc, zFeet);
                                try { newLevel.Name = l.Name; } catch {}
                                mapLevels[l.Z] = newLevel;
                                existingLevels.Add(newLevel);
                                
                                // The new level gets a structural plan view from the first
                                // structural-plan view type, if the document has one; failures to
                                // create or name it are swallowed.
                                ViewFamilyType vft = new FilteredElementCollector(doc).OfClass(typeof(ViewFamilyType)).Cast<ViewFamilyType>().FirstOrDefault(x => x.ViewFamily == ViewFamily.StructuralPlan);
                                if (vft != null) { try { ViewPlan vp = ViewPlan.Create(doc, vft.Id, newLevel.Id); vp.Name = "MBKC - " + l.Name; } catch {} }
                            }
                        }
                    }

                    if (data.Grids != null)
                    {
                        foreach (var g in data.Grids)
                        {
                            // A grid whose ends differ by under 1 mm in both X and Y is skipped
                            // rather than turned into a near-zero line.
                            if (Math.Abs(g.X1 - g.X2) < 1.0 && Math.Abs(g.Y1 - g.Y2) < 1.0) continue;
                            Line line = Line.CreateBound(new XYZ(g.X1 / UNIT_FT_TO_MM, g.Y1 / UNIT_FT_TO_MM, 0), new XYZ(g.X2 / UNIT_FT_TO_MM, g.Y2 / UNIT_FT_TO_MM, 0));
                            Grid grid = Grid.Create(doc, line);
                            // As with the levels, a name already taken leaves Revit's own name.
                            try { grid.Name = g.Name; } catch {}
                        }
                    }

                    // Counts only elements actually created; skipped elements and those with no
                    // base type are not counted.
                    int importedCount = 0;
                    // Only walls take part in the join and height pass after the loop.
                    List<Wall> createdWalls = new List<Wall>();

                    if (data.Elements != null)
                    {
                        foreach (var el in data.Elements)
                        {
                            double exactBaseZ = el.Z; 
                            // Nearest file level by Z, e.g. with levels at 0 and 3300 an element
                            // at Z 3000 goes to 3300 (300 away versus 3000). Offsets below are
                            // then measured from that level, so they may be negative.
                            Level targetLevel = GetClosestLevel(exactBaseZ, ref mapLevels, ref existingLevels);

                            if (el.Type == "Column" && columnType != null)
                            {
                                // The type name holds the section size, so all columns sharing B
                                // and H share one duplicated type.
                                string typeName = $"Cột {el.B}x{el.H}";
                                FamilySymbol colType = GetOrDuplicateType(doc, columnType, typeName, el.B, el.H);
                                XYZ pt = new XYZ(el.X / UNIT_FT_TO_MM, el.Y / UNIT_FT_TO_MM, 0);
                                
                                FamilyInstance col = doc.Create.NewFamilyInstance(pt, colType, targetLevel, Autodesk.Revit.DB.Structure.StructuralType.Column);
                                
                                // Base offset is the element's absolute height minus the level's:
                                // Z 3300 on a level at 3300 gives 0.
                                SetParameter(col, BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM, el.Z / UNIT_FT_TO_MM - targetLevel.Elevation);
                                // The top is tied to the same level as the base, so the column's
                                // height comes wholly from the top offset.
                                SetParameter(col, BuiltInParameter.FAMILY_TOP_LEVEL_PARAM, targetLevel.Id);
                                // Top offset equals base offset plus length: base 0 and Z_Length
                                // 3000 mm give 9.8425 ft.
                                SetParameter(col, BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM, (el.Z / UNIT_FT_TO_MM - targetLevel.Elevation + el.Z_Length / UNIT_FT_TO_MM));
                                
                                importedCount++;
                            }
                            else if (el.Type == "Beam" && beamType != null)
                            {
                                // Zero-length beams are skipped using the same 1 mm test as grids.
                                if (Math.Abs(el.X1 - el.X2) < 1.0 && Math.Abs(el.Y1 - el.Y2) < 1.0) continue;
                                string typeName = $"Dầm {el.B}x{el.H}";
                                FamilySymbol beType = GetOrDuplicateType(doc, beamType, typeName, el.B, el.H);
                                // The beam line is drawn at the element's absolute height rather
                                // than relative to its level.
                                double zFeet = el.Z / UNIT_FT_TO_MM;
                                Line line = Line.CreateBound(new XYZ(el.X1 / UNIT_FT_TO_MM, el.Y1 / UNIT_FT_TO_MM, zFeet), new XYZ(el.X2 / UNIT_FT_TO_MM, el.Y2 / UNIT_FT_TO_MM, zFeet));
                                FamilyInstance beam = doc.Create.NewFamilyInstance(line, beType, targetLevel, Autodesk.Revit.DB.Structure.StructuralType.Beam);
                                importedCount++;
                            }
                            else if (el.Type == "Footing" && footingType != null)
                            {
                                // With three or more outline points the footing becomes a
                                // foundation slab of thickness H; otherwise it is an isolated
                                // family sized B by L by H.
                                if (el.Points != null && el.Points.Count >= 3)
                                {
                                    // Thickness goes in as feet; the type name rounds it back to
                                    // whole millimetres.
                                    FloorType fType = GetOrDuplicateFloorType(doc, el.H / UNIT_FT_TO_MM, true);
                                    List<CurveLoop> loops = new List<CurveLoop> { PolygonLoop(el) };
                                    Floor fnd = Floor.Create(doc, loops, fType.Id, targetLevel.Id);
                                    SetParameter(fnd, BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM, el.Z / UNIT_FT_TO_MM - targetLevel.Elevation);
                                    importedCount++;
                                }
                                else
                                {
                                    string typeName = $"Móng {el.B}x{el.L}x{el.H}";
                                    FamilySymbol fndType = GetOrDuplicateType(doc, footingType, typeName, el.B, el.H, el.L);
                                    // The point carries the absolute Z as well, and the base
                                    // offset is then set from the level as for columns.
                                    XYZ pt = new XYZ(el.X / UNIT_FT_TO_MM, el.Y / UNIT_FT_TO_MM, el.Z / UNIT_FT_TO_MM);
                                    FamilyInstance fnd = doc.Create.NewFamilyInstance(pt, fndType, targetLevel, Autodesk.Revit.DB.Structure.StructuralType.Footing);
                                    SetParameter(fnd, BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM, el.Z / UNIT_FT_TO_MM - targetLevel.Elevation);
                                    importedCount++;
                                }
                            }
                            else if (el.Type == "Wall")
                            {
                                if (Math.Abs(el.X1 - el.X2) < 1.0 && Math.Abs(el.Y1 - el.Y2) < 1.0) continue;
                                // Walls use the first wall type the collector returns, whatever it
                                // is, instead of a duplicated sized type.
                                WallType wType = new FilteredElementCollector(doc).OfClass(typeof(WallType)).FirstElement() as WallType;
                                Line line = Line.CreateBound(new XYZ(el.X1 / UNIT_FT_TO_MM, el.Y1 / UNIT_FT_TO_MM, 0), new XYZ(el.X2 / UNIT_FT_TO_MM, el.Y2 / UNIT_FT_TO_MM, 0));
                                // The wall line lies at Z 0; height and base offset (Z minus the
                                // level's elevation) are passed here, and the last two false
                                // arguments turn off flipping and the structural flag.
                                Wall wall = Wall.Create(doc, line, wType.Id, targetLevel.Id, el.Height / UNIT_FT_TO_MM, el.Z / UNIT_FT_TO_MM - targetLevel.Elevation, false, false);
                                createdWalls.Add(wall);
                                importedCount++;
                            }
                            else if (el.Type == "Slab")
                            {
                                // Slab thickness comes from Thickness, whereas footing slabs use
                                // H.
                                FloorType fType = GetOrDuplicateFloorType(doc, el.Thickness / UNIT_FT_TO_MM, false);
                                // The exporter gives a slab as its outline Points (and no B or L).
                                if (el.Points != null && el.Points.Count >= 3)
                                {
                                    Floor polySlab = Floor.Create(doc, new List<CurveLoop> { PolygonLoop(el) }, fType.Id, targetLevel.Id);
                                    SetParameter(polySlab, BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM, el.Z / UNIT_FT_TO_MM - targetLevel.Elevation);
                                    importedCount++;
                                    continue;
                                }
                                // Without an outline the slab is a rectangle centred on X, Y with
                                // B along X and L along Y, e.g. B 4000 and L 6000 at the origin
                                // run from -6.56 to 6.56 ft in X and -9.84 to 9.84 ft in Y.
                                CurveLoop boundarySimple = new CurveLoop();
                                double halfB = (el.B / UNIT_FT_TO_MM) / 2.0;
                                double halfL = (el.L / UNIT_FT_TO_MM) / 2.0;
                                XYZ p1 = new XYZ(el.X / UNIT_FT_TO_MM - halfB, el.Y / UNIT_FT_TO_MM - halfL, el.Z / UNIT_FT_TO_MM);
                                XYZ p2 = new XYZ(el.X / UNIT_FT_TO_MM + halfB, el.Y / UNIT_FT_TO_MM - halfL, el.Z / UNIT_FT_TO_MM);
                                XYZ p3 = new XYZ(el.X / UNIT_FT_TO_MM + halfB, el.Y / UNIT_FT_TO_MM + halfL, el.Z / UNIT_FT_TO_MM);
                                XYZ p4 = new XYZ(el.X / UNIT_FT_TO_MM - halfB, el.Y / UNIT_FT_TO_MM + halfL, el.Z / UNIT_FT_TO_MM);
                                boundarySimple.Append(Line.CreateBound(p1, p2));
                                boundarySimple.Append(Line.CreateBound(p2, p3));
                                boundarySimple.Append(Line.CreateBound(p3, p4));
                                boundarySimple.Append(Line.CreateBound(p4, p1));
                                List<CurveLoop> cLoops = new List<CurveLoop> { boundarySimple };
                                Floor slab = Floor.Create(doc, cLoops, fType.Id, targetLevel.Id);
                                SetParameter(slab, BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM, el.Z / UNIT_FT_TO_MM - targetLevel.Elevation);
                                importedCount++;
                            }
                        }
                    }

                    // Regenerate runs first so that the elements just created have up-to-date
                    // bounding boxes and geometry for the filters and joins below.
                    if (createdWalls.Count > 0)
                    {
                        doc.Regenerate();
                        
                        LogicalOrFilter joinFilter = new LogicalOrFilter(new List<ElementFilter>
                        {
                            new ElementCategoryFilter(BuiltInCategory.OST_StructuralFoundation),
                            new ElementCategoryFilter(BuiltInCategory.OST_StructuralColumns),
                            new ElementCategoryFilter(BuiltInCategory.OST_StructuralFraming),
                            new ElementCategoryFilter(BuiltInCategory.OST_Floors)
                        });

                        foreach (Wall wall in createdWalls)
                        {
                            // A bounding box with a null view is the model extent; a wall with
                            // none is left alone.
                            BoundingBoxXYZ bbWall = wall.get_BoundingBox(null);
                            if (bbWall == null) continue;

                            Outline outline = new Outline(bbWall.Min, bbWall.Max);
                            LogicalAndFilter andFilter = new LogicalAndFilter(new BoundingBoxIntersectsFilter(outline), joinFilter);
                            
                            // Candidates are non-type elements in the four structural and floor
                            // categories whose boxes overlap the wall's box, including ones
                            // already in the document.
                            IList<Element> intersecting = new FilteredElementCollector(doc)
                                .WherePasses(andFilter)
                                .WhereElementIsNotElementType()
                                .ToElements();
                            
                            // Starts at the wall top and only moves down to the lowest floor or
                            // beam bottom that lies inside the wall's span.
                            double unconnectedHeight = bbWall.Max.Z;

                            foreach (Element cutter in intersecting)
                            {
                                if (wall.Id == cutter.Id) continue;
                                
                                BuiltInCategory cat = (BuiltInCategory)cutter.Category.Id.Value;
                                if (cat == BuiltInCategory.OST_Floors || cat == BuiltInCategory.OST_StructuralFraming) 
                                {
                                    BoundingBoxXYZ bbCutter = cutter.get_BoundingBox(null);
                                    // A cutter counts only if its bottom is more than 1 ft above
                                    // the wall base, so a slab or footing at the wall's foot does
                                    // not shrink it.
                                    if (bbCutter != null && bbCutter.Min.Z > bbWall.Min.Z + 1.0 && bbCutter.Min.Z < unconnectedHeight)
                                    {
                                        unconnectedHeight = bbCutter.Min.Z;
                                    }
                                }

                                try
                                {
                                    // Already-joined pairs are not joined again; JoinGeometry
                                    // fails on a pair that is already joined.
                                    if (!JoinGeometryUtils.AreElementsJoined(doc, wall, cutter))
                                        JoinGeometryUtils.JoinGeometry(doc, wall, cutter);
                                    
                                    // If the wall is the cutting element the order is switched, so
                                    // the column, beam, floor or footing cuts the wall. Any
                                    // failure for this pair is ignored and the next one is tried.
                                    if (JoinGeometryUtils.IsCuttingElementInJoin(doc, wall, cutter))
                                        JoinGeometryUtils.SwitchJoinOrder(doc, wall, cutter);
                                }
                                catch {}
                            }

                            // Shrinks the wall to stop under the lowest beam or floor found: base
                            // 0 ft and a beam bottom at 9.19 ft (2800 mm) give a height of 9.19
                            // ft.
                            if (unconnectedHeight < bbWall.Max.Z)
                            {
                                double newHeight = unconnectedHeight - bbWall.Min.Z;
                                // Heights of 0.5 ft or less are not applied.
                                if (newHeight > 0.5) 
                                {
                                    wall.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM)?.Set(newHeight);
                                }
                            }
                        }
                    }

                    // Nothing is saved to the model before this commit; an exception earlier skips
                    // it, and disposal of the uncommitted transaction rolls back every level, grid
                    // and element.
                    t.Commit();
                    Autodesk.Revit.UI.TaskDialog.Show("Thành công (AutoJoin V3)", $"Đã tải {importedCount} cấu kiện Native BIM từ sxCAD!");
                }
                return Autodesk.Revit.UI.Result.Succeeded;
            }
            catch (Exception ex)
            {
                // Any exception, from file reading to geometry creation, ends up here and is shown
                // with its stack trace.
                Autodesk.Revit.UI.TaskDialog.Show("Lỗi Script", ex.Message + "\n" + ex.StackTrace);
                return Autodesk.Revit.UI.Result.Failed;
            }
        }

        /// <summary>
        /// Picks a base type per category. Columns and framing need a type with a b parameter and
        /// an h or d parameter; foundations prefer pad-like family names, then any family not named
        /// like a round or pile one; otherwise the first type of the category, or null if it has
        /// none.
        /// </summary>
        private FamilySymbol GetConcreteFamily(Document doc, BuiltInCategory cat)
        {
            FilteredElementCollector collector = new FilteredElementCollector(doc)
                .OfClass(typeof(FamilySymbol))
                .OfCategory(cat);

            if (cat == BuiltInCategory.OST_StructuralColumns || cat == BuiltInCategory.OST_StructuralFraming)
            {
                foreach (FamilySymbol sym in collector)
                {
                    // LookupParameter on a symbol sees type parameters, which are the ones
                    // GetOrDuplicateType later writes.
                    if (sym.LookupParameter("b") != null && (sym.LookupParameter("h") != null || sym.LookupParameter("d") != null))
                        return sym;
                }
            }
            else if (cat == BuiltInCategory.OST_StructuralFoundation)
            {
                // Names are lowered before matching, so the English and Vietnamese keywords match
                // in any case.
                var pad = collector.Cast<FamilySymbol>().FirstOrDefault(f => {
                    string n = f.Family.Name.ToLower();
                    return n.Contains("rectangular") || n.Contains("chữ nhật") || n.Contains("isolated") || n.Contains("đơn");
                });
                if (pad != null) return pad;

                // Fallback that excludes round, pile and cylinder families by name.
                var anyNonPile = collector.Cast<FamilySymbol>().FirstOrDefault(f => {
                    string n = f.Family.Name.ToLower();
                    return !n.Contains("round") && !n.Contains("tròn") && !n.Contains("pile") && !n.Contains("cọc") && !n.Contains("cylinder");
                });
                if (anyNonPile != null) return anyNonPile;
            }

            // Also reached by columns and framing when no type has the wanted parameters.
            return collector.FirstOrDefault() as FamilySymbol;
        }

        /// <summary>
        /// Returns a type of the base family named typeName, creating it if absent. B, H and L are
        /// millimetres; L &gt; 0 marks a footing.
        /// </summary>
        private FamilySymbol GetOrDuplicateType(Document doc, FamilySymbol baseSymbol, string typeName, double B, double H, double L = 0)
        {
            // Only types of the base symbol's family are searched. A found type is returned
            // without its parameters being set again.
            foreach (ElementId id in baseSymbol.Family.GetFamilySymbolIds())
            {
                FamilySymbol sym = doc.GetElement(id) as FamilySymbol;
                if (sym.Name == typeName) return sym;
            }

            // Duplicate copies the base type's values, so any parameter not written below keeps
            // the base type's value.
            FamilySymbol newType = baseSymbol.Duplicate(typeName) as FamilySymbol;

            // The section depth H is written to h or d, whichever the family has.
            SetParameter(newType, "b", B / 304.8);
            if (CheckParameter(newType, "h")) SetParameter(newType, "h", H / 304.8);
            if (CheckParameter(newType, "d")) SetParameter(newType, "d", H / 304.8);

            // Footings first try the usual foundation parameter names, then the short ones, so B,
            // L and H land on whichever the family defines.
            if (L > 0)
            {
                if (CheckParameter(newType, "Width")) SetParameter(newType, "Width", B / 304.8);
                else if (CheckParameter(newType, "b")) SetParameter(newType, "b", B / 304.8);

                if (CheckParameter(newType, "Length")) SetParameter(newType, "Length", L / 304.8);
                else if (CheckParameter(newType, "l")) SetParameter(newType, "l", L / 304.8);

                if (CheckParameter(newType, "Foundation Thickness")) SetParameter(newType, "Foundation Thickness", H / 304.8);
                else if (CheckParameter(newType, "Thickness")) SetParameter(newType, "Thickness", H / 304.8);
                else if (CheckParameter(newType, "h")) SetParameter(newType, "h", H / 304.8);
            }

            // A type must be active before instances of it are placed, and a freshly duplicated
            // type may not be.
            if (!newType.IsActive) newType.Activate();
            return newType;
        }

        /// <summary>
        /// Returns a floor type whose name gives the thickness in millimetres, duplicating a base
        /// of the wanted foundation-or-not kind and setting its core layer width.
        /// </summary>
        private FloorType GetOrDuplicateFloorType(Document doc, double thicknessFeet, bool isFoundation)
        {
            IEnumerable<FloorType> floorTypes = new FilteredElementCollector(doc).OfClass(typeof(FloorType)).Cast<FloorType>();
            // If no type of the requested kind exists the first floor type is used; First throws
            // when the document has no floor types.
            FloorType baseType = floorTypes.FirstOrDefault(f => f.IsFoundationSlab == isFoundation);
            if (baseType == null) baseType = floorTypes.First();

            // The name rounds back to millimetres, e.g. 0.4921 ft × 304.8 gives 150.
            string typeName = (isFoundation ? "Bản Móng Dày " : "Sàn Dày ") + Math.Round(thicknessFeet * 304.8).ToString();
            // The name check covers every floor type, of either kind.
            foreach (FloorType ft in floorTypes) if (ft.Name == typeName) return ft;

            FloorType newType = baseType.Duplicate(typeName) as FloorType;
            CompoundStructure cs = newType.GetCompoundStructure();
            if (cs != null)
            {
                // Only the first core layer is resized to the full thickness, so the total
                // includes any non-core layers as well.
                int coreIdx = cs.GetFirstCoreLayerIndex();
                cs.SetLayerWidth(coreIdx, thicknessFeet);
                newType.SetCompoundStructure(cs);
            }
            return newType;
        }

        /// <summary>
        /// The element's Points, in millimetres, as a closed loop at its Z.
        /// </summary>
        private static CurveLoop PolygonLoop(ElementData el)
        {
            // The loop always closes: the last point connects back to the first.
            CurveLoop boundarySim = new CurveLoop();
            for (int i = 0; i < el.Points.Count; i++)
            {
                double p1x = el.Points[i].X / UNIT_FT_TO_MM;
                double p1y = el.Points[i].Y / UNIT_FT_TO_MM;
                // The modulo wraps the final index to 0, so four points give four edges.
                int nextIdx = (i + 1) % el.Points.Count;
                double p2x = el.Points[nextIdx].X / UNIT_FT_TO_MM;
                double p2y = el.Points[nextIdx].Y / UNIT_FT_TO_MM;
                XYZ pt1 = new XYZ(p1x, p1y, el.Z / UNIT_FT_TO_MM);
                XYZ pt2 = new XYZ(p2x, p2y, el.Z / UNIT_FT_TO_MM);
                // Edges shorter than 0.01 ft (about 3 mm) are skipped, so an outline repeating its
                // first point at the end gives no zero-length edge.
                if (pt1.DistanceTo(pt2) > 0.01) boundarySim.Append(Line.CreateBound(pt1, pt2));
            }
            return boundarySim;
        }

        /// <summary>
        /// Nearest mapped file level to targetZ, both in millimetres. With no levels from the file,
        /// the document's first level is returned.
        /// </summary>
        private static Level GetClosestLevel(double targetZ, ref Dictionary<double, Level> mapLevels, ref List<Level> existingLevels)
        {
            if (mapLevels.Count == 0) return existingLevels.First();
            // OrderBy is stable, so for equal distances the level mapped first wins.
            return mapLevels.OrderBy(kv => Math.Abs(kv.Key - targetZ)).First().Value;
        }

        private bool CheckParameter(Element elem, string name) { return elem.LookupParameter(name) != null; }
        /// <summary>
        /// The three SetParameter overloads do nothing when the parameter is missing or read-only,
        /// so absent family parameters are skipped without error.
        /// </summary>
        private void SetParameter(Element elem, string name, double val)
        {
            Parameter p = elem.LookupParameter(name);
            if (p != null && !p.IsReadOnly) p.Set(val);
        }
        private void SetParameter(Element elem, BuiltInParameter bip, double val)
        {
            Parameter p = elem.get_Parameter(bip);
            if (p != null && !p.IsReadOnly) p.Set(val);
        }
        private void SetParameter(Element elem, BuiltInParameter bip, ElementId val)
        {
            Parameter p = elem.get_Parameter(bip);
            if (p != null && !p.IsReadOnly) p.Set(val);
        }
    }
}
