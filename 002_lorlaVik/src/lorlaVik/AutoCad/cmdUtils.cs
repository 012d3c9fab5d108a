/*
 * Connects WPF elements to AutoCAD commands. The AssignCMD methods walk a tree of Grid and
 * WrapPanel children recursively. For each Image, Label, Button or (in AssignCMDAsync only)
 * DarkButton that either receives an explicit command or has "CMD" in its upper-cased name, they
 * set a hand cursor and an optional tooltip and attach a click handler. When clicked, the handler
 * either sends the command straight to the Editor (RunCmd) or runs it inside the document
 * manager's command context (RunCmdAsync, Command). When no command string is given,
 * CMDShortenName builds one from the element's Name, and every handler reads the active document
 * only at click time, doing nothing when none is open.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.Controls;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace lorlaVik.AutoCad
{
    public static class cmdUtils
    {
        /// <summary>
        /// Upper-cases the name, removes every occurrence (not only leading ones) of the listed
        /// markers, and prefixes "_." so AutoCAD takes the English, built-in command. CMD1 and CMD2
        /// are removed before CMD; otherwise "CMD1" would leave a stray "1". For example,
        /// "pt_Cmd2Offset" becomes "PT_CMD2OFFSET", then "CMD2OFFSET", then "OFFSET", and finally
        /// "_.OFFSET".
        /// </summary>
        private static string CMDShortenName(string name)
        {
            return "_." + name.ToUpper().Replace("CB_", "").Replace("LB_", "").Replace("PT_", "").Replace("CMD1", "").Replace("CMD2", "").Replace("CMD", "");
        }

        /// <summary>
        /// Recurses through the children of Grid and WrapPanel, passing the same kpath down. The
        /// type test is an exact match, so a subclass of Grid or any other panel type is treated as
        /// a leaf.
        /// </summary>
        public static void SaveUpdate(this UIElement gr, string kpath)
        {
            var list = new List<Type>() { typeof(TextBox), typeof(Button) };
            if (gr.GetType() == typeof(Grid))
            {
                foreach (UIElement item in (gr as Grid).Children)
                    SaveUpdate(item, kpath);
                return;
            }
            else if (gr.GetType() == typeof(WrapPanel))
            {
                foreach (UIElement item in (gr as WrapPanel).Children)
                    SaveUpdate(item, kpath);
                return;
            }
            else
            {
                var ttext = gr as TextBox;
                if (ttext != null)
                {
                }
            }
        }
        /// <summary>
        /// Sends cmd synchronously through Editor.Command. The receiver element is not used, and
        /// the call returns without doing anything when no document is active.
        /// </summary>
        public static void RunCmd(this UIElement i, string cmd)
        {
            var doc = Application.DocumentManager.MdiActiveDocument;
            if (doc == null) return;
            var ed = doc.Editor;
            ed.Command(cmd);
        }
        /// <summary>
        /// Because this is async void, it returns to the caller at the first await, and the caller
        /// can neither await it nor catch its exceptions.
        /// </summary>
        public static async void RunCmdAsync(this UIElement i, string cmd = "")
        {
            var dm = Application.DocumentManager;
            var doc2 = dm.MdiActiveDocument;
            if (doc2 == null) return;
            var ed2 = doc2.Editor;
            // An empty cmd means the name is derived from the element, so in that case i must be a
            // Control (Image is not one) for Name to be read.
            var cmdAC = cmd == "" ? cmdUtils.CMDShortenName((i as Control).Name) : cmd;

            // The Editor is captured before the switch. The lambda then runs in the active
            // document's command context, which is where CommandAsync can be awaited from a UI
            // event handler.
            await dm.ExecuteInCommandContextAsync(async obj =>
            {
                await ed2.CommandAsync(cmdAC);
            }, null);
        }
        /// <summary>
        /// Runs each string in turn, awaiting one before the next, so the order of the commands is
        /// kept. For example, Command("", "_.REGEN") on a Label named "LB_CmdZoom" runs "_.ZOOM"
        /// and then "_.REGEN".
        /// </summary>
        public static async void Command(this UIElement i, params string[] cmds)
        {
            var dm = Application.DocumentManager;
            var doc2 = dm.MdiActiveDocument;
            if (doc2 == null) return;
            var ed2 = doc2.Editor;

            await dm.ExecuteInCommandContextAsync(async obj =>
            {
                foreach (var cmd in cmds)
                {
                    await ed2.CommandAsync(cmd == "" ? cmdUtils.CMDShortenName((i as Control).Name) : cmd);
                }
            }, null);
        }
        /// <summary>
        /// The click handlers here use RunCmdAsync. Calling this method twice on the same element
        /// adds a second handler through +=, so one click then runs the command twice.
        /// </summary>
        public static void AssignCMDAsync(this UIElement gr, string cmd = "", string tooltip = "")
        {
            // Membership is checked against the exact runtime type, so a class derived from Label
            // or Button that is not listed here is skipped.
            var list = new List<Type>() { typeof(Label), typeof(DarkButton), typeof(Button) };
            if (gr.GetType() == typeof(Grid))
            {
                // Recursive calls forward only cmd. A tooltip therefore applies only when this
                // method is called directly on a leaf element, not through a panel.
                foreach (UIElement item in (gr as Grid).Children)
                    AssignCMDAsync(item, cmd);
                return;
            }
            else if (gr.GetType() == typeof(WrapPanel))
            {
                foreach (UIElement item in (gr as WrapPanel).Children)
                    AssignCMDAsync(item, cmd);
                return;
            }
            else if (gr.GetType() == typeof(Image))
            {
                var i = gr as Image;
                if (i != null)
                    if (cmd != "" || i.Name.ToUpper().Contains("CMD"))
                    {
                        if (tooltip.Length > 0) i.ToolTip = tooltip;
                        i.Cursor = Cursors.Hand;
                        // cmd is captured by the lambda. When it is empty, the command name is
                        // rebuilt from i.Name on every click, so renaming the element later
                        // changes the command.
                        i.MouseLeftButtonUp += (s, e) => i.RunCmdAsync(cmd == "" ? CMDShortenName(i.Name) : cmd);
                    }
            }

            if (list.Contains(gr.GetType()))
            {
                var control = gr as Control;
                if (control != null)
                {
                    if (cmd != "" || control.Name.ToUpper().Contains("CMD"))
                    {
                        if (tooltip.Length > 0) control.ToolTip = tooltip;
                        control.Cursor = Cursors.Hand;
                        // DarkButton is tested before Button and returns once wired, so an element
                        // gets at most one handler from this call.
                        var db = control as DarkButton;
                        if (db != null)
                        {
                            db.Click += (s, e) => db.RunCmdAsync(cmd == "" ? CMDShortenName((db as Control).Name) : cmd);
                            return;
                        }
                        var b = control as Button;
                        if (b != null)
                        {
                            b.Click += (s, e) => b.RunCmdAsync(cmd == "" ? CMDShortenName((b as Control).Name) : cmd);
                            return;
                        }
                        var l = control as Label;
                        if (l != null)
                        {
                            // Label has no Click event, so the left mouse-up event is used
                            // instead.
                            l.MouseLeftButtonUp += (s, e) => l.RunCmdAsync(cmd == "" ? CMDShortenName((l as Control).Name) : cmd);
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Mirrors AssignCMDAsync, but the handlers call RunCmd synchronously. DarkButton is not in
        /// the list, so DarkButton elements get no handler here.
        /// </summary>
        public static void AssignCMDNoneAsync(this UIElement gr, string cmd = "", string tooltip = "")
        {
            var list = new List<Type>() { typeof(Label), typeof(Button) };
            if (gr.GetType() == typeof(Grid))
            {
                foreach (UIElement item in (gr as Grid).Children)
                    AssignCMDNoneAsync(item, cmd);
                return;
            }
            else if (gr.GetType() == typeof(WrapPanel))
            {
                foreach (UIElement item in (gr as WrapPanel).Children)
                    AssignCMDNoneAsync(item, cmd);
                return;
            }
            else if (gr.GetType() == typeof(Image))
            {
                var i = gr as Image;
                if (i != null)
                    if (cmd != "" || i.Name.ToUpper().Contains("CMD"))
                    {
                        if (tooltip.Length > 0) i.ToolTip = tooltip;
                        i.Cursor = Cursors.Hand;
                        // RunCmd is called with the resolved string, so its own empty-name
                        // fallback is never needed on this path.
                        i.MouseLeftButtonUp += (s, e) => i.RunCmd(cmd == "" ? CMDShortenName(i.Name) : cmd);
                    }
            }

            if (list.Contains(gr.GetType()))
            {
                var control = gr as Control;
                if (control != null)
                {
                    if (cmd != "" || control.Name.ToUpper().Contains("CMD"))
                    {
                        if (tooltip.Length > 0) control.ToolTip = tooltip;
                        control.Cursor = Cursors.Hand;
                        var b = control as Button;
                        if (b != null)
                        {
                            b.Click += (s, e) => b.RunCmd(cmd == "" ? CMDShortenName((b as Control).Name) : cmd);
                            return;
                        }
                        var l = control as Label;
                        if (l != null)
                        {
                            l.MouseLeftButtonUp += (s, e) => l.RunCmd(cmd == "" ? CMDShortenName((l as Control).Name) : cmd);
                        }
                    }
                }
            }
        }
        /// <summary>
        /// rootparent is used only when it is a Window. Any other object, or null, leaves r null
        /// and selects the command-context handlers instead. This variant takes no tooltip.
        /// </summary>
        public static void AssignCMDOld(this UIElement gr, object rootparent = null, string cmd = "")
        {
            // The cast with as yields null for a non-Window object, so no exception is raised.
            var r = rootparent != null ? rootparent as System.Windows.Window : null;
            var list = new List<Type>() { typeof(Label), typeof(Button) };
            if (gr.GetType() == typeof(Grid))
            {
                foreach (UIElement item in ((gr as Grid).Children))
                    AssignCMDOld(item, rootparent, cmd);
                return;
            }
            else if (gr.GetType() == typeof(WrapPanel))
            {
                foreach (UIElement item in ((gr as WrapPanel).Children))
                    AssignCMDOld(item, rootparent, cmd);
                return;
            }
            else if (gr.GetType() == typeof(Image))
            {
                var i = gr as Image;
                if (i != null)
                    if (cmd != "" || i.Name.ToUpper().Contains("CMD"))
                    {
                        i.Cursor = Cursors.Hand;
                        if (r != null)
                            i.MouseLeftButtonUp += (s, e) =>
                            {
                                // The command name is resolved before the window is hidden and
                                // closed. The active document is then read after the window is
                                // gone, and the command is sent synchronously.
                                var cmdAC = cmd == "" ? CMDShortenName(i.Name) : cmd;
                                r.Hide();
                                r.Close();
                                var doc = Application.DocumentManager.MdiActiveDocument;
                                if (doc == null) return;
                                var ed = doc.Editor;
                                ed.Command(cmdAC);
                            };
                        else
                            i.MouseLeftButtonUp += async (s, e) =>
                            {
                                var dm = Application.DocumentManager;
                                var doc2 = dm.MdiActiveDocument;
                                if (doc2 == null) return;
                                var ed2 = doc2.Editor;
                                var cmdAC = cmd == "" ? CMDShortenName(i.Name) : cmd;

                                await dm.ExecuteInCommandContextAsync(async obj =>
                                {
                                    await ed2.CommandAsync(cmdAC);
                                }, null);
                            };
                    }
            }

            if (list.Contains(gr.GetType()))
            {
                var control = gr as Control;
                if (control != null)
                {
                    if (cmd != "" || control.Name.ToUpper().Contains("CMD"))
                    {
                        control.Cursor = Cursors.Hand;
                        var b = control as Button;
                        if (b != null)
                        {
                            if (r != null)
                                b.Click += (s, e) =>
                                {
                                    var cmdAC = cmd == "" ? CMDShortenName((b as Control).Name) : cmd;
                                    r.Hide();
                                    r.Close();
                                    var doc = Application.DocumentManager.MdiActiveDocument;
                                    if (doc == null) return;
                                    var ed = doc.Editor;
                                    ed.Command(cmdAC);
                                };
                            else
                                b.Click += async (s, e) =>
                                 {
                                     var dm = Application.DocumentManager;
                                     var doc2 = dm.MdiActiveDocument;
                                     if (doc2 == null) return;
                                     var ed2 = doc2.Editor;
                                     var cmdAC = cmd == "" ? CMDShortenName((b as Control).Name) : cmd;

                                     // Only the Button path without a window passes the command
                                     // text to EDs.Princ before running it.
                                     EDs.Princ("Run command: " + cmdAC, "");
                                     await dm.ExecuteInCommandContextAsync(async obj =>
                                     {
                                         await ed2.CommandAsync(cmdAC);
                                     }, null);
                                 };
                            // Returning here skips the Label branch once the Button is wired.
                            return;
                        }
                        var l = control as Label;
                        if (l != null)
                        {
                            // Labels follow the same two-way choice as Buttons: with a window,
                            // close it and send the command synchronously; without one, run the
                            // command in the command context.
                            if (r != null)
                                l.MouseLeftButtonUp += (s, e) =>
                            {
                                var cmdAC = cmd == "" ? CMDShortenName((l as Control).Name) : cmd;
                                r.Hide();
                                r.Close();
                                var doc = Application.DocumentManager.MdiActiveDocument;
                                if (doc == null) return;
                                var ed = doc.Editor;
                                ed.Command(cmdAC);
                            };
                            else
                                l.MouseLeftButtonUp += async (s, e) =>
                                {
                                    var dm = Application.DocumentManager;
                                    var doc2 = dm.MdiActiveDocument;
                                    if (doc2 == null) return;
                                    var ed2 = doc2.Editor;
                                    var cmdAC = cmd == "" ? CMDShortenName((l as Control).Name) : cmd;

                                    await dm.ExecuteInCommandContextAsync(async obj =>
                                    {
                                        await ed2.CommandAsync(cmdAC);
                                    }, null);
                                };
                        }
                    }
                }
            }
        }
    }
}
