/*
 * Walks a WPF element tree and attaches click handlers that send drawing commands to the active
 * AutoCAD document. Each Assign method recurses through container children. On a leaf Image, Label
 * or button whose type matches exactly, it sets a hand cursor and subscribes a handler, provided
 * either an explicit command was given or the element name passes a CMD check. Without an explicit
 * command, the handler builds one from the element name through CMDShortenName at click time. The
 * variants differ in how they reach the editor: RunCmdAsync queues text with SendStringToExecute,
 * RunCmd calls Editor.Command, and AssignCMDOld either closes a host window first or runs inside
 * ExecuteInCommandContextAsync.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using System.Runtime.CompilerServices;
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using App = Autodesk.AutoCAD.ApplicationServices;
using lorlaVik.Controls;
using System.Collections.Generic;

namespace lorlaVik.AutoCad
{
    /// <summary>
    /// Extension helpers that wire WPF controls to drawing commands. Recursion only enters panels
    /// whose exact type is Grid or WrapPanel (AssignCMDAsync also StackPanel and ScrollViewer), so
    /// subclasses of those panels and other containers are not walked.
    /// </summary>
    public static class cmdUtils
    {
        /// <summary>
        /// Turns a control name into command text by handing the listed prefixes and CMD markers to
        /// Rem and putting "_." in front, which makes AutoCAD take the untranslated, built-in
        /// command. For example, if Rem strips BT_, the name BT_LINE yields _.LINE.
        /// </summary>
        private static string CMDShortenName(string name)
        {
            return "_." + name.Rem(new string[] { "CB_", "LB_", "BT_", "PT_", "CMD1", "CMD2", "CMD" });
        }

        /// <summary>
        /// Recurses into Grid and WrapPanel children, handing each the same kpath; only TextBox
        /// leaves reach the last branch.
        /// </summary>
        public static void SaveUpdate(this UIElement gr, string kpath)
        {
            Type[] ces = new List<Type>() { typeof(TextBox), typeof(Button) }.ToArray();
            if (gr.GetType() == typeof(Grid)) foreach (UIElement grr in (gr as Grid).Children) SaveUpdate(grr, kpath);
            else if (gr.GetType() == typeof(WrapPanel)) foreach (UIElement grr in (gr as WrapPanel).Children) SaveUpdate(grr, kpath);
            else if (gr as TextBox is TextBox tb) { 
            }
        }


        /// <summary>
        /// Runs cmd on the active document's editor through Editor.Command and returns quietly when
        /// no document is open. The receiver only makes this an extension call and is not read.
        /// </summary>
        public static void RunCmd(this UIElement i, string cmd)
        {
            App.Document d = App.Core.Application.DocumentManager.MdiActiveDocument;
            if (d == null) return;
            Autodesk.AutoCAD.EditorInput.Editor ed = d.Editor;
            ed.Command(cmd);
        }

        public static void RunCmdAsync(this UIElement i, string cmd = "")
        {
            App.DocumentCollection dm = App.Core.Application.DocumentManager;
            App.Document doc = dm.MdiActiveDocument;
            if (doc == null)
                return;
            // A trailing space is added when missing because the command line treats a space as
            // Enter, so the queued text actually runs. The false flags leave the document
            // unactivated, do not wrap up an inactive document and do not echo the string.
            doc.SendStringToExecute(cmd.Right(1) != " " ? cmd + " " : cmd, false, false, false);
        }

        public static void AssignCMDAsync(this UIElement gr, string cmd = "", string tooltip = "")
        {
            // Leaves are matched by exact type against this list, so a Button subclass other than
            // DarkButton falls through untouched.
            Type[] ces = new List<Type>() { typeof(Label), typeof(DarkButton),typeof(Button) }.ToArray();
            // Recursive calls pass cmd but not tooltip, so a tooltip is only applied when gr
            // itself is the leaf. An empty cmd lets each child derive its own command from its
            // name.
            if (gr.GetType() == typeof(Grid)) foreach (UIElement grr in (gr as Grid).Children) AssignCMDAsync(grr, cmd);
            else if (gr.GetType() == typeof(WrapPanel)) foreach (UIElement grr in (gr as WrapPanel).Children) AssignCMDAsync(grr, cmd);
            else if (gr.GetType() == typeof(StackPanel)) foreach (UIElement grr in (gr as StackPanel).Children) AssignCMDAsync(grr, cmd);
            else if (gr.GetType() == typeof(ScrollViewer) && (gr as ScrollViewer).Content is UIElement svc) AssignCMDAsync(svc, cmd);
            else if (gr.GetType() == typeof(Image) && gr as Image is Image i && (cmd != "" || i.Name.Any(new[] { "CMD" })))
            {
                // Only the tooltip assignment is under the if; the hand cursor is set in every
                // case.
                if (tooltip.Length > 0) i.ToolTip = tooltip; i.Cursor = Cursors.Hand;
                // When cmd is empty the name is read when the click happens, so renaming after
                // assignment changes the command. Calling this twice on the same tree subscribes
                // twice and queues the command twice per click.
                i.MouseLeftButtonUp += (s, e) => RunCmdAsync(i, cmd == "" ? CMDShortenName(i.Name) : cmd);
            }
            else if (ces.Contains(gr.GetType()) && gr as Control is Control c && (cmd != "" || c.Name.Any(new[] { "CMD" })))
            {
                if (tooltip.Length > 0) c.ToolTip = tooltip;
                c.Cursor = Cursors.Hand;
                // DarkButton is tested before Button so that a DarkButton gets its handler on its
                // own Click event.
                DarkButton db = c as DarkButton;
                if (db is DarkButton)
                {
                    db.Click += (s, e) => RunCmdAsync(db, cmd == "" ? CMDShortenName(db.Name) : cmd);
                }
                else if (c as Button is Button b)
                {
                    b.Click += (s, e) => RunCmdAsync(b, cmd == "" ? CMDShortenName(b.Name) : cmd);
                }
                else if (c as Label is Label l)
                {
                    l.MouseLeftButtonUp += (s, e) => RunCmdAsync(l, cmd == "" ? CMDShortenName(l.Name) : cmd);
                }
            }
        }

        /// <summary>
        /// Same walk as AssignCMDAsync without StackPanel, ScrollViewer or DarkButton support. The
        /// name test here is a case-insensitive substring check, so "btCmdLine" qualifies, and
        /// handlers call the synchronous RunCmd instead of queuing text.
        /// </summary>
        public static void AssignCMDNoneAsync(this UIElement gr, string cmd = "", string tooltip = "")
        {
            Type[] ces = new List<Type>() { typeof(Label), typeof(Button) }.ToArray();
            if (gr.GetType() == typeof(Grid)) foreach (UIElement grr in (gr as Grid).Children) AssignCMDNoneAsync(grr, cmd);
            else if (gr.GetType() == typeof(WrapPanel)) foreach (UIElement grr in (gr as WrapPanel).Children) AssignCMDNoneAsync(grr, cmd);
            else if (gr.GetType() == typeof(Image) && gr as Image is Image i && (cmd != "" || i.Name.ToUpper().Contains("CMD")))
            {
                if (tooltip.Length > 0) i.ToolTip = tooltip; i.Cursor = Cursors.Hand;
                i.MouseLeftButtonUp += (s, e) => RunCmd(i, cmd == "" ? CMDShortenName(i.Name) : cmd);
            }
            else if (ces.Contains(gr.GetType()) && gr as Control is Control c && (cmd != "" || c.Name.ToUpper().Contains("CMD")))
            {
                if (tooltip.Length > 0) c.ToolTip = tooltip;
                c.Cursor = Cursors.Hand;
                if (c as Button is Button b)
                {
                    b.Click += (s, e) => RunCmd(b, cmd == "" ? CMDShortenName(b.Name) : cmd);
                }
                else if (c as Label is Label l)
                {
                    l.MouseLeftButtonUp += (s, e) => RunCmd(l, cmd == "" ? CMDShortenName(l.Name) : cmd);
                }
            }
        }

        /// <summary>
        /// rootparent selects the handler style. With a Window, clicks close it and call
        /// Editor.Command directly. Otherwise clicks await the command inside the document's
        /// command context.
        /// </summary>
        public static void AssignCMDOld(this UIElement gr, object rootparent = null, string cmd = "") //Loads all cmds for UI + for the blank ones, loads clicked Name- they should all have cmd names!!
        {
            // A rootparent that is not a Window also yields null and so selects the async path.
            Window wd = rootparent != null ? rootparent as Window : null;
            Type[] ces = new List<Type>() { typeof(Label), typeof(Button) }.ToArray();
            if (gr.GetType() == typeof(Grid)) foreach (UIElement grr in (gr as Grid).Children) AssignCMDOld(grr, rootparent, cmd);
            else if (gr.GetType() == typeof(WrapPanel)) foreach (UIElement grr in (gr as WrapPanel).Children) AssignCMDOld(grr, rootparent, cmd);
            else if (gr.GetType() == typeof(Image) && gr as Image is Image i && (cmd != "" || i.Name.ToUpper().Contains("CMD")))
            {
                i.Cursor = Cursors.Hand;
                if (wd != null)
                {
                    // The window is hidden and closed before the document lookup, so it closes
                    // even when no document is active and the command is skipped.
                    i.MouseLeftButtonUp += (s, e) => { wd.Hide(); wd.Close(); App.Document d = App.Core.Application.DocumentManager.MdiActiveDocument; if (d == null) return;
                        Autodesk.AutoCAD.EditorInput.Editor ed = d.Editor; ed.Command(cmd == ""? CMDShortenName(i.Name) : cmd);
                    };
                }
                else
                {
                    i.MouseLeftButtonUp += async (s, e) =>
                    {
                        App.DocumentCollection dm = App.Core.Application.DocumentManager;
                        App.Document doc = dm.MdiActiveDocument;
                        if (doc == null)
                            return;
                        Autodesk.AutoCAD.EditorInput.Editor ed2 = doc.Editor;
                        // ExecuteInCommandContextAsync runs the lambda in the active document's
                        // command context, where Editor.CommandAsync can be awaited; the editor
                        // captured just before is the one used.
                        await dm.ExecuteInCommandContextAsync(async obj => {
                            await ed2.CommandAsync(cmd == "" ? CMDShortenName(i.Name) : cmd);
                        }, null);
                    };
                }
            }
            else if (ces.Contains(gr.GetType()) && gr as Control is Control c && (cmd != "" || c.Name.ToUpper().Contains("CMD")))
            {
                
                c.Cursor = Cursors.Hand;
                if (c as Button is Button b)
                {
                    if (wd != null)
                    {
                        b.Click += (s, e) => { wd.Hide(); wd.Close(); App.Document d = App.Core.Application.DocumentManager.MdiActiveDocument; if (d == null) return;
                            Autodesk.AutoCAD.EditorInput.Editor ed = d.Editor; ed.Command(cmd == "" ? CMDShortenName(b.Name) : cmd);
                        };
                    }
                    else
                    {
                        b.Click += async (s, e) =>
                        {
                            App.DocumentCollection dm = App.Core.Application.DocumentManager;
                            App.Document doc = dm.MdiActiveDocument;
                            if (doc == null)
                                return;
                            Autodesk.AutoCAD.EditorInput.Editor ed2 = doc.Editor;
                            // The command text is printed first and then derived again for
                            // execution, so both show the same name-based or explicit command.
                            EDs.Princ("Run command: " + (cmd == "" ? CMDShortenName(b.Name) : cmd));
                            await dm.ExecuteInCommandContextAsync(async obj => {
                                await ed2.CommandAsync(cmd == "" ? CMDShortenName(b.Name) : cmd);
                            }, null);
                        };
                    }
                }
                else if (c as Label is Label l)
                {
                    if (wd != null)
                    {
                        l.MouseLeftButtonUp += (s, e) => { wd.Hide(); wd.Close(); App.Document d = App.Core.Application.DocumentManager.MdiActiveDocument; if (d == null) return;
                            Autodesk.AutoCAD.EditorInput.Editor ed = d.Editor; ed.Command(cmd == "" ? CMDShortenName(l.Name) : cmd);
                        };
                    }
                    else
                    {
                        // Mirrors the Image path: on click the document is resolved, then the
                        // command is awaited in command context.
                        l.MouseLeftButtonUp += async (s, e) =>
                        {
                            App.DocumentCollection dm = App.Core.Application.DocumentManager;
                            App.Document doc = dm.MdiActiveDocument;
                            if (doc == null)
                                return;
                            Autodesk.AutoCAD.EditorInput.Editor ed2 = doc.Editor;
                            await dm.ExecuteInCommandContextAsync(async obj => {
                                await ed2.CommandAsync(cmd == "" ? CMDShortenName(l.Name) : cmd);
                            }, null);
                        };
                    }
                }
            }
        }
    }
}
