using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text.Json;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using lanroRia;
using Xunit;
using Runner = RevitRunner.Program;

namespace CsTests.P017
{
    /// <summary>
    /// The add-in's three buttons run as Revit runs them: the runner reads lanroRia.addin, calls App.OnStartup and
    /// clicks a button by its ribbon name on a new project; dialog answers are the lines of standard input.
    /// </summary>
    public class LanroRiaTests
    {
        const double MM = 304.8;
        const string Import = "cmdImportDirect2DbxCAD", Quantities = "cmdExportQuantities", Viewer = "cmdExportViewer";
        static readonly string Dir = Path.GetDirectoryName(typeof(App).Assembly.Location);

        /// <summary>The example model in the shape vallaVan's ExportToRevit writes (stubs/Revit/examples).</summary>
        static string Example
        {
            get
            {
                for (var d = new DirectoryInfo(Dir); d != null; d = d.Parent)
                {
                    string p = Path.Combine(d.FullName, "stubs", "Revit", "examples", "KHUNG_BTCT_3D_Revit.srvt");
                    if (File.Exists(p)) return p;
                }
                throw new FileNotFoundException("KHUNG_BTCT_3D_Revit.srvt");
            }
        }

        /// <summary>The buttons' results, space-separated.</summary>
        static string Run(Document doc, string answers, params string[] buttons)
        {
            return string.Join(" ", Runner.Run(doc, Path.Combine(Dir, "lanroRia.addin"), new StringReader(answers), buttons));
        }

        static string Temp(string ext) => Path.Combine(Path.GetTempPath(), "p017_" + Guid.NewGuid().ToString("N") + ext);

        static string SrvtFile(string json)
        {
            string path = Temp(".srvt");
            File.WriteAllText(path, json);
            return path;
        }

        static List<T> All<T>(Document doc) where T : Element => new FilteredElementCollector(doc).OfClass(typeof(T)).Cast<T>().ToList();

        static List<FamilyInstance> Instances(Document doc, BuiltInCategory c) =>
            new FilteredElementCollector(doc).OfCategory(c).WhereElementIsNotElementType().OfType<FamilyInstance>().ToList();

        static double Volume(Element e) => ((Solid)e.get_Geometry(new Options()).First()).Volume * Math.Pow(MM / 1000, 3);

        [Fact]
        public void Import_ExporterModel_BuildsLevelsGridsColumnsBeamsAndSlabs()
        {
            var doc = Runner.NewProject();
            Assert.Equal("Succeeded", Run(doc, Example + "\n", Import));

            // "Tầng 1" at 0 reuses the template's Level 1; the other two levels are new, each with a plan view.
            Assert.Equal(new[] { "Level 1:0", "Tầng 2:3600", "Mái:6900" }, All<Level>(doc).Select(l => l.Name + ":" + Math.Round(l.Elevation * MM)));
            Assert.Equal(new[] { "MBKC - Tầng 2", "MBKC - Mái" }, All<ViewPlan>(doc).Select(v => v.Name));
            Assert.Equal(new[] { "A", "B", "1", "2" }, All<Grid>(doc).Select(g => g.Name));

            var columns = Instances(doc, BuiltInCategory.OST_StructuralColumns);
            Assert.Equal(8, columns.Count);
            Assert.Equal(4, columns.Count(c => c.Name == "Cột 300x400"));
            var upper = columns.First(c => c.Name == "Cột 300x300");
            Assert.Equal(3300, upper.get_Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).AsDouble() * MM, 6);
            Assert.Equal(3600, upper.get_BoundingBox(null).Min.Z * MM, 6);

            var beams = Instances(doc, BuiltInCategory.OST_StructuralFraming);
            Assert.Equal(8, beams.Count);
            Assert.All(beams, b => Assert.Equal("Dầm 220x500", b.Name));

            // Slabs come from their outline Points: the roof slab is a pentagon of 23.625 m² and 100 mm.
            var floors = All<Floor>(doc);
            Assert.Equal(new[] { "Sàn Dày 120", "Sàn Dày 100" }, floors.Select(f => f.Name));
            Assert.Equal(2.3625, Volume(floors[1]), 6);
            Assert.Equal(6900, floors[1].get_BoundingBox(null).Max.Z * MM, 6);
        }

        [Fact]
        public void ExportQuantities_AfterImport_WritesEspTableWithFormworkAndConcrete()
        {
            var doc = Runner.NewProject();
            string esp = Temp(".esp");
            Assert.Equal("Succeeded Succeeded", Run(doc, $"{Example}\n1\n*\n{esp}\n", Import, Quantities));

            var dt = new DataTable();
            dt.ReadXml(esp);
            Assert.Equal("KhoiLuong", dt.TableName);
            var totals = dt.Rows.Cast<DataRow>().Where(r => r["MaHieu"].ToString().StartsWith("AF."))
                           .ToDictionary(r => r["MaHieu"].ToString(), r => r["Cong"].ToString());
            // Columns: 4*2*(0.3+0.4)*3.6 + 4*2*(0.3+0.3)*3.3.
            Assert.Equal("36", totals["AF.81132"]);
            Assert.Equal("2.916", totals["AF.12213"]);
            // Beams lose the two 0.3 m columns they frame into (5.4 and 3.9 m), sides at 0.5 less their level's slab:
            // 0.12 on Tầng 2, 0.1 on Mái. Each slab is billed at its own thickness: 27*0.12 + 23.62*0.1.
            Assert.Equal("37.2", totals["AF.81141"]);
            Assert.Equal("3.1918", totals["AF.12313"]);
            Assert.Equal("50.62", totals["AF.81151"]);
            Assert.Equal("5.602", totals["AF.12413"]);
        }

        [Fact]
        public void ExportQuantities_BetaDeclined_WritesNothing()
        {
            var doc = Runner.NewProject();
            string esp = Temp(".esp");
            Assert.Equal("Succeeded Cancelled", Run(doc, $"{Example}\n2\n*\n{esp}\n", Import, Quantities));
            Assert.False(File.Exists(esp));
        }

        [Fact]
        public void ExportViewer_AfterImport_WritesPhasesInConstructionOrder()
        {
            var doc = Runner.NewProject();
            string html = Temp(".html");
            Assert.Equal("Succeeded Succeeded", Run(doc, $"{Example}\n{html}\n", Import, Viewer));

            string page = File.ReadAllText(html);
            const string start = "const RAW_PHASES = ";
            int i = page.IndexOf(start) + start.Length;
            var phases = JsonDocument.Parse(page.Substring(i, page.IndexOf(";\n", i) - i)).RootElement.EnumerateArray().ToList();
            Assert.Equal(new[] { "Level 1 column", "Tầng 2 column", "Tầng 2 beam", "Tầng 2 floor", "Mái beam", "Mái floor" },
                phases.Select(p => p.GetProperty("level").GetString() + " " + p.GetProperty("type").GetString()));
            Assert.Equal(18, phases.Sum(p => p.GetProperty("count").GetInt32()));

            // Metres with the height on the viewer's Y axis: the roof beams reach 6.9 m.
            var roofBeam = phases[4].GetProperty("meshes")[0];
            var v = roofBeam.GetProperty("v").EnumerateArray().Select(x => x.GetDouble()).ToList();
            Assert.Equal(6.9, Enumerable.Range(0, v.Count / 3).Max(k => v[3 * k + 1]), 6);
            Assert.Equal(0.66, roofBeam.GetProperty("vol").GetDouble(), 6);
        }

        [Fact]
        public void Import_SlabWithoutPointsOrSize_RollsBackTheWholeImport()
        {
            var doc = Runner.NewProject();
            string srvt = SrvtFile(@"{""Levels"":[{""Name"":""T2"",""Z"":3000}],""Elements"":[
                {""Type"":""Column"",""Name"":""C1"",""B"":300,""H"":300,""X"":0,""Y"":0,""Z"":0,""Z_Length"":3000},
                {""Type"":""Slab"",""Name"":""S1"",""Thickness"":120,""X"":0,""Y"":0,""Z"":3000}]}");
            Assert.Equal("Failed", Run(doc, srvt + "\n", Import));
            Assert.Single(All<Level>(doc));
            Assert.Empty(Instances(doc, BuiltInCategory.OST_StructuralColumns));
            Assert.Empty(All<Floor>(doc));
        }

        [Fact]
        public void Import_WallsAndFootings_WallYieldsAndStopsUnderBeam()
        {
            var doc = Runner.NewProject();
            string srvt = SrvtFile(@"{""Levels"":[{""Name"":""T1"",""Z"":0},{""Name"":""T2"",""Z"":3000}],""Elements"":[
                {""Type"":""Column"",""B"":300,""H"":300,""X"":0,""Y"":0,""Z"":0,""Z_Length"":3000},
                {""Type"":""Beam"",""B"":200,""H"":400,""X1"":0,""Y1"":0,""X2"":4000,""Y2"":0,""Z"":3000},
                {""Type"":""Wall"",""X1"":0,""Y1"":0,""X2"":4000,""Y2"":0,""Z"":0,""Height"":3000},
                {""Type"":""Footing"",""B"":1500,""L"":1200,""H"":500,""X"":0,""Y"":0,""Z"":-500},
                {""Type"":""Footing"",""H"":400,""Z"":-400,""Points"":[{""X"":3000,""Y"":-1000},{""X"":5000,""Y"":-1000},{""X"":5000,""Y"":1000},{""X"":3000,""Y"":1000}]}]}");
            Assert.Equal("Succeeded", Run(doc, srvt + "\n", Import));

            var wall = All<Wall>(doc).Single();
            Assert.Equal(2600, wall.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() * MM, 6);
            var column = Instances(doc, BuiltInCategory.OST_StructuralColumns).Single();
            var beam = Instances(doc, BuiltInCategory.OST_StructuralFraming).Single();
            Assert.True(JoinGeometryUtils.IsCuttingElementInJoin(doc, column, wall));
            Assert.True(JoinGeometryUtils.IsCuttingElementInJoin(doc, beam, wall));

            // A footing with an outline becomes a foundation slab; one without is a pad of its B x L x H type.
            Assert.Equal("Móng 1500x1200x500", Instances(doc, BuiltInCategory.OST_StructuralFoundation).Single().Name);
            var slab = All<Floor>(doc).Single();
            Assert.Equal("Bản Móng Dày 400", slab.Name);
            Assert.Equal(1.6, Volume(slab), 6);
        }

        [Fact]
        public void ElementJson_ReadsTolerantlyButRejectsWrongNumbers()
        {
            var data = JsonSerializer.Deserialize<BimData>(@"{""Elements"":[{""Type"":""Footing"",""Name"":null,""B"":1200,
                ""Points"":[{""X"":1,""Y"":2},5,{""X"":3}],""TaperParams"":{""B1"":100,""Hd"":50},""Unknown"":true}]}");
            var el = data.Elements.Single();
            Assert.Equal("Footing", el.Type);
            Assert.Null(el.Name);
            Assert.Equal(1200, el.B);
            Assert.Equal(0, el.H);
            Assert.Equal(new[] { "1,2", "3,0" }, el.Points.Select(p => p.X + "," + p.Y));
            Assert.Equal(100, el.TaperParams.B1);
            Assert.Equal(50, el.TaperParams.Hd);
            Assert.Null(data.Levels);

            Assert.ThrowsAny<Exception>(() => JsonSerializer.Deserialize<BimData>(@"{""Elements"":[{""Type"":""Beam"",""B"":""220""}]}"));
        }
    }
}
