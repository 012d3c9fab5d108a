using System;

namespace lorlaVik
{
    /// <summary>
    /// A plain 2D vector for the segment-crossing sums of Intersect2dExtension and VectorLine.
    /// </summary>
    public struct Vector
    {
        public double X;
        public double Y;
        public Vector(double x, double y) { X = x; Y = y; }
        public static Vector operator +(Vector a, Vector b) => new Vector(a.X + b.X, a.Y + b.Y);
        public static Vector operator -(Vector a, Vector b) => new Vector(a.X - b.X, a.Y - b.Y);
        /// <summary>The dot product.</summary>
        public static double operator *(Vector a, Vector b) => a.X * b.X + a.Y * b.Y;
        public static Vector operator *(double k, Vector a) => new Vector(k * a.X, k * a.Y);
        /// <summary>The z part of the cross product: positive when b turns left of a.</summary>
        public double Cross(Vector b) => X * b.Y - Y * b.X;
    }
    public static class VectorExtensions
    {
        public static bool IsZero(this double d, double epsilon = 1e-10) => Math.Abs(d) < epsilon;
    }
}
