/*
 * Ties WinForms and WPF controls to registry values named after each control's Name property under
 * a given path. The Get overloads write the supplied default when the value is missing, then load
 * the stored value into the control. The Set overloads write the control's current state back.
 * Radio groups store only the Name of the checked button. A WPF ComboBox can also keep its item
 * list in a subkey named after the control.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik
{
    public static partial class Regs
    {
        public static string Get(string path, System.Windows.Forms.TextBox tb, string value)
        {
            string _kname = tb.Name;
            ModifyRegistry ModReg = new ModifyRegistry(path);
            // The value is created from the default when absent, so both reads below find it.
            if (ModReg.Readobject(_kname) == null) ModReg.Write(_kname, value);
            tb.Text = ModReg.Readobject(_kname).ToString();
            return ModReg.Readobject(_kname).ToString();
        }
        public static bool Get(string path, System.Windows.Forms.CheckBox control, bool value)
        {
            string _kname = control.Name;
            // Reads through the generic Get<bool> with RegTFType.YesNo and copies the result into
            // Checked.
            control.Checked = Get<bool>(path, _kname, value, RegTFType.YesNo);
            return control.Checked;
        }

        public static void Get(string path, System.Windows.Forms.ToolStripMenuItem control, bool value)
        {

            string _kname = control.Name;
            ModifyRegistry ModReg = new ModifyRegistry(path);

            // A missing value is written as the bool's text, "True" or "False".
            if (ModReg.Readobject(_kname) == null) ModReg.Write(_kname, value.ToString());
            int val = 1;
            try
            {
                val = Convert.ToInt16(ModReg.Readobject(_kname));
                // A stored 1 checks the item, and any other number unchecks it. Set for a menu
                // item writes 1 or 0 in this form.
                control.Checked = Convert.ToInt16(ModReg.Readobject(_kname)) == 1;
            }
            catch
            { ModReg.DeleteKey(_kname);
                val = Get<int>(path, _kname, val, RegTFType.YesNo);
            }
        }

        public static bool Get(string path, System.Windows.Forms.RadioButton control, bool value)
        {
            string _kname = control.Name;

            bool ck = Get<bool>(path, _kname, value, RegTFType.YesNo);
            control.Checked = ck;
            return ck;
        }

        public static void Get(string path, System.Windows.Forms.ComboBox control, string value)
        {
            string _kname = control.Name;
            ModifyRegistry ModReg = new ModifyRegistry(path);
            if (ModReg.Readobject(_kname) == null) ModReg.Write(_kname, value);
            string kvalue = Convert.ToString(ModReg.Readobject(_kname));

            // The stored text is added to Items when absent, so setting Text shows a value that is
            // also in the list.
            if (!control.Items.Contains(kvalue))
                control.Items.Add(kvalue);
            control.Text = kvalue;
        }

        public static void Set(string path, ToolStripMenuItem control)
        {
            string _kname = control.Name;
            int val = control.Checked ? 1 : 0;
            ModifyRegistry ModReg = new ModifyRegistry(path);
            ModReg.Write(_kname, val);
        }
        public static void Set(string path, System.Windows.Forms.CheckBox control, TrueFalseType tftype = TrueFalseType.TP10)
        {
            string _kname = control.Name;
            // With the default TP10, a checked box writes 1 and an unchecked box writes 0. The
            // branches below switch to the other encodings of TrueFalseType.
            object val = control.Checked ? 1 : 0;
            if (tftype == TrueFalseType.TrueFalse) val = (control.Checked).ToString();
            else if (tftype == TrueFalseType.TP01) val = control.Checked ? 0 : 1;
            else if (tftype == TrueFalseType.YesNo) val = control.Checked ? "Yes" : "No";

            ModifyRegistry ModReg = new ModifyRegistry(path);
            ModReg.Write(_kname, val);
        }

        public static void Set(string path, System.Windows.Forms.RadioButton control)
        {
            string _kname = control.Name;
            int val = control.Checked ? 1 : 0;
            ModifyRegistry ModReg = new ModifyRegistry(path);
            ModReg.Write(_kname, val);
        }

        public static void Set(string path, System.Windows.Forms.TextBox control)
        {
            string _kname = control.Name;
            string val = control.Text;
            ModifyRegistry ModReg = new ModifyRegistry(path);
            ModReg.Write(_kname, val);
        }

        public static void Set(string path, System.Windows.Forms.ComboBox control)
        {
            string _kname = control.Name;
            string val = control.Text;
            ModifyRegistry ModReg = new ModifyRegistry(path);
            ModReg.Write(_kname, val);
        }

        public static void Set(string path, System.Windows.Forms.ListBox control)
        {
            string _kname = control.Name;
            // For a ListBox, Text is the text of the selected item.
            string val = control.Text;
            ModifyRegistry ModReg = new ModifyRegistry(path);
            ModReg.Write(_kname, val);
        }
        public static void LoadRadios(this List<RadioButton> rds, string kpath, string kname, string def)
        {
            // The stored value is the Name of the button to check. If no button has that Name, btn
            // is null and setting Checked throws NullReferenceException.
            string defname = Get<string>(kpath, kname, def);
            RadioButton btn = rds.FirstOrDefault(x => x.Name == defname);
            btn.Checked = true;
        }
        public static void SaveRadios(this List<RadioButton> rds, string kpath, string kname)
        {
            // If no button is checked, btn is null and reading its Name throws
            // NullReferenceException.
            RadioButton btn = rds.FirstOrDefault(x => x.Checked == true);
            Set(kpath, kname, btn.Name);
        }

        // CONTROLS .............................................................
        public static void ControlToRegistry(string kpath, System.Windows.Controls.ComboBox control, int number=10)
        {
         
            string _kname = control.Name;
            string val = control.Text;
            Set(kpath, _kname, val);

            // save items to registry
            DeletePath(kpath + "\\" + _kname);
            // Item i-1 is stored under the two-digit name of i, and "00" then holds the current
            // text. For items A, B, C with text B this gives "03"=C, "02"=B, "01"=A and "00"=B.
            for (int i = control.Items.Count; i > 0; i--)
            {
                Set(kpath + "\\" + _kname, i.ToString("00"), control.Items[i - 1].ToString());
            }
            Set(kpath + "\\" + _kname, "00", val);

        }
        public static void RegistryToControl(string kpath, System.Windows.Controls.ComboBox control, string initval)
        {
            string kname = control.Name;
            // The current text comes from the value named after the control, with initval used
            // when it is absent.
            string val = Get(kpath, kname, initval);
            if (!control.Items.Contains(val))
                control.Items.Add(val);

            // Add items from registry
            // get all subkeys  
            List<string> values = GetStrings(kpath + "\\" + kname);
        
            if (values.Count > 0)
            {
                for (int i = 0; i < values.Count; i++)
                {
                    string vi = values[i];
                    // Empty strings and items already present are skipped, so the stored "00" copy
                    // of the text does not add a duplicate.
                    if (vi != "" && !control.Items.Contains(vi))
                        control.Items.Add(vi);
                }
            }
            
            // Text is set last, after the list holds both the stored value and the saved items.
            control.Text = val;
        }
        public static void Get(string path, System.Windows.Controls.ComboBox control, string value)
        {
            string _kname = control.Name;
            ModifyRegistry ModReg = new ModifyRegistry(path);
            if (ModReg.Readobject(_kname) == null) ModReg.Write(_kname, value);
            string kvalue = Convert.ToString(ModReg.Readobject(_kname));

            if (!control.Items.Contains(kvalue))
                control.Items.Add(kvalue);
            control.Text = kvalue;
        }
        public static void Set(string path, System.Windows.Controls.ComboBox control)
        {
            string _kname = control.Name;
            string val = control.Text;
            ModifyRegistry ModReg = new ModifyRegistry(path);
            ModReg.Write(_kname, val);
        }

    }
}
