/*
 * Binds DarkCombobox lists to AutoCAD's live layer, block or text style collections, so the
 * drop-down follows the drawing's tables.
 */
using Autodesk.AutoCAD.ApplicationServices;
using System.Windows.Controls;
using System.Windows.Data;

namespace lorlaVik.Controls
{
	public static class PaletteSetExtensions
	{
		/// <summary>
		/// Applies the same table type to each given combo box.
		/// </summary>
		public static void AssignChange(this AutoCad.Tbls.TBType tbt, params DarkCombobox[] dcbs)
		{
			foreach (DarkCombobox d in dcbs)
			{
				AssignChange(d, tbt);
			}
		}
		public static void AssignChange(this DarkCombobox d, AutoCad.Tbls.TBType tbt)
		{
			var lays = Application.UIBindings.Collections.Layers;
			var styles = Application.UIBindings.Collections.TextStyles;
			var blocks = Application.UIBindings.Collections.Blocks;
			// Value is read before the binding replaces the items, and is written back as the text
			// at the end.
			var value = d.Value;
			// Any table type other than Block or TextStyle falls back to layers.
			Autodesk.AutoCAD.Windows.Data.DataItemCollection source = lays;
			if (tbt == AutoCad.Tbls.TBType.Block) source = blocks;
			if (tbt == AutoCad.Tbls.TBType.TextStyle) source = styles;
			d.CBList.IsEditable = true;
			// Items are data objects, so their Name property is what is shown and typed.
			d.CBList.DisplayMemberPath = "Name";
			Binding binding = new Binding();
			binding.Source = lays;
			if (tbt == AutoCad.Tbls.TBType.Block) binding.Source = blocks;
			if (tbt == AutoCad.Tbls.TBType.TextStyle) binding.Source = styles;
			binding.Mode = BindingMode.OneWay;
			d.CBList.SetBinding(ItemsControl.ItemsSourceProperty, binding);
			d.CBList.DataContext = source;
			d.CBList.Text = value;
		}
	}
}
