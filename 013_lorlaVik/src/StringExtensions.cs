using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace lorlaVik
{
    /// <summary>
    /// Text helpers used across the library and its plug-ins. Comparisons ignore case.
    /// </summary>
    public static class StringExtensions
    {
        /// <summary>"true", "yes", "y", "1" or "có" (any case, around spaces) read as true.</summary>
        public static bool IsTrue(this string str)
        {
            string s = (str ?? "").Trim().ToLower();
            return s == "true" || s == "yes" || s == "y" || s == "1" || s == "có" || s == "co";
        }
        /// <summary>The text contains one of strs (as text), ignoring case.</summary>
        public static bool Any(this string str, params object[] strs)
        {
            if (str == null || strs == null) return false;
            return strs.Where(x => x != null).Any(x => str.IndexOf(x.ToString(), StringComparison.OrdinalIgnoreCase) >= 0);
        }
        /// <summary>One of the items equals str, ignoring case.</summary>
        public static bool Any(this IEnumerable<string> items, string str) => items != null && items.Any(x => x.Eq(str));
        /// <summary>The text contains toCheck, ignoring case; false when either is null.</summary>
        public static bool Cons(this string source, string toCheck) => source != null && toCheck != null && source.IndexOf(toCheck, StringComparison.OrdinalIgnoreCase) >= 0;
        /// <summary>Equal ignoring case; null equals only null.</summary>
        public static bool Eq(this string a, string b) => string.Equals(a, b, StringComparison.OrdinalIgnoreCase);
        /// <summary>Removes every occurrence of each of strs, ignoring case.</summary>
        public static string Rem(this string str, params string[] strs)
        {
            if (str == null) return null;
            foreach (var s in strs.Where(x => !string.IsNullOrEmpty(x))) str = str.ReplaceIgnoreCase(s, "");
            return str;
        }
        /// <summary>Removes every occurrence of each of strs (as Rem).</summary>
        public static string Remove(this string str, params string[] strs) => str.Rem(strs);
        /// <summary>Replaces pairs, ignoring case: ReplaceIgnoreCase("a", "b") turns A and a into b.</summary>
        public static string ReplaceIgnoreCase(this string str, params string[] pairs)
        {
            for (int i = 0; i + 1 < pairs.Length; i += 2)
                if (pairs[i] != "") str = System.Text.RegularExpressions.Regex.Replace(str, System.Text.RegularExpressions.Regex.Escape(pairs[i]), pairs[i + 1].Replace("$", "$$"), System.Text.RegularExpressions.RegexOptions.IgnoreCase);
            return str;
        }
        /// <summary>Replaces pairs: Rep("a", "b", "c", "d") turns a into b and c into d.</summary>
        public static string Rep(this string str, params string[] pairs)
        {
            for (int i = 0; i + 1 < pairs.Length; i += 2) if (pairs[i] != "") str = str.Replace(pairs[i], pairs[i + 1]);
            return str;
        }
        /// <summary>Splits on a separator string (net48's string has no such overload).</summary>
        public static string[] Split(this string str, string separator, StringSplitOptions options = StringSplitOptions.None) => str.Split(new[] { separator }, options);
        /// <summary>How often the pattern occurs in the text.</summary>
        public static int Count(this string str, string pattern, System.Text.RegularExpressions.RegexOptions options = System.Text.RegularExpressions.RegexOptions.None)
            => System.Text.RegularExpressions.Regex.Matches(str ?? "", pattern, options).Count;
        /// <summary>
        /// Splits on the usual list separators (comma, semicolon, bar, tab, new line), or on seps
        /// when given.
        /// </summary>
        public static string[] SplitDefault(this string str, StringSplitOptions options = StringSplitOptions.RemoveEmptyEntries, params string[] seps)
            => (str ?? "").Split(seps != null && seps.Length > 0 ? seps : new[] { ",", ";", "|", "\t", "\r", "\n" }, options);
        public static string[] Split(this string str, StringSplitOptions options, params string[] separators) => str.Split(separators, options);
        /// <summary>The numbers between separator: "2x3.5" with "x" gives 2 and 3.5; other parts are left out.</summary>
        public static List<double> SplitToDoubleExtra(this string str, string separator)
            => (str ?? "").Split(new[] { separator }, StringSplitOptions.RemoveEmptyEntries).Select(x => double.TryParse(x.Trim(), out double d) ? (double?)d : null).Where(x => x.HasValue).Select(x => x.Value).ToList();
        /// <summary>Regs.Get with the key path first: "MIVELIA\\BR".Get("Name", true).</summary>
        public static T Get<T>(this string kpath, string kname, T def) => Regs.Get(kpath, kname, def);
        /// <summary>Opens the folder that holds path.</summary>
        public static void OpenFolderAndSelectFile(this string path) => IO.Files.Start(System.IO.Path.GetDirectoryName(path));
        /// <summary>A number rounded to digits decimals; other values as their text.</summary>
        public static string ToString(this object o, int digits)
            => o is IConvertible && double.TryParse(Convert.ToString(o, CultureInfo.InvariantCulture), NumberStyles.Any, CultureInfo.InvariantCulture, out double d) ? d.ToString(digits) : Convert.ToString(o);
        /// <summary>"1,2.5;3" gives 1, 2.5 and 3; parts that are no number are left out.</summary>
        public static List<double> SplitToDouble(this string str)
            => str.SplitDefault().Select(x => double.TryParse(x.Trim(), out double d) ? (double?)d : null).Where(x => x.HasValue).Select(x => x.Value).ToList();
        public static string Left(this string str, int n) => str == null ? "" : str.Substring(0, Math.Min(n, str.Length));
        public static string Right(this string str, int n) => str == null ? "" : str.Substring(Math.Max(0, str.Length - n));
        /// <summary>Up to length characters from the zero-based start (the rest of the text when shorter).</summary>
        public static string Mid(this string str, int start, int length)
            => str == null || start >= str.Length ? "" : str.Substring(start, Math.Min(length, str.Length - start));
        /// <summary>Drops accents ("Mục" gives "Muc", "Đường" gives "Duong").</summary>
        public static string RemoveUnicode(this string str)
        {
            if (str == null) return null;
            var sb = new StringBuilder();
            foreach (char c in str.Normalize(NormalizationForm.FormD))
                if (CharUnicodeInfo.GetUnicodeCategory(c) != UnicodeCategory.NonSpacingMark) sb.Append(c);
            return sb.ToString().Normalize(NormalizationForm.FormC).Replace('Đ', 'D').Replace('đ', 'd');
        }
        /// <summary>The trailing number of the text: "A-12" gives "12", "AutoCAD 2024" gives "2024", "A" gives "".</summary>
        public static string GetIncrement(this string str)
            => new string((str ?? "").Reverse().TakeWhile(char.IsDigit).Reverse().ToArray());
        /// <summary>The text before its trailing number: "A-12" gives "A-".</summary>
        public static string GetNoneIncrement(this string str)
            => (str ?? "").Substring(0, (str ?? "").Length - str.GetIncrement().Length);
        public static string Join(this IEnumerable<string> strs, string separator) => string.Join(separator, strs ?? new string[0]);
        public static string ToString<T>(this IEnumerable<T> items, string separator, Func<T, string> f) => string.Join(separator, items.Select(f));
        /// <summary>Rows joined by rowSeparator, cells by cellSeparator.</summary>
        public static string ToStr(this IEnumerable<IEnumerable<string>> rows, string rowSeparator, string cellSeparator = "\t")
            => string.Join(rowSeparator, rows.Select(r => string.Join(cellSeparator, r)));
        /// <summary>The number rounded to digits decimals, without trailing zeros: 2.50 gives "2.5".</summary>
        public static string ToString(this double d, int digits) => Math.Round(d, digits).ToString("0." + new string('#', Math.Max(digits, 0)));
        /// <summary>Parses an enum member name, ignoring case; def when it is none.</summary>
        public static T ToEnum<T>(this string str, T def) where T : struct => Enum.TryParse(str, true, out T v) ? v : def;
    }
}
