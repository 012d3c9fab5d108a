/*
 * Extension methods on double for tolerance comparisons, rounding to steps, angle conversion and
 * degree formatting. The tolerance checks Any, Eqs and the sequence overload all reduce to the
 * scalar Eq test, while IsZero uses its own fixed Epsilon. No method keeps state.
 */
namespace lorlaVik
{
    using System;
    using System.Collections.Generic;
    using System.Linq;

    public static class DoubleExtensions
    {
        private const double Epsilon = 1E-10;

        /// <summary>
        /// The last argument is the tolerance and the earlier ones are the candidates; with a
        /// single argument or none there are no candidates, so the result is false.
        /// </summary>
        public static bool Any(this double a, params object[] ds)
        {
            return 
                ds.Take(ds.Length - 1)
                .Any(x => Eq(Maths.CDouble(x, 0d),a,Maths.CDouble(ds.Last(), 0d)));
        }

        /// <summary>
        /// Subtracts the nearest multiple of b rather than the one below, so the result can be
        /// negative: 8.Remain(3) rounds 2.67 to 3 and returns 8 − 9 = −1.
        /// </summary>
        public static double Remain(this double a, double b)
        {
            return a - (b * Math.Round(a / b));
        }

        public static bool IsZero(this double d)
        {
            return (Math.Abs(d) < Epsilon);
        }

        public static bool HasValue(this double value)
        {
            return(!Double.IsNaN(value) && !Double.IsInfinity(value));
        }

        public static double ToDegree(this double radian) => radian * 180/Math.PI;

        public static double ToRadian(this double degree) => degree * Math.PI/180;

        /// <summary>
        /// Splits off the fraction for minutes and seconds, both truncated: 12.5125 gives 30.75
        /// minutes, then 45 seconds, then "12.3045".
        /// </summary>
        public static string ToDegMinSec(this double decimal_degrees)
        {
                double num = (decimal_degrees - Math.Floor(decimal_degrees)) * 60.0;
                double num2 = (num - Math.Floor(num)) * 60;
                num = Math.Floor(num);
                num2 = Math.Floor(num2);
                return Math.Floor(decimal_degrees) + "." + string.Format("{0:0000}", num * 100.0 + num2);
        }

        /// <summary>
        /// Rounds to the nearest multiple of n, so 17 by 5 gives 3.4, then 3, then 15; an n of zero
        /// returns d unchanged.
        /// </summary>
        public static double RoundByNumber(this double d, double n = 1)
        {
            return 
                    (n == 0 ? d :
                    (Math.Round(d / n, 0) * n));
        }

        /// <summary>
        /// An n of zero falls back to a plain floor instead of dividing by zero.
        /// </summary>
        public static double RoundDown(this double d, double n = 1)
        {
            return
                    (n == 0 ? Math.Floor(d) :
                    (Math.Floor(d / n) * n));
        }

        public static double RoundUp(this double d, double n = 1)
        {
            return
                    (n == 0 ? Math.Ceiling(d) :
                    (Math.Ceiling(d / n) * n));
        }

        public static double Sqr(this double d)
        {
            return (d * d);
        }

        public static double Floor(this double d)
        {
            return Math.Floor(d);
        }

        public static double Ceiling(this double d)
        {
            return Math.Ceiling(d);
        }

        public static double Abs(this double d) => Math.Abs(d);

        public static double Abs(this int d)
        {
            return Math.Abs(d);
        }

        /// <summary>
        /// A negative i rounds to tens or hundreds: with i = −2, 1234 scales to 12.34, rounds to 12
        /// and returns 1200.
        /// </summary>
        public static double Round(this double d, int i)
        {
            return i >= 0 ? Math.Round(d, i) : Round(d * Math.Pow(10, i), 0) / Math.Pow(10, i);
        }

        public static string Simple(this double d, int i)
        {
            return Math.Round(d, i).ToString();
        }
        /// <summary>
        /// Both bounds are strict, so values exactly epxilon apart are not equal.
        /// </summary>
        public static bool Eq(this double a, double value, double epxilon = 0.1)
        {
            return (a > (value - epxilon)) && (a < (value + epxilon));
        }

        public static bool Eqs(this double a, double epxilon, params double[] ds)
        {
            return ds.Any(x => Eq(x,a,epxilon));
        }

        /// <summary>
        /// Two empty sequences, or sequences of different lengths, compare as false.
        /// </summary>
        public static bool Eq(this IEnumerable<double> a, IEnumerable<double> value, double epxilon = 0.1)
        {
            if (a.Any() && value.Any() && a.Count() == value.Count())
            {
                for ( int i = 0; i < a.Count(); i++)
                {
                    if (!Eq(a.ElementAt(i), value.ElementAt(i), epxilon)) return false;
                }
                return true;
            }
            else
                return false;
        }

        /// <summary>
        /// 3048 input units give exactly one.
        /// </summary>
        public static double ToFoot(this double d) => d * 0.1 / 304.8;
    }
}
