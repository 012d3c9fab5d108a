/*
 * Links WinForms controls to object properties, AutoCAD symbol tables and stored settings, and
 * loads block preview images into PictureBoxes. ReadUI and UpdateUI use reflection to walk an
 * object's public properties and match each one by name to a control in a dictionary, converting
 * between control text and double, int, bool or string. The TableToControl methods fill a ComboBox
 * or ListBox with layer, dimension style, text style or block names from the active drawing, then
 * select a default obtained from Regs under the control's Name. RegistryToControl and
 * ControlToRegistry move a control's item history to and from Regs, using two-digit entry names
 * "00", "01" and so on under kpath plus the control name. The picture methods call Tbls to purge,
 * reload or extract a block, then point a PictureBox at "<bmpfolder>\<block>.bmp", with an
 * optional grey conversion.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Windows.Data;
using lorlaVik.AutoCad;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;

namespace lorlaVik.Windows.Forms
{
    /// <summary>
    /// Static helper and extension class; members that touch the drawing work on
    /// Application.DocumentManager.MdiActiveDocument.
    /// </summary>
    public static class Forms
    {
        /// <summary>
        /// Copies control values into the matching writable properties; a null read result (empty
        /// text, unsupported control or unsupported property type) leaves the property's current
        /// value alone.
        /// </summary>
        public static void ReadUI(this object obj, Dictionary<string, Control> Pros)
        {
            Control objin;
            foreach (PropertyInfo pi in obj.GetType().GetProperties())
            {
                // ContainsKey is checked before the indexer so properties without a control are
                // skipped instead of throwing; a null control registered under a name is also
                // skipped.
                if (Pros.ContainsKey(pi.Name) && (objin = Pros[pi.Name]) != null)
                {
                    object ob = objin.ReadProperty(pi.PropertyType);
                    if (ob != null) pi.SetValue(obj, ob);
                } 
            }
        }



        /// <summary>
        /// Reverse of ReadUI: writes ToString() of each non-null property into its control, so an
        /// int 3 becomes the text "3" and null properties leave the control untouched.
        /// </summary>
        public static void UpdateUI(this object obj, Dictionary<string, Control> Pros)
        {
            Control objin;
            foreach (PropertyInfo pi in obj.GetType().GetProperties())
            {
                if (pi.GetValue(obj) != null && Pros.ContainsKey(pi.Name) && (objin = Pros[pi.Name]) != null)
                {
                    objin.SetValue(pi.GetValue(obj).ToString());
                }
            }
        }
        /// <summary>
        /// Only TextBox, ComboBox and ListBox react; any other control type is silently ignored. On
        /// a ListBox, setting Text selects the item whose text matches.
        /// </summary>
        private static void SetValue(this Control o, string val)
        {
            if (o is TextBox) ((TextBox)o).Text = val;
            if (o is ComboBox) ((ComboBox)o).Text = val;
            if (o is ListBox) ((ListBox)o).Text = val;
        }
        /// <summary>
        /// getindex is the target property type; the result is null unless the control is one of
        /// the three handled types, the read text is non-empty, and the type is double, int, bool
        /// or string.
        /// </summary>
        private static object ReadProperty(this Control o, Type getindex)
        {
            string val = "";
            if (o is TextBox) val = ((TextBox)o).Text;
            if (o is ComboBox)
            {
                // For int targets the list position is read instead of the text, so an int
                // property receives the selected index; with nothing selected it gets -1 through
                // the string "-1".
                if (getindex == typeof(int))
                    val = ((ComboBox)o).SelectedIndex.ToString();
                else
                    val = ((ComboBox)o).Text;
            }
            if (o is ListBox)
            {
                if (getindex == typeof(int))
                    val = ((ListBox)o).SelectedIndex.ToString();
                else
                    val = ((ListBox)o).Text;
            }
            object ob = null;
            // Empty text maps to null so that ReadUI keeps the property's previous value instead
            // of writing a zero or false.
            if (val != "")
            {
                // Number parsing is delegated to Maths; a bool is true when val.Any matches one of
                // the listed words.
                if (getindex == typeof(double)) ob = Maths.ToDouble(val);
                else if (getindex == typeof(int)) ob = Maths.ToInt(val);
                else if (getindex == typeof(bool)) ob = val.Any(new object[] { "true", "yes", "1", "co", "y" });
                else if (getindex == typeof(string)) ob = val;
            }
            return ob;
        }


        /// <summary>
        /// Returns the Text of a TextBox or ComboBox and "" for any other sender, including null.
        /// </summary>
        public static string GetText(object sender)
        {
            string st = "";
            if (sender is System.Windows.Forms.TextBox) st = ((System.Windows.Forms.TextBox)sender).Text;
            else if (sender is System.Windows.Forms.ComboBox) st = ((System.Windows.Forms.ComboBox)sender).Text;
            return st;
        }
        
        /// <summary>
        /// Returns true when the key should be rejected, for use as e.Handled in a KeyPress
        /// handler. Digits, control keys such as backspace, and a first '.' pass. With text "12.5",
        /// typing '.' returns true and typing '7' returns false; '-' is always rejected.
        /// </summary>
        public static bool NumberOnly(object sender, KeyPressEventArgs e)
        {
            if (!System.Char.IsControl(e.KeyChar) && !System.Char.IsDigit(e.KeyChar) && (e.KeyChar != '.'))
            {
                return true;
            }
            if ((e.KeyChar == '.') && (lorlaVik.Windows.Forms.Forms.GetText(sender).IndexOf('.') > -1))
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Chooses which Application.UIBindings collection TableToControl reads.
        /// </summary>
        public enum TBType { Block, TextStyle, DimStyle, Layer};

        /// <summary>
        /// formcontrol must be a ComboBox or ListBox with a non-empty Name, otherwise nothing
        /// happens. Existing items stay first, followed by the sorted table names; match is a
        /// case-insensitive substring filter, and "" keeps every name.
        /// </summary>
        public static void TableToControl(TBType tbtype, string kpath, object formcontrol, string match="")
        {
            ComboBox cb = formcontrol as ComboBox;
            ListBox lb = formcontrol as ListBox;
            // The control's Name is also the value name used for the default in Regs.
            string cname = cb != null ? cb.Name :  lb != null ?  lb.Name:"";
            if (cname == "") return;
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;

            // Items are copied out as strings because the list is later bound through DataSource,
            // which replaces the item collection.
            List<String> _items = new List<string>();
            if (cb != null && cb.Items.Count > 0)
                for (int i = 0; i < cb.Items.Count; i++)
                    _items.Add(cb.Items[i].ToString());
            if (lb != null && lb.Items.Count > 0)
                for (int i = 0; i < lb.Items.Count; i++)
                    _items.Add(lb.Items[i].ToString());

            // The default argument is "0" for layers, since layer 0 exists in every drawing, and
            // "Standard" for the other tables.
            string default_value = Regs.Get(kpath, cname, tbtype == TBType.Layer? "0": "Standard", RegTFType.YesNo);

            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                DataItemCollection dc = null;
                // The enum has exactly four members and each one is covered here, so dc is set for
                // every TBType value.
                if (tbtype == TBType.Layer) dc = Application.UIBindings.Collections.Layers;
                else if (tbtype == TBType.DimStyle) dc = Application.UIBindings.Collections.DimensionStyles;
                else if (tbtype == TBType.TextStyle) dc = Application.UIBindings.Collections.TextStyles;
                else if (tbtype == TBType.Block) dc = Application.UIBindings.Collections.Blocks;
                List<string> vals = new List<string>();
                foreach (ICustomTypeDescriptor it in dc)
                {
                    // Each binding item exposes its table name through the "Name" property
                    // descriptor.
                    string name = (string)it.GetProperties()["Name"].GetValue(it);
                    // Block names containing '*' are anonymous or layout blocks (for example
                    // *Model_Space) and are left out.
                    if (tbtype == TBType.Block && name.Contains("*")) continue;
                    else
                    if (match == "" || name.ToUpper().Contains(match.ToUpper())) vals.Add(name);

                }
                // Only the names read from the table are sorted; the items copied from the control
                // keep their order ahead of them.
                vals.Sort();
                _items.AddRange(vals);
                tr.Commit();
            }
            if (cb != null)
            {
                cb.DataSource = _items;
                // A DropDown combo accepts free text, so the default is shown even when it is not
                // in the list; otherwise the first item is selected, and an empty list leaves
                // nothing selected.
                if (cb.Items.Contains(default_value) || cb.DropDownStyle == ComboBoxStyle.DropDown)
                    cb.Text = default_value;
                else if (cb.Items.Count > 0)
                    cb.SelectedIndex = 0;
            }
            else if (lb != null)
            {
                lb.DataSource = _items;
                if (lb.Items.Contains(default_value))
                    lb.Text = default_value;
                else if (lb.Items.Count > 0)
                    lb.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Fills a ListBox from the symbol table with this id. It tries LayerTable, DimStyleTable
        /// and TextStyleTable in that order, and any other table adds nothing. Names are appended
        /// with Items.Add in table order, unsorted, and "0" is the default argument for Regs.Get.
        /// </summary>
        public static void TableToControl1(ObjectId tableid, string kpath, System.Windows.Forms.ListBox control)
        {
            string cname = control.Name;
            string default_value = Regs.Get(kpath, cname, "0", RegTFType.YesNo);
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            bool find = false;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                LayerTable lt = tr.GetObject(tableid, OpenMode.ForRead) as LayerTable;
                if (lt != null)
                {
                    foreach (ObjectId objid in lt)
                    {
                        // Records are opened ForRead only; nothing in the table is changed.
                        LayerTableRecord ltr = tr.GetObject(objid, OpenMode.ForRead) as LayerTableRecord;
                        control.Items.Add(ltr.Name);
                        if (ltr.Name == default_value) find = true;
                    }
                }
                else
                {
                    DimStyleTable dimt = tr.GetObject(tableid, OpenMode.ForRead) as DimStyleTable;
                    if (dimt != null)
                    {
                        foreach (ObjectId objid in dimt)
                        {
                            DimStyleTableRecord ltr = tr.GetObject(objid, OpenMode.ForRead) as DimStyleTableRecord;
                            control.Items.Add(ltr.Name);
                            if (ltr.Name == default_value) find = true;
                        }
                    }
                    else
                    {
                        TextStyleTable tst = tr.GetObject(tableid, OpenMode.ForRead) as TextStyleTable;
                        if (tst != null)
                        {
                            foreach (ObjectId objid in tst)
                            {
                                TextStyleTableRecord ltr = tr.GetObject(objid, OpenMode.ForRead) as TextStyleTableRecord;
                                control.Items.Add(ltr.Name);
                                if (ltr.Name == default_value) find = true;
                            }
                        }
                    }


                }
                tr.Commit();
            }
            // When the default name was found it is selected by text; otherwise the first item is
            // selected, which needs at least one item in the control.
            if (find)
                control.Text = default_value;
            else
                control.SelectedIndex = 0;

        }

        /// <summary>
        /// Adds up to number entries from the kpath\&lt;Name&gt; key to the combo, with no removal
        /// of duplicates or empty entries and no default selection.
        /// </summary>
        public static void RegistryToControl(string kpath, System.Windows.Forms.ToolStripComboBox control, int number = 10)
        {

            string cname = control.Name;
            List<string> strs = Regs.GetStrings(kpath + @"\" + cname);
            if (strs.Count > 0)
            {
                for (int i = 0; i < Math.Min(strs.Count, number); i++)
                {
                    control.Items.Add(strs[i]);
                }
            }
        }
        private static void RecentFile_click(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Builds recent-file menu entries. Empty entries are skipped, and paths that do not exist
        /// get the label suffix " (Missing)". Each on_click handler receives a ToolStripMenuItem
        /// whose Text is that label.
        /// </summary>
        public static void RegistryToControl(string kpath, System.Windows.Forms.ToolStripMenuItem control, System.EventHandler on_click, int number = 10)
        {

            string cname = control.Name;
            List<string> strs = Regs.GetStrings(kpath + @"\" + cname);
            if (strs.Count > 0)
            {
                for (int i = 0; i < Math.Min(strs.Count, number); i++)
                {
                    if (strs[i] == "") continue;
                    if (!System.IO.File.Exists(strs[i])) strs[i] += " (Missing)";
                    ToolStripMenuItem ts = new ToolStripMenuItem(strs[i], null, on_click);
                    // Each item is inserted at index 0, so the display order is reversed: stored
                    // 00, 01, 02 appear as 02, 01, 00 above any existing items.
                    control.DropDownItems.Insert(0, ts);
                }
            }

        }
        /// <summary>
        /// Puts the default first if it is absent, then up to number non-empty stored entries that
        /// are not already listed, and selects the default by text. The returned list is the full
        /// stored list, not the truncated one: with 15 stored and number 10, all 15 come back.
        /// </summary>
        public static List<string> RegistryToControl(string kpath, System.Windows.Forms.ComboBox control, string initval, int number = 10)
        {

            string cname = control.Name;
            string default_value = Regs.Get(kpath, cname, initval, RegTFType.YesNo);
            if (!control.Items.Contains(default_value)) control.Items.Add(default_value);
            List<string> strs = Regs.GetStrings(kpath + @"\" + cname);
            if (strs.Count > 0)
            {
                for (int i = 0; i < Math.Min(strs.Count, number); i++)
                {
                    string str = strs[i];
                    if (!control.Items.Contains(str) && str != "") control.Items.Add(str);
                }
            }
            control.Text = default_value;
            return strs;
        }
        /// <summary>
        /// Same as the ComboBox overload but returns nothing; setting Text at the end selects the
        /// ListBox item equal to the default.
        /// </summary>
        public static void RegistryToControl(string kpath, System.Windows.Forms.ListBox control, string initval, int number = 10)
        {

            string cname = control.Name;
            string default_value = Regs.Get(kpath, cname, initval, RegTFType.YesNo);
            if (!control.Items.Contains(default_value)) control.Items.Add(default_value);
            List<string> strs = Regs.GetStrings(kpath + @"\" + cname);
            if (strs.Count > 0)
            {
                for (int i = 0; i < Math.Min(strs.Count, number); i++)
                {
                    string str = strs[i];
                    if (!control.Items.Contains(str) && str!= "")
                        control.Items.Add(str);
                }
            }
            control.Text = default_value;
        }

        /// <summary>
        /// Pushes last onto a most-recent list of number slots and also stores it directly under
        /// kname. With number 3, the loop copies "01" to "02" and then "00" to "01", and after that
        /// "00" receives last. Going from the top down copies each entry before it is overwritten.
        /// Duplicates are not removed, and slots not yet written are read back as "".
        /// </summary>
        public static void ControlToRegistry(string kpath, string kname, string last, int number = 10)
        {
            Regs.Set(kpath, kname, last, RegTFType.YesNo);
            for (int i = number - 1; i > 0; i--)
            {
                Regs.Set(kpath + @"\" + kname, i.ToString("00"), Regs.Get(kpath + @"\" + kname, (i - 1).ToString("00"), "", RegTFType.YesNo), RegTFType.YesNo);
            }
            Regs.Set(kpath + @"\" + kname, "00", last, RegTFType.YesNo);
        }

        /// <summary>
        /// The old subkey is deleted first, so a shorter item list also shrinks the stored history.
        /// Items are saved in display order up to number (30 by default). With no items, the
        /// history is cleared and the direct value is left unchanged.
        /// </summary>
        public static void ControlToRegistry(string kpath, System.Windows.Forms.ComboBox control, int number = 30)
        {

            string cname = control.Name;
            Regs.DeletePath(kpath + @"\" + cname);
            if (control.Items.Count > 0)
            {
                string default_value = control.Text;
                Regs.Set(kpath, cname, default_value, RegTFType.YesNo);
                for (int i = 0; i < Math.Min(control.Items.Count, number); i++)
                    Regs.Set(kpath + @"\" + cname, i.ToString("00"), control.Items[i].ToString(), RegTFType.YesNo);
            }
        }

        /// <summary>
        /// Unlike the ComboBox overload, an empty ListBox changes nothing; otherwise the current
        /// text is stored, the subkey is cleared, and up to number items are written as "00", "01"
        /// and so on.
        /// </summary>
        public static void ControlToRegistry(string kpath, System.Windows.Forms.ListBox control, int number = 10)
        {

            string cname = control.Name;
            if (control.Items.Count > 0)
            {
                string default_value = control.Text;
                Regs.Set(kpath, cname, default_value, RegTFType.YesNo);

                Regs.DeletePath(kpath + @"\" + cname);
                for (int i = 0; i < Math.Min(control.Items.Count, number); i++)
                {
                    Regs.Set(kpath + @"\" + cname, i.ToString("00"), control.Items[i].ToString(), RegTFType.YesNo);
                }
            }
        }
        /// <summary>
        /// The PictureBox Name is the block name. Nothing happens unless Tbls.PurgeBlock returns
        /// true. In that case any cached bitmap is deleted, and UpdateIcon is called only when the
        /// block reloads from fulldwg with a non-null id, so a failed reload leaves ImageLocation
        /// pointing at a file that this call has not written.
        /// </summary>
        public static void UpdatePicture(System.Windows.Forms.PictureBox pt, string bmpfolder, string fulldwg)
        {
            string name = pt.Name;
            if (Tbls.PurgeBlock(name, true, true))
            {
                string bmpfile = bmpfolder + @"\" + name + ".bmp";
                if (File.Exists(bmpfile))
                    File.Delete(bmpfile);
                if (Tbls.InitialBlockId(name, fulldwg) != ObjectId.Null)
                {
                    Tbls.UpdateIcon(name, bmpfolder);
                }
                pt.ImageLocation = bmpfile;
                pt.Update();
            }
        }
        /// <summary>
        /// Shows the block's PreviewIcon from the block table instead of a file; ask is passed on
        /// to PurgeBlock. If the record has no preview icon, the PictureBox keeps its current
        /// image.
        /// </summary>
        public static void UpdatePicture(System.Windows.Forms.PictureBox pt, string fulldwg, bool ask)
        {
            string name = pt.Name;
            if (Tbls.PurgeBlock(name, ask, true))
            {
                if (Tbls.InitialBlockId(name, fulldwg) != ObjectId.Null)
                {
                    Document doc = Application.DocumentManager.MdiActiveDocument;
                    Database db = doc.Database;
                    using (Transaction tr = db.TransactionManager.StartTransaction())
                    {
                        BlockTable blks = tr.GetObject(db.BlockTableId, OpenMode.ForRead) as BlockTable;
                        // Has is checked first because the BlockTable indexer throws for a missing
                        // name.
                        if (blks.Has(name))
                        {
                            BlockTableRecord blkrcd = tr.GetObject(blks[name], OpenMode.ForRead) as BlockTableRecord;
                            if (blkrcd.HasPreviewIcon)
                            {
                                pt.Image = blkrcd.PreviewIcon;
                                pt.Update();
                            }
                        }
                        tr.Commit();
                    }
                }
            }
        }

        /// <summary>
        /// Overload that uses the PictureBox Name as the block name.
        /// </summary>
        public static void PictureReload1(System.Windows.Forms.PictureBox ptBlockName, string bmpfolder, string fulldwg)
        {
            string BlockName = ptBlockName.Name;
            PictureReload1(ptBlockName,BlockName,bmpfolder,fulldwg);
        }

        /// <summary>
        /// Unlike UpdatePicture, UpdateIcon and the image refresh run whatever PurgeBlock returns,
        /// so a block that was not reloaded still gets its icon regenerated and displayed.
        /// </summary>
        public static void PictureReload1(System.Windows.Forms.PictureBox ptBlockName,  string BlockName,string bmpfolder, string fulldwg)
        {
            string fullbmp = bmpfolder + @"\" + BlockName + ".bmp";
            if (Tbls.PurgeBlock(BlockName, true, true)) Tbls.InitialBlockId(BlockName, fulldwg);
            Tbls.UpdateIcon(BlockName, bmpfolder);
            ptBlockName.ImageLocation = fullbmp;
            ptBlockName.Update();
        }
        /// <summary>
        /// Skips PurgeBlock and calls InitialBlockId directly before regenerating the icon.
        /// </summary>
        public static void PictureReloadWithoutPurge1(System.Windows.Forms.PictureBox ptname, string blkname, string bmpfolder, string fulldwg)
        {
            string fullbmp = bmpfolder + @"\" + blkname + ".bmp";
            Tbls.InitialBlockId(blkname, fulldwg);
            Tbls.UpdateIcon(blkname, bmpfolder);
            ptname.ImageLocation = fullbmp;
            ptname.Update();
        }

        /// <summary>
        /// Tries three sources in order: an existing cached bitmap, then ExtractThumbnail from the
        /// current drawing (called only when the file is absent), then ExtractThumbnailF from
        /// fulldwg. grayF applies only to the last source, so cached or first-extracted images are
        /// shown in colour.
        /// </summary>
        public static void PictureLoadF(System.Windows.Forms.PictureBox ptname, string blkname, string bmpfolder, string fulldwg, bool grayF)
        {
            string fullbmp = bmpfolder + @"\" + blkname + ".bmp";
            if (File.Exists(fullbmp) || Tbls.ExtractThumbnail(blkname, bmpfolder))
            {
                ptname.ImageLocation = fullbmp;
                ptname.Update();
            }
            else
            {
                if (Tbls.ExtractThumbnailF(blkname, fulldwg, bmpfolder))
                {
                    if (grayF)
                    {
                        // Sets Image rather than ImageLocation, so the grey bitmap is held in
                        // memory instead of being read from the file.
                        ptname.Image = MakeGrayscale(fullbmp);
                    }
                    else
                    {
                        ptname.ImageLocation = fullbmp;
                        ptname.Update();
                    }
                }
            }
        }

        /// <summary>
        /// The extraction result is ignored, and ImageLocation is set whether or not the file was
        /// produced.
        /// </summary>
        public static void PictureLoad(System.Windows.Forms.PictureBox ptname, string blkname, string bmpfolder, string fulldwg)
        {
            string fullbmp = bmpfolder + @"\" + blkname + ".bmp";
            Tbls.ExtractThumbnail(blkname, fulldwg, bmpfolder);
            ptname.ImageLocation = fullbmp;
            ptname.Update();
        }

        /// <summary>
        /// Any exception is written through EDs.WriteLine instead of propagating to the form.
        /// </summary>
        public static void PictureLoad(System.Windows.Forms.PictureBox ptname, string blkname, string bmpfolder)
        {
            try
            {
                string fullbmp = bmpfolder + @"\" + blkname + ".bmp";
                Tbls.ExtractThumbnail(blkname, bmpfolder);
                ptname.ImageLocation = fullbmp;
                ptname.Update();
            }
            catch (Exception ex) { lorlaVik.AutoCad.EDs.WriteLine(ex.Message, ""); }
        }
        /// <summary>
        /// If the bitmap file is missing, the Bitmap constructor inside MakeGrayscale throws
        /// ArgumentException, which is caught and written out like any other error.
        /// </summary>
        public static void PictureLoadGray(System.Windows.Forms.PictureBox ptname, string blkname, string bmpfolder)
        {
            try
            {
                string fullbmp = bmpfolder + @"\" + blkname + ".bmp";
                Tbls.ExtractThumbnail(blkname, bmpfolder);
                ptname.Image = MakeGrayscale(fullbmp);
            }
            catch (Exception ex) { lorlaVik.AutoCad.EDs.WriteLine(ex.Message, ""); }
        }
        /// <summary>
        /// The returned Bitmap is a new in-memory image owned by the caller, independent of the
        /// file on disk.
        /// </summary>
        public static Bitmap MakeGrayscale(string fullbmp)
        {
            // The Bitmap constructor keeps the file open, so the source is disposed once the grey
            // copy is made.
            using (Bitmap original = new Bitmap(fullbmp))
                return MakeGrayscale(original);
        }


        /// <summary>
        /// Each pixel becomes the unweighted mean of R, G and B with integer division: (200, 100,
        /// 30) gives 330 / 3 = 110. Color.FromArgb with three arguments is fully opaque, so
        /// transparent pixels become opaque grey. GetPixel and SetPixel run once per pixel, so the
        /// cost grows with width times height.
        /// </summary>
        public static Bitmap MakeGrayscale(Bitmap original)
        {
            //create a blank bitmap the same size as original
            Bitmap newBitmap = new Bitmap(original.Width, original.Height);

            for (int i = 0; i < original.Width; i++)
            {
                for (int j = 0; j < original.Height; j++)
                {
                    Color f = original.GetPixel(i, j);
                    int red = f.R;
                    int green = f.G;
                    int blue = f.B;
                    int grey = (red + green + blue) / 3;
                    newBitmap.SetPixel(i, j, Color.FromArgb(grey, grey, grey));

                }
            }

            return newBitmap;
        }

        /// <summary>
        /// 将pictureBox中的图像灰化
        /// </summary>
        /// <param name="ptname"></param>
        private static void Grayscale(System.Windows.Forms.PictureBox ptname)
        {
            // Copying into a new Bitmap gives MakeGrayscale a Bitmap to read with GetPixel,
            // whatever kind of Image the PictureBox holds.
            Bitmap newBitmap = new Bitmap(ptname.Image);
            newBitmap = MakeGrayscale(newBitmap);

            //display the grayscale version of the image in the PictureBox
            ptname.Image = newBitmap;
        }


    }



}
