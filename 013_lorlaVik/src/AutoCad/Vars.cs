using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Windows.Forms;
using Autodesk.AutoCAD.Runtime;
using AppNet = Autodesk.AutoCAD.ApplicationServices.Core;

namespace lorlaVik.AutoCad {
    public static class Vars {
        /// <summary>
        /// Loops until the user picks an object whose type is listed exactly in AllowedClass
        /// (subclasses do not match) or gives a keyword. With Changeable set, an object owned by
        /// something other than the current space is accepted only when it is an
        /// AttributeReference. When ids is given, the pick or its owner must be one of those ids;
        /// the ids are highlighted during the prompt and unhighlighted on every return path.
        /// Returns the prompt status; idout is set only after the loop ends, retkword only on a
        /// keyword.
        /// </summary>
        public static PromptStatus GetNestedEntity(
            ref ObjectId idout, List<Type> AllowedClass, string kwords, 
            ref string retkword, string message = "\nSpecify entity", string rejectMess = "", bool Changeable = true, ObjectIdCollection ids = null) {
            Editor ed = Curs.Editor;
            Database db = AppNet.Application.DocumentManager.MdiActiveDocument.Database;
            PromptNestedEntityOptions peno = new PromptNestedEntityOptions(message);
            if (ids != null) SS.Hightlight(ids); 
            AddKword(kwords, peno.Keywords);

            peno.AllowNone = true;
            PromptNestedEntityResult pner;
            while (true) {
                pner = ed.GetNestedEntity(peno);
                // Inner loop runs while the pick is rejected. Each break leaves it with pner still
                // OK, meaning the pick passed the type and ownership tests.
                while ((pner.Status == PromptStatus.OK || pner.Status == PromptStatus.Keyword)) {
                    if (pner.Status == PromptStatus.Keyword) {
                        if (ids != null) SS.UnHighlight(ids);
                        retkword = pner.StringResult;
                        // A keyword returns at once and leaves idout unchanged.
                        return pner.Status; 
                    }
                    using (Transaction tr = db.TransactionManager.StartTransaction()) {
                        // The "as" cast gives null for a non-entity object, and the Contains test
                        // below would then throw.
                        Entity obj = tr.GetObject(pner.ObjectId, OpenMode.ForRead) as Entity;
                        if (AllowedClass.Contains(obj.GetType())) {
                            if (Changeable) {
                                // An object owned by something other than the current space (for
                                // example, inside a block) is treated as not changeable. Only
                                // attribute references, which the user can still edit, pass this
                                // test.
                                if (obj.OwnerId != db.CurrentSpaceId) {
                                    if (obj.GetType() == typeof(System.Attribute)) break;
                                    if (obj.GetType() == typeof(AttributeReference)) break;
                                } else break;
                            } else break;
                        }
                    }
                    // Reached when the type is not allowed or the ownership test failed. The
                    // message is written first, then the prompt is reworded before asking again.
                    ed.WriteMessage(rejectMess);
                    peno.Message = "\nSpecify other object";
                    pner = ed.GetNestedEntity(peno);
                    // A None, Cancel or keyword reply to the re-prompt ends the call without
                    // setting idout.
                    if (pner.Status != PromptStatus.OK) {
                        if (ids !=null) SS.UnHighlight(ids);
                        return pner.Status;
                    }
                }
                // After a pick passes, it must also lie within the highlighted set, either as the
                // picked id itself or as its owner. Any other status, or no ids, leaves the outer
                // loop.
                if (!(pner.Status == PromptStatus.OK && ids != null && !ids.Contains(pner.ObjectId) && !ids.Contains(Ents.OwnerId(pner.ObjectId)))) break;
                // Pluralises the message when more than one object is highlighted.
                ed.WriteMessage("\nSelect in highlighted object" + (ids.Count > 1 ? "s" : "") + " only");
            }

            // Also reached with status None, since AllowNone is set; idout then takes that
            // result's ObjectId.
            idout = pner.ObjectId;
            if (ids != null) SS.UnHighlight(ids);
            return pner.Status;
        }
        /// <summary>
        /// Empty pieces from repeated spaces are skipped, so "A  B" adds two keywords.
        /// </summary>
        private static void AddKword(string kwords, KeywordCollection kws, bool clear = false) {
            string[] kwdList = kwords.Split(' ');
            if (clear) kws.Clear();
            foreach (string kwd in kwdList) if (kwd != "") kws.Add(kwd);
        }
        /// <summary>
        /// Adds keywords from space delimited string
        /// </summary>
        /// <param name="kws">Options to which keywords are to be added</param>
        /// <param name="kwords">Space delimited keyword phrase</param>
        /// <param name="clear">Option to clear collection</param>
        public static void AddKword(this PromptPointOptions kws, string kwords, bool clear = false) { AddKword(kws.Keywords, kwords, clear); }

        /// <summary>
        /// See AddKword for PromptPointOptions
        /// </summary>
        public static void AddKword(this PromptDoubleOptions kws, string kwords, bool clear = false) { AddKword(kws.Keywords, kwords, clear); }

        /// <summary>
        /// See AddKword for PromptPointOptions
        /// </summary>
        public static void AddKword(this PromptAngleOptions kws, string kwords, bool clear = false) { AddKword(kws.Keywords, kwords, clear); }

        /// <summary>
        /// See AddKword for PromptPointOptions
        /// </summary>
        public static void AddKword(this PromptDistanceOptions kws, string kwords, bool clear = false) { AddKword(kws.Keywords, kwords, clear); }
        
        /// <summary>
        /// See AddKword for PromptPointOptions
        /// </summary>
        public static void AddKword(this PromptSelectionOptions kws, string kwords, bool clear = false) { AddKword(kws.Keywords, kwords, clear); }

        /// <summary>
        /// See AddKword for PromptPointOptions
        /// </summary>
        public static void AddKword(this JigPromptPointOptions kws, string kwords, bool clear = false) { AddKword(kws.Keywords, kwords, clear); }

        /// <summary>
        /// See AddKword for PromptPointOptions
        /// </summary>
        public static void AddKword(this JigPromptAngleOptions kws, string kwords, bool clear = false) { AddKword(kws.Keywords, kwords, clear); }

        /// <summary>
        /// See AddKword for PromptPointOptions
        /// </summary>
        public static void AddKword(this PromptEntityOptions kws, string kwords, bool clear = false) { AddKword(kws.Keywords, kwords, clear); }

        /// <summary>
        /// See AddKword for PromptPointOptions
        /// </summary>
        public static void AddKword(this PromptNestedEntityOptions kws, string kwords, bool clear = false) { AddKword(kws.Keywords, kwords, clear); }

        /// <summary>
        /// Adds space delimited keywords
        /// </summary>
        /// <param name="kws">KeywordCollection</param>
        /// <param name="kwords">Space delimited keyword phrase</param>
        /// <param name="clear">Option to clear collection</param>
        public static void AddKword(this KeywordCollection kws, string kwords, bool clear = false) {
            // Empty pieces from repeated or trailing spaces are skipped, so extra spacing adds no
            // blank keyword.
            string[] kwdList = kwords.Split(' ');
            if (clear) kws.Clear();
            foreach (string kwd in kwdList) if (kwd != "") kws.Add(kwd);
        }

        /// <summary>
        /// Retrieves and sets Registry value for point parameter.
        /// </summary>
        /// <param name="kname">Registry key</param>
        /// <param name="pt">Base point - optional</param>
        /// <returns>PromptStatus (if not OK, exit with msg.Fatal())</returns>
        public static PromptStatus GetPoint(string path, string kname, string prompt = "", object pt = null) {
            Editor ed = Curs.Editor;
            // The default prompt is built from the setting name in upper case.
            PromptPointOptions ppr = new PromptPointOptions((prompt != "" ? prompt : "\nSpecify a point " + kname.ToUpper()));
            if (pt != null) { 
                // pt must hold a boxed Point3d, or this cast throws.
                ppr.BasePoint = (Point3d)pt;
                ppr.UseBasePoint = true;
            }
            ppr.AllowNone = true;
            PromptPointResult pprr = ed.GetPoint(ppr);
            // Only an OK pick is stored, so None or Cancel keeps the earlier setting.
            if (pprr.Status == PromptStatus.OK) Regs.Set(path, kname, pprr.Value);
            return pprr.Status;
        }

        /// <summary>
        /// Retrieves and sets Registry value for keyword parameter
        /// </summary>
        /// <param name="kname">Registry key</param>
        /// <param name="kwords">Space delimited keyword phrase</param>
        /// <param name="value">Default setting</param>
        /// <returns>PromptStatus (if not OK, exit with msg.Fatal())</returns>
        public static PromptStatus Kword(string path, string kname, string kwords, string value, string prompt = "") {
            Editor ed = Curs.Editor;
            PromptKeywordOptions pkr = new PromptKeywordOptions(prompt == "" ? "\nSelect option for " + kname.ToUpper() : prompt);
            AddKword(kwords, pkr.Keywords);
            // The stored answer is added as a keyword when it is not already offered, so it can
            // stand as the default. The test is a substring match on the whole phrase: a stored
            // "Ab" is not added if kwords contains "Abc".
            if (!kwords.Contains(Regs.Get(path, kname, value))) pkr.Keywords.Add(Regs.Get(path, kname, value));
            pkr.Keywords.Default = Regs.Get(path, kname, value);
            PromptResult res = ed.GetKeywords(pkr);
            if (res.Status == PromptStatus.OK) Regs.Set(path, kname, res.StringResult);
            return res.Status;
        }

        /// <summary>
        /// Simplified input-switch for integer parameters instead of keywords
        /// </summary>
        public static PromptStatus IntSwitch(string path, string kname, string kwords, int value, string prompt = "") {
            Editor ed = Curs.Editor;
            PromptKeywordOptions pkr = new PromptKeywordOptions(prompt == "" ? "\nSelect option for " + kname.ToUpper() : prompt);
            AddKword(kwords, pkr.Keywords);
            // Same as Kword, but the stored value is an int that is turned into text for the
            // keyword list.
            if (!kwords.Contains(Regs.Get(path, kname, value).ToString())) pkr.Keywords.Add(Regs.Get(path, kname, value).ToString());
            pkr.Keywords.Default = Regs.Get(path, kname, value).ToString();
            PromptResult res = ed.GetKeywords(pkr);
            // Maths.CInt is given the original default, which is used as the fallback if the
            // chosen keyword is not a number.
            if (res.Status == PromptStatus.OK) Regs.Set(path, kname, Maths.CInt(res.StringResult, value));
            return res.Status;
        }

        /// <summary>
        /// As per Kword(), using keywords ON and OFF [to toggle a Boolean].
        /// The next input defaults to the opposite state
        /// </summary>
        public static void OnOffToggle(string path, string kname, string defaultval = "ON", string legend = "") {
            // Flips the stored state. Any stored value other than "ON" is taken as off, so it
            // becomes "ON".
            if (Regs.Get(path, kname, defaultval.ToUpper()) == "ON") Regs.Set(path, kname, "OFF");
            else Regs.Set(path, kname, "ON");
            EDs.WriteLine(kname + " = " + Regs.Get(path, kname, defaultval), "");
        }

        public static bool TrueFalseToggle(string path, string kname, bool defaultval, string PromptIfTrue = "", string PromptIfFalse = "") {
            // Inverts and stores the flag, then reports and returns the new state.
            Regs.Set(path, kname, !Regs.Get(path, kname, defaultval));
            // With no PromptIfTrue, the report reads the setting with an int default of 1 instead
            // of the bool overload.
            EDs.WriteLine(PromptIfTrue == "" ? kname + " = " + Regs.Get(path, kname, 1) : (Regs.Get(path, kname, defaultval)) ? PromptIfTrue : PromptIfFalse);
            return Regs.Get(path, kname, defaultval);
        }

        /// <summary>
        /// Retrieves and sets Registry value for double parameter 
        /// </summary>
        /// <param name="kname">Registry key</param>
        /// <param name="value">Default setting</param>
        /// <param name="AllowNone">Allow None to be selected</param>
        /// <param name="AllowZero">Allow Zero to be selected</param>
        /// <param name="AllowNegative">Allow Negative to be selected</param>
        /// <returns>PromptStatus</returns>
        public static PromptStatus Get(string path, string kname, string prompt = "", double value = 0,
            bool AllowNone = true, bool AllowZero = true, bool AllowNegative = true) {
            Editor ed = Curs.Editor;
            PromptDoubleOptions pdo = new PromptDoubleOptions((prompt != "" ? prompt : "\nEnter new value for " + kname.ToUpper()));
            // The last stored value becomes the default, so pressing Enter reuses it. value is
            // used only when nothing has been stored yet.
            pdo.DefaultValue = Regs.Get(path, kname, value);
            pdo.AllowNone = AllowNone;
            pdo.AllowNegative = AllowNegative;
            pdo.AllowZero = AllowZero;
            pdo.UseDefaultValue = true;

            PromptDoubleResult pdr = ed.GetDouble(pdo);
            if (pdr.Status == PromptStatus.OK) Regs.Set(path, kname, pdr.Value);
            return pdr.Status;
        }

        /// <summary>
        /// Retrieves and sets Registry value for distance parameter 
        /// </summary>
        /// <param name="kname">Registry key</param>
        /// <param name="pt">Base point - optional</param>
        /// <param name="value">Default setting</param>
        /// <param name="AllowNone">Allow None to be selected</param>
        /// <param name="AllowZero">Allow Zero to be selected</param>
        /// <param name="AllowNegative">Allow Negative to be selected</param>
        /// <returns>PromptStatus</returns>
        public static PromptStatus Distance(string path, string kname, string prompt = "", object pt = null, double value = 0, 
            bool AllowNone = true, bool AllowZero = true, bool AllowNegative = true) {
            Editor ed = Curs.Editor;
            PromptDistanceOptions pdo = new PromptDistanceOptions((prompt != "" ? prompt : "\nEnter new value for " + kname.ToUpper()));
            if (pt != null) {
                // pt must hold a boxed Point3d. With UseBasePoint set, the user picks a second
                // point to give the distance.
                pdo.BasePoint = (Point3d)pt;
                pdo.UseBasePoint = true;
            }
            pdo.DefaultValue = Regs.Get(path, kname, value);
            pdo.AllowNone = AllowNone;
            pdo.AllowNegative = AllowNegative;
            pdo.AllowZero = AllowZero;
            pdo.UseDefaultValue = true;

            PromptDoubleResult pdr = ed.GetDistance(pdo);
            if (pdr.Status == PromptStatus.OK) Regs.Set(path, kname, pdr.Value);
            return pdr.Status;
        }

        /// <summary>
        /// Retrieves and sets Registry value for angle parameter
        /// </summary>
        /// <param name="kname">Registry key</param>
        /// <param name="pt">Base point - optional</param>
        /// <param name="value">Default setting</param>
        /// <param name="AllowNone">Allow None to be selected</param>
        /// <param name="AllowZero">Allow Zero to be selected</param>
        /// <returns>PromptStatus</returns>
        public static PromptStatus Angle(string path, string kname, string prompt = "", object pt = null, double value = 0, 
            bool AllowNone = true, bool AllowZero = true) {
            Editor ed = Curs.Editor;
            PromptAngleOptions pao = new PromptAngleOptions((prompt != "" ? prompt : "\nEnter new value for " + kname.ToUpper()));
            if (pt != null) {
                pao.BasePoint = (Point3d)pt;
                pao.UseBasePoint = true;
            }
            pao.DefaultValue = Regs.Get(path, kname, value);
            pao.AllowNone = AllowNone;
            pao.AllowZero = AllowZero;
            pao.UseDefaultValue = true;
            PromptDoubleResult pdr = ed.GetAngle(pao);
            // Stored exactly as GetAngle returns it.
            if (pdr.Status == PromptStatus.OK) Regs.Set(path, kname, pdr.Value);
            return pdr.Status;
        }

        /// <summary>
        /// Retrieves and sets Registry value for integer parameter 
        /// </summary>
        /// <param name="kname">Registry key</param>
        /// <param name="value">Default setting</param>
        /// <param name="AllowNone">Allow None to be selected</param>
        /// <param name="AllowZero">Allow Zero to be selected</param>
        /// <param name="AllowNegative">Allow Negative to be selected</param>
        /// <param name="min">Min value to be set</param>
        /// <param name="max">Max value to be set</param>
        /// <returns>PromptStatus</returns>
        public static PromptStatus GetInt(string path, string kname, string prompt = "", int value = 0, bool AllowNone = true,
            bool AllowZero = true, bool AllowNegative = true, int min = 0, int max = 0) {
            Editor ed = Curs.Editor;
            PromptIntegerOptions pio = new PromptIntegerOptions(prompt != "" ? prompt : "\nEnter new value for " + kname.ToUpper());
            // Limits apply only when min and max differ. The default 0,0 leaves the range open.
            if (max != min) {
                pio.LowerLimit = min;
                pio.UpperLimit = max;
            }
            pio.DefaultValue = Regs.Get(path, kname, value);
            pio.AllowNone = AllowNone;
            pio.AllowNegative = AllowNegative;
            pio.AllowZero = AllowZero;
            pio.UseDefaultValue = true;
            PromptIntegerResult pir = ed.GetInteger(pio);
            if (pir.Status == PromptStatus.OK) Regs.Set(path, kname, pir.Value);
            return pir.Status;
        }

        /// <summary>
        /// Retrieves and sets Registry value for string parameter
        /// </summary>
        /// <param name="kname">Registry key</param>
        /// <param name="value">Default setting</param>
        /// <param name="AllowSpaces">Allow spaces as part of string</param>
        /// <returns>PromptStatus</returns>
        public static PromptStatus GetString(string path, string kname, string prompt = "", string value = "", bool AllowSpaces = true) {
            Editor ed = Curs.Editor;
            PromptStringOptions pso = new PromptStringOptions(prompt != "" ? prompt : "\nEnter new string for " + kname.ToUpper());
            pso.DefaultValue = Regs.Get(path, kname, value);
            // With AllowSpaces off, a space ends the input as Enter does.
            pso.AllowSpaces = AllowSpaces;
            pso.UseDefaultValue = true;
            PromptResult pr = ed.GetString(pso);
            if (pr.Status == PromptStatus.OK) Regs.Set(path, kname, pr.StringResult);
            return pr.Status;
        }

        /// <summary>
        /// Previews a table at the cursor until a point is picked. The Sort and Textsize keywords
        /// change the stored settings and restart the preview. Clipboard writes result to the
        /// command line and returns None. A failed sub-prompt returns Error. Any other status from
        /// the preview is returned as it is.
        /// </summary>
        public static PromptStatus GetTablePoint(string path, string result, ref string retstr, string header, string retkw = "Clipboard Sort Textsize", string prompt = "", bool stt = true) {
            PromptPointOptions ppo = new PromptPointOptions((prompt == "" ? "\nSpecify a point" : prompt));
            AddKword(retkw, ppo.Keywords);
            ppo.AllowNone = true;

            int sortcol = Regs.Get(path, "Sort", 0);
            string kword = "";

            // The first preview passes the caller's stt flag, but later previews always pass true.
            PromptStatus res = Jigs.InsertTableGetPoint(ppo, result, ref retstr, header, ref sortcol, ref kword, Regs.Get(path, "Textsize", 1.0), stt);
            while (res == PromptStatus.Keyword) {
                if (kword == "Sort") {
                    // Zero and positive columns are allowed and negative ones are refused. The
                    // default for the prompt is 1, but 0 is used when the setting is read before
                    // any answer is stored.
                    PromptStatus r2 = GetInt(path, "Sort", "\nSpecify sort column", 1, true, true, false, 0, 0);
                    if (r2 != PromptStatus.OK) return PromptStatus.Error;
                    sortcol = Regs.Get(path, "Sort", 1);
                }
                else if (kword == "Textsize") {
                    // Text size must be positive: zero and negative values are refused.
                    PromptStatus r2 = Get(path, "Textsize", "", 1.0, true, false, false);
                    if (r2 != PromptStatus.OK) return PromptStatus.Error;
                }
                else if (kword == "Clipboard") {
                    // Unlike the other table prompts, which copy to the Windows clipboard, this
                    // option only writes to the command line.
                    EDs.WriteLine(result);
                    return PromptStatus.None;
                }
                // Re-runs the preview with the new settings. kword is overwritten by the next
                // keyword, if any.
                res = Jigs.InsertTableGetPoint(ppo, result, ref retstr, header, ref sortcol, ref kword, Regs.Get(path, "Textsize", 1.0), true);
            }
            return res;
        }
        /// <summary>
        /// Same loop as GetTablePoint, but with a title and no sort option. Clipboard copies the
        /// header and result as text.
        /// </summary>
        public static PromptStatus GetTablePointWithTitle(string path, string result, string header, string title, string retkw = "Clipboard Textheight") {
            PromptPointOptions ppo = new PromptPointOptions("\nSpecify a point");
            AddKword(retkw, ppo.Keywords);
            ppo.AllowNone = true;
            string kword = "";
            PromptStatus res = Jigs.InsertTableGetPoint(ppo, result, header, title, ref kword, path, false);
            while (res == PromptStatus.Keyword) {
                if (kword == "Textheight") {
                    // This stores Textheight under path. The text height itself is not passed on
                    // here, but path is given to the preview.
                    PromptStatus r2 = Get(path, "Textheight", "", 1.0, true, false, false);
                    if (r2 != PromptStatus.OK) return PromptStatus.Error;
                }
                else if (kword == "Clipboard") {
                    // A newline separates the header from the result only when a header is
                    // present.
                    Clipboard.SetText(header + (header != "" ? "\n" : "") + result);
                    return PromptStatus.None;
                }
                res = Jigs.InsertTableGetPoint(ppo, result, header, title, ref kword, path, false);
            }
            return res;
        }
        /// <summary>
        /// Same as GetTablePointWithTitle, but uses the InsertRealTableGetPoint preview.
        /// </summary>
        public static PromptStatus GetRealTablePoint(string path, string result, string header, string title, string retkw = "Clipboard Textheight") {
            PromptPointOptions ppo = new PromptPointOptions("\nSpecify a point");
            AddKword(retkw, ppo.Keywords);
            ppo.AllowNone = true;
            string kword = "";
            PromptStatus res = Jigs.InsertRealTableGetPoint(ppo, result, header, title, ref kword, path, false);
            while (res == PromptStatus.Keyword) {
                if (kword == "Textheight") {
                    PromptStatus r2 = Get(path, "Textheight", "", 1.0, true, false, false);
                    if (r2 != PromptStatus.OK) return PromptStatus.Error;
                }
                else if (kword == "Clipboard") {
                    Clipboard.SetText(header + (header != "" ? "\n" : "") + result);
                    return PromptStatus.None;
                }
                res = Jigs.InsertRealTableGetPoint(ppo, result, header, title, ref kword, path, false);
            }
            return res;
        }

        /// <summary>
        /// Retrieves and sets Registry value for path and filename 
        /// </summary>
        /// <param name="kname">Registry key</param>
        /// <param name="value">Default setting</param>
        /// <param name="filter">Types of file exception allowed</param>
        /// <returns>PromptStatus</returns>
        public static PromptStatus GetPath(string path, string kname, string prompt = "", string value = "", 
            string filter = "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*") {
            Editor ed = Curs.Editor;
            PromptOpenFileOptions pfo = new PromptOpenFileOptions(prompt != "" ? prompt : "\nSelect file");
            pfo.Filter = filter;
            // Starts the dialog at the last stored file.
            value = Regs.Get(path, kname, value);
            try {
                // The Path calls throw on malformed stored paths, so the catch below leaves the
                // dialog's default start. An empty stored value gives null from GetDirectoryName,
                // so the directory becomes just "\".
                pfo.InitialDirectory = System.IO.Path.GetDirectoryName(value) + @"\";
                pfo.InitialFileName = System.IO.Path.GetFileName(value);
                pfo.TransferRemoteFiles = false;
            }
            catch { }
            PromptFileNameResult p0 = ed.GetFileNameForOpen(pfo);
            if (p0.Status == PromptStatus.OK) Regs.Set(path, kname, p0.StringResult);
            return p0.Status;
        }

        /// <summary>
        /// Retrieves and sets Registry value for save path and filename 
        /// </summary>
        /// <param name="kname">Registry key</param>
        /// <param name="value">Default setting</param>
        /// <param name="filter">Types of file exception allowed</param>
        /// <returns>Selected path and filename, or empty string</returns>
        public static string Save(string path, string kname, string prompt = "", string value = "", 
            string filter = "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*") {
            // An empty string stands for no choice: cancel, None and errors are not told apart.
            string savepath = "";
            Editor ed = Curs.Editor;
            PromptSaveFileOptions pfo = new PromptSaveFileOptions(prompt != "" ? prompt : "\nSelect file");
            pfo.Filter = filter;
            value = Regs.Get(path, kname, value);
            try {
                // Same rule for a bad or empty stored path as in GetPath.
                pfo.InitialDirectory = System.IO.Path.GetDirectoryName(value) + @"\";
                pfo.InitialFileName = System.IO.Path.GetFileName(value);
            }
            catch { }
            PromptFileNameResult p0 = ed.GetFileNameForSave(pfo);
            if (p0.Status == PromptStatus.OK) {
                Regs.Set(path, kname, p0.StringResult);
                savepath = p0.StringResult;
            }
            return savepath;
        }
    }
}
