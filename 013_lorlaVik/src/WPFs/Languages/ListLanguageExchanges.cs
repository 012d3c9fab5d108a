/*
 * Produces and applies caption rows for a fixed set of control types. PrincToList passes a
 * control's name and current caption to EDs.Princ, shaped as a C# row with an empty third cell for
 * a second language. The SetContentLanguage overloads write a caption either from such rows,
 * selected by column index, or from a single string.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

using lorlaVik.AutoCad;

namespace lorlaVik.WPFs.Languages
{
	/// <summary>
	/// Danh sách lệnh từ khóa và nội dung tương ứng
	/// </summary>
	internal static class ListLanguageExchanges
	{
		public static void PrincToList(this UIElement m)
		{
			var title = m.GetTitleContent();
			// Captions that are missing or are themselves elements have no text to put in a row,
			// so nothing is emitted.
			if (title == null || title is UIElement) return;

			if (m is Controls.DarkCombobox combobox)
			{
				EDs.Princ("new List<string>() {\"" + combobox.Name + "\", \"" + combobox.lbTitle.Content + "\", \"\"}," );
				return;
			}
			// Only DarkCombobox, TextBoxWithGetDist, DarkButton, Button and GroupProperties are
			// handled; other types, including those GetTitleContent reads, produce no output.
			if (m is Controls.TextBoxWithGetDist textboxgetdist)
			{
				EDs.Princ("new List<string>() {\"" + textboxgetdist.Name + "\", \"" + textboxgetdist.lbTitle.Content + "\", \"\"},");
				return;
			}
			if (m is Controls.DarkButton button1)
			{
				EDs.Princ("new List<string>() {\"" + button1.Name + "\", \"" + button1.Content + "\", \"\"},");
				return ;
			}
			if (m is Button button2)
			{
				// Buttons whose content is an element are skipped because their text would not be
				// a plain caption.
				if (!(button2.Content is UIElement)) EDs.Princ("new List<string>() {\"" + button2.Name + "\", \"" + button2.Content + "\", \"\"},");
				return ;
			}
			if (m is Controls.GroupProperties gp)
			{
				EDs.Princ("new List<string>() { \"" + gp.Name + "\", \"" + gp.lbTitle.Content + "\", \"\"},");
				return ;
			}
		}

		public static void PrincToList(this UIElement m, List<List<string>> lsts, int ind)
		{
			if (m is Controls.DarkCombobox combobox)
			{
				EDs.Princ("new List<string>() {\"" + combobox.Name + "\", \"" + combobox.lbTitle.Content + "\", \"\"},");
				return;
			}
			if (m is Controls.TextBoxWithGetDist textboxgetdist)
			{
				EDs.Princ("new List<string>() {\"" + textboxgetdist.Name + "\", \"" + textboxgetdist.lbTitle.Content + "\", \"\"},");
				return;
			}
			if (m is Controls.DarkButton button1)
			{
				EDs.Princ("new List<string>() {\"" + button1.Name + "\", \"" + button1.Content + "\", \"\"},");
				return;
			}
			if (m is Button button2)
			{
				if (!(button2.Content is UIElement)) EDs.Princ("new List<string>() {\"" + button2.Name + "\", \"" + button2.Content + "\", \"\"},");
				return;
			}
			if (m is Controls.GroupProperties gp)
			{
				EDs.Princ("new List<string>() { \"" + gp.Name + "\", \"" + gp.lbTitle.Content + "\", \"\"},");
				return;
			}
		}

		public static void SetContentLanguage(this UIElement ui, List<List<string>> lsts, int ind)
		{
			if (ui is Controls.lhPropertyBase dcb)
			{
				// The row is matched by its first cell against the control name; ind selects the
				// column, so 1 is the first language after the name, and rows with ind or fewer
				// cells leave the caption unchanged.
				var lan = lsts.FirstOrDefault(x => x[0].Eq(dcb.Name));
				if (lan != null && lan.Count > ind) dcb.lbTitle.Content = lan[ind];
				return;
			}

			if (ui is Controls.GroupProperties gp)
			{
				var lan = lsts.FirstOrDefault(x => x[0].Eq(gp.Name));
				if (lan != null && lan.Count > ind) gp.lbTitle.Content = lan[ind];
				return;
			}

			if (ui is Button bt)
			{
				var lan = lsts.FirstOrDefault(x => x[0].Eq(bt.Name));
				if (lan != null && lan.Count > ind) bt.Content = lan[ind];
				return;
			}
		}
		public static void SetContentLanguage(this UIElement ui, string Content)
		{
			if (ui is Controls.lhPropertyBase dcb)
			{
				dcb.lbTitle.Content = Content;
				return;
			}

			if (ui is Controls.GroupProperties gp)
			{
				gp.lbTitle.Content = Content;
				return;
			}

			if (ui is Button bt)
			{
				bt.Content = Content;
				return;
			}
		}
	}
}
