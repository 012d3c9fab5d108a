/*
 * Maps named WPF controls to translated captions using language tables built from rows of strings.
 * ToLanguages turns a header row plus one row per control into one Language per column, and
 * GetValue reads a single entry back. SetContentLanguage finds each named control under a root
 * element and writes its caption through SetTitleContent. It then walks the logical and visual
 * trees and passes each remaining element to PrincToList, with the text framed as a C# list
 * initializer ending in ToLanguages. GetTitleContent and SetTitleContent decide, by control type,
 * which property holds the caption.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

using lorlaVik.AutoCad;

namespace lorlaVik.WPFs.Languages
{
	public static class LanguageExtensions
	{
		/// <summary>
		/// Falls back to returning ControlName itself when the language is not found or has no
		/// entry for that name, so callers always get a non-null display string for a non-null
		/// name.
		/// </summary>
		public static string GetValue(this List<Language> LanguageExChange, string ControlName, string language = "ENG")
		{
			var lan = LanguageExChange.FirstOrDefault(x => x.Key.Eq(language));
			return lan != null && lan.Dictionary.ContainsKey(ControlName) ? lan.Dictionary.Value(ControlName) : ControlName;
		}

		public static List<Language> ToLanguages(this List<List<string>> LanguageExChange)
		{
			// Returns an empty list for null input, fewer than two rows, or a header with fewer
			// than two cells, since there would be no language column or no entries.
			if (LanguageExChange == null || LanguageExChange.Count < 2 || LanguageExChange[0].Count < 2) return [];
			// The header's first cell is skipped and each later cell becomes a language key; for
			// example, the rows [_Setup, ENG, VNI] and [btnOk, OK, Ok2] give ENG with btnOk=OK and
			// VNI with btnOk=Ok2.
			var lansbase = LanguageExChange[0].Skip(1).Select(x => new Language() { Key = x }).ToList();
			foreach (var lan in LanguageExChange.Skip(1))
			{
				// Every data row must have at least as many cells as the header, or lan[i] throws;
				// duplicate control names are appended, not merged.
				for (int i = 1; i < LanguageExChange[0].Count; i++)
				{
					lansbase[i - 1].Dictionary.Add(lan[0], lan[i]);
				}
			}

			return lansbase;
		}

		// Là hàm chuyển từ các control con trong class sang class User hiển thị
		public static void SetContentLanguage(this UIElement thisui, List<Language> LanguageExChange, string language = "ENG")
		{
			// Unknown languages leave every caption unchanged.
			var lan = LanguageExChange.FirstOrDefault(x => x.Key.Eq(language));
			if (lan == null) return;

			var ts = new List<UIElement>();
			foreach (var item in lan.Dictionary)
			{
				object ob = null;
				// Lookup falls through FindName on a UserControl, then on a Control, then
				// FindChild, then GetLogicalChild; an entry is skipped only when all four find
				// nothing.
				if (thisui is not UserControl uc || (ob = uc.FindName(item.Key)) == null)
					if (thisui is not Control c || (ob = c.FindName(item.Key)) == null)
						if ((ob = thisui.FindChild<UIElement>(item.Key)) == null)
							if ((ob = thisui.GetLogicalChild<UIElement>(item.Key)) == null)
								continue;

				var control = ob as UIElement;
				if (control == null) continue;

				// Controls already translated are kept in ts so the tree walks below do not list
				// them again.
				ts.Add(control);
				control.SetTitleContent(item.Value);
			}

			if (LanguageExChange.Count == 0) EDs.Princ("\n\npublic static List<Language> LanguageExChange = new List<List<string>>()\n{\n\tnew List<string>() { \"_Setup\", \"ENG\", \"VNI\" },");

			// Logical children are handled first, then visual children, with ts preventing an
			// element that appears in both trees from being emitted twice.
			foreach (var item in thisui.GetLogicalChildCollection<UIElement>())
			{
				foreach (var itt in item.GetLogicalChildCollection<UIElement>())
					if (!ts.Contains(item))
					{
						ts.Add(item);
						item.PrincToList();
					}
			}

			foreach (var item in thisui.FindVisualChildren<UIElement>())
			{
				foreach (var itt in item.FindVisualChildren<UIElement>())
					if (!ts.Contains(item))
					{
						ts.Add(item);
						item.PrincToList();
					}
			}

			if (LanguageExChange.Count == 0) EDs.Princ("\n}.ToLanguages();\n\n");
		}

		public static List<string> PrintAsLanguage(this UIElement thisui)
		{
			var lst = new List<string>();
			var ts = new List<UIElement>();
			var ls = thisui.GetLogicalChildCollection<UIElement>().Union(thisui.FindVisualChildren<UIElement>()).Distinct().ToList();
			foreach (var item in thisui.GetLogicalChildCollection<UIElement>())
			{
				lst.Add(item.PrintAsLanguage());
			}
			return lst;
		}

		/// <summary>
		/// Unrecognized control types yield null, which SetTitleContent treats as "leave
		/// unchanged".
		/// </summary>
		public static object GetTitleContent(this UIElement m)
		{
			object resul = null;
			if (m is Controls.DarkCombobox combobox)
			{
				resul = combobox.lbTitle.Content;
			}
			else if (m is Controls.DarkTextBox textbox)
			{
				resul = textbox.lbTitle.Content;
			}
			else if (m is Controls.TextBoxWithGetDist textboxgetdist)
			{
				resul = textboxgetdist.lbTitle.Content;
			}
			else if (m is Controls.DarkButton button1)
			{
				resul = button1.Content;
			}
			else if (m is Button button2)
			{
				resul = button2.Content;
			}
			else if (m is Controls.GroupProperties gp)
			{
				resul = gp.lbTitle.Content;
			}
			else if (m is Controls.lhProperty property)
			{
				resul = property.lbTitle.Content;
			}

			// When the caption is itself an element, such as a button whose content is another
			// custom control, the caption of that inner element is returned instead, recursively.
			if (resul is UIElement e) resul = e.GetTitleContent();
			return resul;
		}
		public static void SetTitleContent(this UIElement m, object value)
		{
			var b = m.GetTitleContent();
			// Elements without a readable caption are left unchanged.
			if (b == null) return;

			// Nested caption elements receive the new value on the innermost recognized control,
			// matching what GetTitleContent read.
			if (b is UIElement e)
			{
				e.SetTitleContent(value);
				return;
			}

			if (m is Controls.DarkTextBox textbox)
			{
				textbox.lbTitle.Content = value;
			}
			else if (m is Controls.DarkCombobox combobox)
			{
				combobox.lbTitle.Content = value;
			}
			else if (m is Controls.TextBoxWithGetDist textboxgetdist)
			{
				textboxgetdist.lbTitle.Content = value;
			}
			else if (m is Controls.DarkButton button1)
			{
				button1.Content = value;
			}
			else if (m is Button button2)
			{
				button2.Content = value;
			}
			else if (m is Controls.GroupProperties gp)
			{
				gp.lbTitle.Content = value;
			}
			else if (m is Controls.lhProperty property)
			{
				property.lbTitle.Content = value;
			}
		}

		/// <summary>
		/// Rebuilds the Language list from the rows on every call before translating.
		/// </summary>
		public static void SetContentLanguage(this UIElement thisui, List<List<string>> LanguageExChange, string language = "ENG") => thisui.SetContentLanguage(LanguageExChange.ToLanguages(), language);// Là hàm chuyển từ các control con trong class sang class User hiển thị
	}
}
