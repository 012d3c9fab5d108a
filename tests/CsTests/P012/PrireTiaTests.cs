using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using GalleRia;
using PrireTia;
using Xunit;

namespace CsTests.P012
{
    /// <summary>
    /// 012's jobs on the stand-in's active drawing. Only code free of WPF types loads under Mono:
    /// PrireTia's commands, panels and item classes (ItemBase, NamedLine) hold WPF types, so their
    /// jobs are not run here; GalleRia's commands and the grid check are.
    /// </summary>
    [Collection("AutoCAD stand-in")]
    public class PrireTiaTests
    {
        static Database Db => Application.DocumentManager.MdiActiveDocument.Database;

        static ObjectId Add(Entity e)
        {
            using (var tr = Db.TransactionManager.StartTransaction())
            {
                var ms = (BlockTableRecord)tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite);
                var id = ms.AppendEntity(e);
                tr.AddNewlyCreatedDBObject(e, true);
                tr.Commit();
                return id;
            }
        }

        static List<T> ModelSpace<T>(Transaction tr) where T : DBObject =>
            ((BlockTableRecord)tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForRead))
                .Cast<ObjectId>().Select(x => tr.GetObject(x, OpenMode.ForRead)).OfType<T>().ToList();

        [Fact]
        public void Pl2mlPutsAW200WallOnEachPolylineAndGreysItOut()
        {
            var pl = new Polyline();
            pl.AddVertexAt(0, new Point2d(20000, 0), 0, 0, 0);
            pl.AddVertexAt(1, new Point2d(25000, 0), 0, 0, 0);
            pl.AddVertexAt(2, new Point2d(25000, 3000), 0, 0, 0);
            Add(pl);
            AcStandIn.Host.AddAnswers(new[] { "window 19990,-10 25010,3010" });

            GalleRia.MyCommands.AddMline();

            using (var tr = Db.TransactionManager.StartTransaction())
            {
                var wall = ModelSpace<Mline>(tr).Single(x => x.NumberOfVertices == 3 && x.VertexAt(0) == new Point3d(20000, 0, 0));
                Assert.Equal(new Point3d(25000, 3000, 0), wall.VertexAt(2));
                Assert.Equal("W200", ((MlineStyle)tr.GetObject(wall.Style, OpenMode.ForRead)).Name);
            }
            Assert.Equal(251, pl.ColorIndex);
        }

        [Fact]
        public void Pl2mlOverAnExistingWallSkipsTheWallAndConvertsThePolyline()
        {
            var pl = new Polyline();
            pl.AddVertexAt(0, new Point2d(40000, 0), 0, 0, 0);
            pl.AddVertexAt(1, new Point2d(45000, 0), 0, 0, 0);
            Add(pl);
            AcStandIn.Host.AddAnswers(new[] { "window 39990,-200 45010,200", "window 39990,-200 45010,200" });

            GalleRia.MyCommands.AddMline();
            GalleRia.MyCommands.AddMline();

            using (var tr = Db.TransactionManager.StartTransaction())
                Assert.Equal(2, ModelSpace<Mline>(tr).Count(x => x.VertexAt(0) == new Point3d(40000, 0, 0)));
        }

        [Fact]
        public void EditBlockAttSetsTheTagOnEveryReferenceOfTheBlock()
        {
            foreach (var l in new[] { "block P012TAG 0,0", "attdef NO 0,0 250 A", "endblock", "insert P012TAG 0,0 NO=A1", "insert P012TAG 5000,0 NO=A2" })
                AcStandIn.Host.AddDrawingLine(Db, l);
            AcStandIn.Host.AddAnswers(new[] { "P012TAG", "NO", "B 7" });

            new GalleRia.MyCommands().EditBlockAtt();

            using (var tr = Db.TransactionManager.StartTransaction())
            {
                var values = ModelSpace<BlockReference>(tr).Where(x => x.Name == "P012TAG")
                    .SelectMany(x => x.AttributeCollection.Cast<ObjectId>().Select(a => ((AttributeReference)tr.GetObject(a, OpenMode.ForRead)).TextString)).ToList();
                Assert.Equal(new[] { "B 7", "B 7" }, values);
            }
        }

        [Fact]
        public void Ts4PlacesTheNamedBlockWhereAndHowTheUserDragsIt()
        {
            foreach (var l in new[] { "block P012DOOR 0,0", "line 0,0 900,0", "endblock" })
                AcStandIn.Host.AddDrawingLine(Db, l);
            AcStandIn.Host.AddAnswers(new[] { "P012DOOR", "2000,1000", "90" });

            new GalleRia.MyCommands().Insertblock();

            using (var tr = Db.TransactionManager.StartTransaction())
            {
                var door = ModelSpace<BlockReference>(tr).Single(x => x.Name == "P012DOOR");
                Assert.Equal(new Point3d(2000, 1000, 0), door.Position);
                Assert.Equal(System.Math.PI / 2, door.Rotation, 6);
            }
        }

        [Fact]
        public void IBCopiesTheBlockDefinitionsOfAnotherDrawing()
        {
            var lib = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "p012lib.dwg");
            System.IO.File.WriteAllLines(lib, new[] { "block P012WIN 0,0", "line 0,0 1200,0", "endblock" });
            AcStandIn.Host.AddAnswers(new[] { lib });

            new GalleRia.MyCommands().ImportBlocks();

            using (var tr = Db.TransactionManager.StartTransaction())
                Assert.True(((BlockTable)tr.GetObject(Db.BlockTableId, OpenMode.ForRead)).Has("P012WIN"));
        }

        [Fact]
        public void OffAxisLineIsMovedOntoItsParallelGrid()
        {
            var grids = new List<Line> { new Line(Point3d.Origin, new Point3d(10000, 0, 0)) };
            var skew = new Line(new Point3d(1000, 1, 0), new Point3d(5000, 2, 0));

            var moved = new List<Curve> { skew }.CheckByGrids(grids, true);

            Assert.Single(moved);
            Assert.Equal(skew.StartPoint.Y, skew.EndPoint.Y, 6);
        }

        [Fact]
        public void LineSkewedBeyondTheToleranceIsLeftAsDrawn()
        {
            var grids = new List<Line> { new Line(Point3d.Origin, new Point3d(10000, 0, 0)) };
            var skew = new Line(new Point3d(1000, 1.2, 0), new Point3d(5000, 6, 0));

            Assert.Empty(new List<Curve> { skew }.CheckByGrids(grids, true));
            Assert.Equal(new Point3d(5000, 6, 0), skew.EndPoint);
        }

        [Fact]
        public void RotateByAxisPutsTheBasePointAtTheOriginAndTheAxisAlongX()
        {
            AcStandIn.Host.AddAnswers(new[] { "1000,1000", "2000,2000" });
            Point3d p1 = Point3d.Origin, p2 = Point3d.Origin;

            var m = Application.DocumentManager.MdiActiveDocument.Editor.RotateByAxis(ref p1, ref p2);

            Assert.True(p1.TransformBy(m).IsEqualTo(Point3d.Origin, new Tolerance(1e-6, 1e-6)));
            Assert.True(p2.TransformBy(m).IsEqualTo(new Point3d(System.Math.Sqrt(2e6), 0, 0), new Tolerance(1e-6, 1e-6)));
        }

        [Fact]
        public void TryingToConnectACurveWithANeighbourAtItsEndReturns()
        {
            var a = new Line(Point3d.Origin, new Point3d(1000, 0, 0));
            var b = new Line(new Point3d(1005, 0, 0), new Point3d(2000, 0, 0));
            var cpts = new Dictionary<Curve, Point3dCollection>
            {
                [a] = new Point3dCollection { a.StartPoint, a.EndPoint },
                [b] = new Point3dCollection { b.StartPoint, b.EndPoint },
            };

            var run = System.Threading.Tasks.Task.Run(() => a.TryToConnect(cpts, 10));

            Assert.True(run.Wait(5000));
        }
    }
}
