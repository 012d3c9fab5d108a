/*
 * Static helpers used across the add-in: angle constants, random numbers and strings, lenient
 * conversions that fall back to a default instead of failing, letter and Roman-numeral formatting,
 * range tests, swaps for AutoCAD collections, and routines that advance the number or code at the
 * end of a label. A single shared Random instance backs every random helper. Decimal1 and the
 * double Increase read only the digits at the very end of the text, while the int Increase first
 * skips trailing non-digits to find the last run of digits.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using NetTopologySuite.Geometries;
using System;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik
{
    public static class Maths
    {
        /// <summary>
        /// Angles in radians: Pi05 is π/2, Pi45 π/4, Pi135 3π/4, Pi15 3π/2 and Pi2 2π; the float
        /// literals 2f and 4f are promoted to double, so these results stay exact.
        /// </summary>
        public const double Pi = 3.141592653589793;
        public const double Pi05 = Pi / 2f;
        public const double Pi45 = Pi / 4f;
        public const double Pi135 = 2.356194490192345;
        public const double Pi15 = 4.71238898038469;
        public const double Pi2 = Pi * 2f;

        /// <summary>
        /// One generator shared by Random, GetRandomNumber and RandomString, so quick successive
        /// calls draw from one sequence instead of reseeding.
        /// </summary>
        private static readonly Random random = new Random();
        /// <summary>
        /// Generates a random double precision number between minNumber and
        /// maxNumber
        /// </summary>
        /// <param name="minNumber">Minimum value</param>
        /// <param name="maxNumber">Maximum value</param>
        /// <returns>The random double precision number between min and maximum.</returns>
        public static double Random(double minNumber, double maxNumber)
        {

            // NextDouble is in [0, 1), so the result is in [minNumber, maxNumber); with 2 and 5
            // and a draw of 0.5 it is 3.5.
            return random.NextDouble() * (maxNumber - minNumber) + minNumber;
        }
        public static double PI(double scale = 0.5)
        {
            return scale * Pi;
        }
        public static string Toabc(int number)
        {
            // Adding 96 maps 1 to 'a' and 26 to 'z' in ASCII.
            char c = (char)(number + 96);
            return c.ToString();
        }
        public static string ToABC(this int number, bool isCaps = true)
        {
            // Starts from 'A' (65) or 'a' (97) and offsets by number - 1, so 3 gives "C" or "c".
            int isupper = isCaps ? 65 : 97;
            return ((char)(isupper + (number - 1))).ToString();
        }
        public static string ToRoman(this int number)
        {
            // Accepts 0 to 3999; 0 returns an empty string, which is also where each recursion
            // stops.
            if (number < 0 || number > 3999) throw new ArgumentOutOfRangeException("insert value betwheen 1 and 3999");
            if (number < 1) return string.Empty;
            // Greedy subtraction from the largest value, subtractive pairs included: 1994 gives M
            // + ToRoman(994), then CM, XC and IV, for "MCMXCIV".
            if (number >= 1000) return "M" + ToRoman(number - 1000);
            if (number >= 900) return "CM" + ToRoman(number - 900);
            if (number >= 500) return "D" + ToRoman(number - 500);
            if (number >= 400) return "CD" + ToRoman(number - 400);
            if (number >= 100) return "C" + ToRoman(number - 100);
            if (number >= 90) return "XC" + ToRoman(number - 90);
            if (number >= 50) return "L" + ToRoman(number - 50);
            if (number >= 40) return "XL" + ToRoman(number - 40);
            if (number >= 10) return "X" + ToRoman(number - 10);
            if (number >= 9) return "IX" + ToRoman(number - 9);
            if (number >= 5) return "V" + ToRoman(number - 5);
            if (number >= 4) return "IV" + ToRoman(number - 4);
            if (number >= 1) return "I" + ToRoman(number - 1);
            throw new ArgumentOutOfRangeException("something bad happened");
        }
        public static string ToRoman(this string n)
        {
            // The text is read with CInt and default 1, so text that isn't an integer gives "I".
            return ToRoman(CInt(n, 1));
        }
        public static bool Between(this double a, double value, double precision)
        {
            // Open at the bottom, closed at the top: with value 10 and precision 0.5, 10.5 passes
            // and 9.5 does not.
            return (a <= (value + precision)) && (a > (value - precision));
        }
        public static bool Inside(this Int32 a, double val1, double val2) => a <= Math.Max(val1, val2) && a >= Math.Min(val1, val2);
        public static bool Inside(this Int16 a, double val1, double val2) => a <= Math.Max(val1, val2) && a >= Math.Min(val1, val2);

        public static bool Inside(this Double a, double val1, double val2) => a <= Math.Max(val1, val2) && a >= Math.Min(val1, val2);
        /// <summary>
        /// Clamps a between the two bounds given in either order: with 0 and 10, 12 gives 10, -3
        /// gives 0 and 4 stays 4.
        /// </summary>
        public static double GetInside(this Double a, double val1, double val2) => a >= Math.Max(val1, val2) ? Math.Max(val1, val2) : (a < Math.Min(val1, val2) ? Math.Min(val1, val2) : a);

        /// <summary>
        /// Genera un texto aleatorio
        /// </summary>
        /// <param name="length"></param>
        /// <returns></returns>
        public static string RandomString(int length)
        {
            // Repeats the 36-character alphabet length times and picks one random character from
            // each copy.
            return new string(Enumerable.Repeat("ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789", length).Select(s => s[random.Next(s.Length)]).ToArray());
        }
        /// <summary>
        /// These pass straight to LINQ Max and Min, which throw InvalidOperationException when
        /// given no values.
        /// </summary>
        public static int Max(params int[] values) => values.Max();
        public static double Max(params double[] values) => values.Max();
        public static int Min(params int[] values) => values.Min();
        public static double Min(params double[] values) => values.Min();

        /// <summary>
        /// Generates a random double precision number between number min and
        /// max.
        /// </summary>
        /// <param name="minimum">Minimum value</param>
        /// <param name="maximum">Maximum value</param>
        /// <returns>The random double precision number between min and maximum.</returns>
        public static double GetRandomNumber(double minimum, double maximum)
        {
            return random.NextDouble() * (maximum - minimum) + minimum;
        }
        public static bool IsDouble(this object obj)
        {
            double n;
            // Null is read as an empty string and reports false; other objects are tested by their
            // ToString text in the current culture.
            return double.TryParse(obj?.ToString() ?? "", out n);
        }
        public static bool IsInteger(this object obj)
        {
            int n;
            return int.TryParse(obj?.ToString() ?? "", out n);
        }
        public static float CFloat(this object obj, float def = 0)
        {
            float n = def;
            try
            {
                // A null obj makes ToString throw; the catch leaves n at def, so null returns def
                // just as unparsable text does.
                if (!float.TryParse(obj.ToString(), out n)) n = def;
            }
            catch { }

            return n;
        }
        public static double CDouble(this object obj, double def = 0)
        {
            double n = def;
            try
            {
                if (obj != null)
                    if (!double.TryParse(obj.ToString(), out n)) n = def;
            }
            catch { }
            return n;
        }
        public static double ToDouble(this string obj, double def = 0)
        {
            double n = def;
            try
            {
                if (obj != null)
                    if (!double.TryParse(obj.ToString(), out n)) n = def;
            }
            catch { }
            return n;
        }

        public static int CInt(this object str, int def = 0)
        {
            int n = def;
            // There is no null check or catch here, so a null argument throws from ToString
            // instead of returning def.
            return int.TryParse(str.ToString(), out n) ? n : def;
        }
        public static int ToInt(this string str, int def = 0)
        {
            int n = def;
            if (!int.TryParse(str, out n)) n = def;
            return n;
        }
        public static Guid CGuid(string str, Guid def)
        {
            Guid g = def;
            if (!Guid.TryParse(str, out g)) g = def;
            return g;
        }
        public static string Princ(object obj)
        {
            string str = "";
            // Only string, int and double produce text, matched by exact runtime type; other types
            // give an empty string, and a null obj throws from GetType.
            if (obj.GetType() == typeof(string)) str = (string)obj;
            else if (obj.GetType() == typeof(int)) str = obj.ToString();
            else if (obj.GetType() == typeof(double)) str = obj.ToString();
            return str;
        }


        public static void Swap(ref double a, ref double b)
        {
            double aa = a;
            a = b;
            b = aa;
        }
        public static void Swap(ref Point3d p1, ref Point3d p2)
        {
            Point3d aa = p1;
            p1 = p2;
            p2 = aa;
        }
        public static void Swap(DBObjectCollection dbs, int i, int j)
        {
            DBObject aa = dbs[i];
            dbs[i] = dbs[j];
            dbs[j] = aa;
        }
        public static void Swap(DoubleCollection ds, int i, int j)
        {
            double aa = ds[i];
            ds[i] = ds[j];
            ds[j] = aa;
        }
        public static void Swap(Point3dCollection pts, int i, int j)
        {
            Point3d aa = pts[i];
            pts[i] = pts[j];
            pts[j] = aa;
        }
        public static void Swap(Point2dCollection pts, int i, int j)
        {
            Point2d aa = pts[i];
            pts[i] = pts[j];
            pts[j] = aa;
        }
        /// <summary>
        /// Añade la coleccion pasada; si checkexist es true no introduce los que ya existen
        /// </summary>
        /// <param name="pts"></param>
        /// <param name="pts1"></param>
        /// <param name="checkexist"></param>
        public static void AddTo(ref Point3dCollection pts, Point3dCollection pts1, bool checkexist = false)
        {
            // With checkexist the test runs against pts as it grows, so a point repeated within
            // pts1 is added only once.
            foreach (Point3d pt in pts1)
            {
                if (checkexist)
                {
                    if (!pts.Contains(pt))
                        pts.Add(pt);
                }
                else
                    pts.Add(pt);
            }
        }
        public static void AddTo(ref DBObjectCollection dbs, DBObjectCollection dbs1, bool checkexist = false)
        {
            foreach (DBObject db in dbs1)
            {
                if (checkexist)
                {
                    if (!dbs.Contains(db))
                        dbs.Add(db);
                }
                else
                    dbs.Add(db);
            }
        }

        public static void Swap(ObjectIdCollection ids, int i, int j)
        {
            var aa = ids[i];
            ids[i] = ids[j];
            ids[j] = aa;
        }
        public static void Swap(List<string> strs, int i, int j)
        {
            // Indexes at or past Count leave the list unchanged instead of throwing.
            if (strs.Count <= i || strs.Count <= j) return;
            var aa = strs[i];
            strs[i] = strs[j];
            strs[j] = aa;
        }
        public static int Decimal1(string text)
        {
            var bn = 0;
            if (!text.Contains(',') && !text.Contains('.')) return bn;
            var strrev = new string(text.Reverse().ToArray());
            // Counts the digits at the very end, once a comma or period appears anywhere: "12.345"
            // gives 3, and "1.5m" gives 0 because its last character is not a digit.
            var dec = new string(strrev.TakeWhile(n => Char.IsNumber(n)).Reverse().ToArray());
            return dec.Length;
        }
        public static int Decimal(string number)
        {
            // Counts everything after the first period; with no period IndexOf is -1, so "3.25"
            // gives 2 and "325" gives 3.
            return number.Substring(number.IndexOf(".") + 1).Length;

        }
        public static string Increase(string text, double increment = 1, int dec = 3)
        {
            if (text.Where(n => char.IsNumber(n)).Count() == 0) return text + increment.ToString();
            var strrev = new string(text.Reverse().ToArray());
            // stth is the run of digits ending the text, in normal order.
            var stth = new string(strrev.TakeWhile(n => Char.IsNumber(n)).Reverse().ToArray());

            double v1 = 0;
            bool iscoma = false;
            int j = 0;

            // If a comma or period precedes those digits, they are the fraction and the digits
            // before the separator are the whole part in v1; j counts the separator plus those
            // digits.
            if (stth.Length < strrev.Length && (strrev[stth.Length] == ',' || strrev[stth.Length] == '.'))
            {
                if (strrev[stth.Length] == ',') iscoma = true;
                var stth2 = new string(strrev.Skip(stth.Length + 1).TakeWhile(n => Char.IsNumber(n)).Reverse().ToArray());
                j = 1 + stth2.Length;
                v1 = double.Parse(stth2);
            }
            double signreverse = 1;
            // A minus sign just before the number negates both parts and is dropped from the kept
            // prefix stg, because the formatted result carries its own sign.
            if (stth.Length + j < strrev.Length && strrev[stth.Length + j] == '-')
                signreverse = -1;
            var stg = strrev.Substring(stth.Length + j + (signreverse == -1 ? 1 : 0));
            double dd0 = double.Parse((j > 0 ? "0." : "") + stth);
            // Trace for "P1.5" with increment 1: v1 = 1, dd0 = 0.5, rt = 2.5; for "X-2" the sign
            // is -1 and rt = -1.
            double rt = signreverse * v1 + signreverse * dd0 + (increment);

            var x = "0";
            // With a fraction the format keeps as many decimals as the input had, capped at dec:
            // "P1.5" uses "0.0"; without one, "0" prints an integer.
            if (j > 0 && (stth.Length > 0 || dec > 0))
            {
                x = "0.";
                for (int l = 0; l < Math.Min(dec, stth.Length); l++)
                    x = x + "0";
            }

            stth = (rt.ToString(x));
            if (iscoma)
                stth = stth.Replace('.', ',');

            var sb = new System.Text.StringBuilder();
            sb.Append(new string(stth.Reverse().ToArray()));
            sb.Append(stg);
            // The new number is joined to the untouched prefix, giving "P2.5" and "X-1" for the
            // traces above.
            return new string(sb.ToString().Reverse().ToArray());
        }

        public static double RoundPercent(this double d, double percent, int n = 0)
        {
            // A zero step returns d unchanged, which also avoids dividing by zero.
            if (percent == 0) return d;
            // Rounds to the nearest multiple of percent: 17 with step 5 gives 3.4, then 3, then
            // 15. Math.Round rounds halves to even, so 12.5 gives 2.5, then 2, then 10.
            return (Math.Round(d / percent, n) * percent);
        }
        public static string Increase(this string text, int increment = 1)
        {
            if (text.Where(n => char.IsNumber(n)).Count() == 0) return text + "1";
            if (increment == 0) return text;
            var strrev = new string(text.Reverse().ToArray());
            // In the reversed text, stth is the non-digit tail, str the last run of digits in
            // normal order, and stg everything before it.
            var stth = new string(strrev.TakeWhile(n => !Char.IsNumber(n)).ToArray());
            var str = new string(strrev.Skip(stth.Length).TakeWhile(n => Char.IsNumber(n)).Reverse().ToArray());
            // str2 holds the run's leading zeros, leaving its final digit out so "000" still has a
            // digit to parse.
            var str2 = new string(str.Take(str.Length - 1).TakeWhile(n => n.Equals('0')).ToArray());
            var stg = strrev.Substring(stth.Length + str.Length);
            int v1 = int.Parse(str);
            int v2 = v1 + increment;
            if (v2 < 0) v2 = 0;
            str = v2.ToString();
            var sb = new System.Text.StringBuilder();
            sb.Append(stth);
            sb.Append(new string(str.Reverse().ToArray()));
            // Padding keeps the run's width: when the value gains a digit one leading zero is
            // dropped, and when it loses one a zero is added. "A009b" + 1 gives "A010b", and "10"
            // - 1 gives "09".
            var aa = str.Length - (v1.ToString().Length);
            if (aa > 0)
            {
                if (str2.Length > 0)
                    str2 = str2.Remove(0, Math.Min(str2.Length, aa));
            }
            else if (aa < 0)
                for (int i = 0; i < v1.ToString().Length - v2.ToString().Length; i++)
                    str2 += "0";
            sb.Append(str2);
            sb.Append(stg);
            return new string(sb.ToString().Reverse().ToArray());
        }
        public static string NextKeyCode(this string KeyCode)
        {
            // Treats the ASCII code as a counter whose positions roll over after '9' and 'Z'.
            byte[] newCode = System.Text.Encoding.ASCII.GetBytes(KeyCode);
            int codeLength = newCode.Length;
            bool firstIteration = true, firstIterationValues = true;

            for (int i = 0; i < codeLength - 1; i++)
            {
                if (newCode[i] != 90) //90 -> Z
                {
                    firstIteration = false;
                    break;
                }
            }

            // When every character but the last is 'Z' and the last is '9', the last becomes '@',
            // so the increment below makes it 'A': "Z9" gives "ZA" and "9" gives "A".
            if (firstIteration && newCode[codeLength - 1] == 57)
            {
                newCode[codeLength - 1] = 64; //64 -> @ (ASCII)
            }

            for (int i = 0; i < codeLength; i++)
            {
                if (newCode[i] != 57) //57 -> 9
                {
                    firstIterationValues = false;
                    break;
                }
            }

            // A code of all '9's restarts at 'A' followed by zeros: the last byte is set one below
            // '0', so after the increment "999" becomes "A00".
            if (firstIterationValues)
            {
                newCode[codeLength - 1] = 47; //47 -> / (ASCII)
                newCode[0] = 65; //65 -> A

                for (int j = 1; j < codeLength - 1; j++) //48 -> 0
                {
                    newCode[j] = 48;
                }
            }

            // Only the last byte is incremented directly; the loop walks left, turning ':' into
            // '0' and '[' into 'A' with a carry into the byte on the left, and stops at the first
            // byte that did not roll over. "A9" gives "B0" and "AZ" gives "BA".
            for (int i = codeLength; i > 0; i--)
            {
                if (i - codeLength == 0)
                {
                    newCode[i - 1]++;

                }

                if (newCode[i - 1] == 58)
                {
                    newCode[i - 1] = 48; //48 -> 0
                    // A carry out of the first byte is dropped, so "ZZ" wraps to "AA".
                    if (i - 2 == -1)
                    {
                        break;
                    }
                    newCode[i - 2] += 1;
                }
                else if (newCode[i - 1] == 91) //91 -> [
                {
                    newCode[i - 1] = 65; //65 -> A
                    if (i - 2 == -1)
                    {
                        break;
                    }
                    newCode[i - 2] += 1; ;
                }
                else
                {
                    break;
                }

            }
            KeyCode = System.Text.Encoding.ASCII.GetString(newCode);
            return KeyCode;
        }
        public static double LineToArcLength(this double d, double r)
        {
            // When the chord d is longer than the diameter 2r, or the ratio is not a number, d is
            // returned unchanged.
            if (!(d / 2 / r <= 1)) return d;
            // Arc length for chord d is 2r·asin(d/2r): with r = 5 and d = 10 the chord is a
            // diameter and the result is 5π, about 15.708.
            return r * 2 * Math.Asin((d / 2) / r);
        }
    }

}
