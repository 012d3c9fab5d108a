/*
 * Treats a list of key/value items as a small lookup table with add, forward and reverse lookup,
 * and existence checks.
 */
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.WPFs.Languages
{
	public static class LanguageItemExtensions
	{
		/// <summary>
		/// Get and Value return the Value of the first item whose key matches exactly, or of a
		/// freshly constructed LanguageItem when none matches.
		/// </summary>
		public static string Get(this List<LanguageItem> lan, string key) => (lan.FirstOrDefault(x => x.Key == key) ?? new LanguageItem()).Value;
		public static string Value(this List<LanguageItem> lan, string key) => (lan.FirstOrDefault(x => x.Key == key) ?? new LanguageItem()).Value;
		public static string Key(this List<LanguageItem> lan, string value) => (lan.FirstOrDefault(x => x.Value == value) ?? new LanguageItem()).Key;
		public static void Add(this List<LanguageItem> lan, string key, string value) => lan.Add(new LanguageItem() { Key = key, Value = value });
		/// <summary>
		/// Uses Eq for matching, unlike the == comparison in the lookups above.
		/// </summary>
		public static bool ContainsKey(this List<LanguageItem> lan, string key) => lan.Any(x => x.Key.Eq(key));
		public static bool ContainsValue(this List<LanguageItem> lan, string value) => lan.Any(x => x.Value.Eq(value));
	}
}
