/*
 * A WPF combo box with an optional pick button that fills its text from AutoCAD prompts: a picked
 * distance or angle, or one or more block, layer or lineweight names. Edits and selections are
 * passed to Regs.Set under kpath whenever kpath is set. A picked value can also be added to the
 * list, and the list is then saved to HistoryPath. The constructor hands the XAML parts to the
 * lhPropertyBase fields, so the base helpers act on this control's text box and button. ShowBDist
 * or ShowBTN must be called to open the button column and choose the pick mode.
 */
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using App = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using IO = System.IO;
namespace lorlaVik.Controls
{
	/// <summary>
	/// Interaction logic for DarkCombobox.xaml
	/// </summary>
	public partial class DarkCombobox : lhPropertyBase
	{
		/// <summary>
		/// Brush lookup data for text-driven colouring. AssignMarkup keeps its own arguments in a
		/// closure and does not use this list.
		/// </summary>
		public List<object> bMarkup = new List<object>();
		public bool bRemoveAvaiable = false;
		public ComboBox CBList = null;
		public Button bRemove = null;
		public string HistoryPath = "";
		/// <summary>
		/// Chooses which prompt mBTN_MouseLeftButtonUp runs.
		/// </summary>
		PickType CurrentPickType = PickType.Distance;
		public double Maxval = 0;
		public double Minval = 0;
		/// <summary>
		/// -100 means "not set". The distance pick then rounds to 10 digits.
		/// </summary>
		public int Precision = -100;
		public Point3d p1 = Point3d.Origin;
		public Point3d p2 = Point3d.Origin;
		public double Distance = 0;
		public DarkCombobox()
		{
			InitializeComponent();
			bRemoveIn.Visibility = Visibility.Hidden;
			// Column 1 holds the pick button. At width 0 it takes no space until ShowBTN or
			// ShowBDist sets it to 25.
			grMain.ColumnDefinitions[1].Width = new GridLength(0);
			bDist.Visibility = Visibility.Hidden;
			BTN.Visibility = Visibility.Hidden;

			// The base-class fields are pointed at this control's own parts, so lhPropertyBase helpers
			// such as AssyncTimerUpdate and UpdateKpath work on them.
			TB = mTB;
			CBList = mCBList;
			BTN = mBTN;
			bRemove = bRemoveIn;
			GR = grMain;
			DataContext = this;

		}
		public void ShowBTN(PickType pk = PickType.None)
		{
			CurrentPickType = pk;
			grMain.ColumnDefinitions[1].Width = new GridLength(25);
		}
		public void ShowBDist(PickType pt = PickType.Distance, string label = "", string tooltip = "")
		{
			bDist.Visibility = Visibility.Visible;
			BTN.Visibility = Visibility.Visible;
			grMain.ColumnDefinitions[1].Width = new GridLength(25);
			CurrentPickType = pt;
			// An explicit label wins. Otherwise the glyph follows the pick type, and any other
			// type gets the refresh glyph.
			if (label != "") BTN.Content = label;
			else
			{
				if (pt == PickType.BlockName || pt == PickType.Layername || pt == PickType.LineWeight) BTN.Content = "...";
				else if (pt == PickType.Angle) BTN.Content = "⌮";
				else if (pt == PickType.Distance) BTN.Content = "⌱";
				else BTN.Content = "🗘";
			}
			// With no tooltip given and PickType.None, the tooltip is left unchanged.
			if (tooltip != "" || CurrentPickType != PickType.None)
				BTN.ToolTip = tooltip != "" ? tooltip : "Click to get " + CurrentPickType.ToString();
		}
		private void bRemove_MouseLeftButtonUp(object sender, RoutedEventArgs e)
		{
			if (CBList.SelectedItem != null && CBList.SelectedItem.ToString() != "")
			{

				// Items.Remove works only while ItemsSource is null. When a source is bound WPF
				// throws, and the catch rebuilds the source instead.
				try
				{
					CBList.Items.Remove(CBList.SelectedItem);
				}
				catch
				{
					try
					{
						// Trường hợp ItemSource khác null
						List<string> strs = new List<string>();
						foreach (var item in CBList.ItemsSource)
						{
							string s = item as string;
							// The rebuilt list keeps only non-empty strings other than the
							// selected one, with duplicates dropped, so non-string items are lost.
							if (s != null && s.Length > 0 && s != CBList.SelectedItem.ToString() && !strs.Contains(s)) strs.Add(s);
						}
						CBList.ItemsSource = strs;
					}
					catch { }
				}
			}
			// Clearing the text also fires CBList_TextChanged, which passes the empty value to
			// Regs.Set when kpath is set.
			CBList.Text = "";
			bRemove.Visibility = Visibility.Hidden;
		}
		/// <summary>
		/// Objs is either string/brush pairs, such as ("Yes", green, "No", red), matched against
		/// the text without regard to case, so "yes" turns green. Or it is brushes picked by
		/// SelectedIndex when no string is present.
		/// </summary>
		public void AssignMarkup(params object[] objs)
		{
			TB.TextChanged += (s1, e1) =>
			{
				if (objs.Any(x => x is string))
				{
					// Steps two at a time, so an odd trailing element is ignored.
					for (int i = 0; i < objs.Length - 1; i += 2)
					{
						if (objs[i] is string && objs[i + 1] is SolidColorBrush)
						{
							var s = objs[i] as string;
							var c = objs[i + 1] as SolidColorBrush;
							if (TB.Text.ToUpper() == s.ToUpper())
								CBList.Foreground = c;
						}
					}
				}
				else
				{
					int index = CBList.SelectedIndex;
					if (index > -1 && index < objs.Length)
						CBList.Foreground = objs[index] as SolidColorBrush;
				}

			};
		}
		private void CBList_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			// The key name is kname when that is non-empty, otherwise the control's Name.
			if (kpath != "" && CBList.SelectedIndex > -1)
				Regs.Set(kpath, kname != null && kname != "" ? kname : Name, CBList.SelectedItem.ToString(), RegTFType.YesNo);
			if (bRemoveAvaiable && CBList.IsEditable && CBList.SelectedItem != null && CBList.SelectedItem.ToString() != "")
				bRemove.Visibility = Visibility.Visible;
			
		}

		private void CBList_TextChanged(object sender, TextChangedEventArgs e)
		{
			if (kpath != "")
				Regs.Set(kpath, kname != null && kname != "" ? kname : Name, Value, RegTFType.YesNo);
			// The remove button shows only when removal is enabled, the box is editable and has
			// text.
			if (bRemoveAvaiable && CBList.Text != "" && CBList.IsEditable)
				bRemove.Visibility = Visibility.Visible;
		}
		
		private void CBList_GotFocus(object sender, RoutedEventArgs e)
		{
			if (bRemoveAvaiable && CBList.Text != "" && CBList.IsEditable)
				bRemove.Visibility = Visibility.Visible;
		}

		private void CBList_LostFocus(object sender, RoutedEventArgs e)
		{
			if (bRemoveAvaiable && CBList.Text != "" && CBList.IsEditable)
				bRemove.Visibility = Visibility.Hidden;
		}

		private void DCB_Loaded(object sender, RoutedEventArgs e)
		{
			// Handlers are attached at load, so events during construction don't reach them.
			CBList.SelectionChanged += CBList_SelectionChanged;
			GotFocus += CBList_GotFocus;
			LostFocus += CBList_LostFocus;
		}

		public void UpdateHistoryPath()
		{
			if (HistoryPath != "")
			{
				var its = CBList.ItemsSource;
				if (its == null)
				{
					// trường hợp ItemSource = null
					var ite = CBList.Items;
					List<string> ss1 = new List<string>();
					foreach (var item in ite)
					{
						ss1.Add(item.ToString());
					}
					// Both branches save each item's text, passing 10 as the count to
					// Regs.SetStrings.
					Regs.SetStrings(HistoryPath, ss1, 10);
				}
				else
				{
					// Each entry in ItemsSource is stored by its text.
					List<string> ss = its.Cast<object>().Select(x => x?.ToString()).ToList();
					Regs.SetStrings(HistoryPath, ss, 10);
				}
				
			}
		}

		private void mBTN_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
		{
			var ed = App.DocumentManager.MdiActiveDocument.Editor;
			string w = "";
			if (CurrentPickType == PickType.Distance)
			{
				PromptPointOptions options = new PromptPointOptions("\nSpecify first point:");
				options.AllowNone = true;
				// Prompt for the start point
				PromptPointResult res = ed.GetPoint(options);
				if (res.Status == PromptStatus.OK)
				{
					// Points are converted to WCS before measuring, so the distance is in world
					// units.
					p1 = res.Value.ToWCS();
					options = new PromptPointOptions(" Specify second point:");
					options.AllowNone = true;
					// The first point is the rubber-band base for the second prompt.
					options.BasePoint = res.Value;
					options.UseBasePoint = true;
					res = ed.GetPoint(options);
					if (res.Status == PromptStatus.OK)
					{
						p2 = res.Value.ToWCS();
						Distance = p1.DistanceTo(p2).Round(Precision > -100 ? Precision
															: 10);
						w = Distance.ToString();
						EDs.WriteLine("Distance: " + TB.Text, "");
					}
				}
			}
			else if (CurrentPickType == PickType.Angle)
			{
				PromptAngleOptions options = new PromptAngleOptions("\nSpecify angle:");
				options.AllowNone = true;
				PromptDoubleResult res = ed.GetAngle(options);
				if (res.Status == PromptStatus.OK)
					w = (res.Value * 180 / Math.PI).Round(5).ToString();
			}
			else if (CurrentPickType == PickType.BlockName)
			{
				w = Gets.GetBlock(false);
			}
			else if (CurrentPickType == PickType.LineWeight)
			{
				w = Gets.GetLineWeight(false);
			}
			else if (CurrentPickType == PickType.Layername)
			{
				w = Gets.GetLayerName(false);
			}
			else if (CurrentPickType == PickType.MultipleLayername)
			{
				w = Gets.GetLayerName(false);
				// Repeats until an empty name ends picking, appending new names to Value with a
				// "|" between them. Value "A", then picks "B" and "A", gives "A|B". W ends empty,
				// so the block below is skipped for multiple picks.
				while (w != "")
				{
					if (!Value.Split("|").Contains(w)) Value += (Value == "" ? w : "|" + w);
					w = Gets.GetLayerName(false);
				}
			}
			else if (CurrentPickType == PickType.MultipleBlockName)
			{
				w = Gets.GetBlock(false);
				while (w != "")
				{
					if (!Value.Split("|").Contains(w)) Value += (Value == "" ? w : "|" + w);
					w = Gets.GetBlock(false);
				}
			}
			if (w != "")
			{
				CBList.Text = w;
				// The picked value is added to the list only while the remove button is showing. A
				// bound ItemsSource is replaced by a string list, because Items cannot be edited
				// then.
				if (bRemove.Visibility == Visibility.Visible)
				{
					var its1 = CBList.ItemsSource;
					if (its1 == null)
					{
						if (!CBList.Items.Contains(w))
						{
							CBList.Items.Add(w);
						}
					}
					else
					{
						var Lsts = its1.Cast<object>().Select(x => x?.ToString()).ToList();
						if (!Lsts.Contains(w))
						{
							Lsts.Add(w);
							CBList.ItemsSource = Lsts;
						}
					}
				}
				UpdateHistoryPath();
			}
		}
	}
}
