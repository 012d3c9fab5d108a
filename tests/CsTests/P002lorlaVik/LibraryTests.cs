using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad;
using Xunit;
using Assert = Xunit.Assert;

namespace CsTests.P002lorlaVik
{
    /// <summary>The lorlaVik library's helpers that no job of 002 reaches below its palettes.</summary>
    public class LibraryTests
    {
        [Fact]
        public void OfTwoPointsOnOneVerticalTheUpperIsUpperLeft()
        {
            var low = new Point3d(100, 0, 0); var high = new Point3d(100, 500, 0);

            Assert.Equal(high, low.GetUpperLeft(high));
            Assert.Equal(low, low.GetLowerRight(high));
            Assert.Equal(new Point3d(0, 0, 0), high.GetUpperLeft(new Point3d(0, 0, 0)));
        }

        [Fact]
        public void ExtentsAreMovedByTheGivenMatrices()
        {
            var move = Matrix3d.Displacement(new Vector3d(1000, 0, 0));
            var a = new Extents3d(new Point3d(0, 0, 0), new Point3d(10, 10, 0));
            var b = a;

            a.Transforms(move, move);
            b.Transforms(new List<Matrix3d> { move });

            Assert.Equal(new Point3d(2000, 0, 0), a.MinPoint);
            Assert.Equal(new Point3d(1010, 10, 0), b.MaxPoint);
        }

        [Fact]
        public void EntitiesAreKeptByTypeAndPredicate()
        {
            var ents = new List<Entity> { new Line(new Point3d(0, 0, 0), new Point3d(500, 0, 0)),
                new Circle(new Point3d(0, 0, 0), Vector3d.ZAxis, 2000), new Line(new Point3d(0, 0, 0), new Point3d(3000, 0, 0)) };

            Assert.Equal(3000, Assert.Single(ents.Where<Line>(x => x.Length > 1000)).Length);
        }

        [Fact]
        public void ASquareIsSplitInTwoHalvesByALineAcrossIt()
        {
            var square = new[] { new Point3d(0, 0, 0), new Point3d(10, 0, 0), new Point3d(10, 10, 0), new Point3d(0, 10, 0) }.FromVertexs(true);

            var halves = Curves.SplitCurveByCurve(square, new Line(new Point3d(5, -1, 0), new Point3d(5, 30, 0)));

            Assert.Equal(new[] { 50.0, 50.0 }, halves.Cast<Curve>().Select(x => Math.Round(x.Area, 6)));
        }

        [Fact]
        public void SkippingOneIdGivesTheOthersAndLeavesTheCollection()
        {
            var db = new Database();
            ObjectId a = db.BlockTableId, b = db.LayerTableId;
            var ids = new ObjectIdCollection(new[] { a, b });

            Assert.Equal(new[] { b }, ids.Skip(a).ToArray());
            Assert.Equal(new[] { a, b }, ids.ToArray());
        }
    }
}
