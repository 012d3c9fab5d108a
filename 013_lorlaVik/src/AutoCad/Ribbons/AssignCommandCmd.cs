/*
 * Wraps an AutoCAD command name as a WPF ICommand that is always executable and hands the name to
 * RunCommandCmds.Run.
 */
using lorlaVik.AutoCad;
using System;
using System.Windows.Input;

using Application = Autodesk.AutoCAD.ApplicationServices.Application;

namespace lorlaVik.AutoCad.Ribbons
{
    public class AssignCommandCmd : ICommand
    {
        public string cmd = "";
        public AssignCommandCmd(string _cmd)
        {
            // "_.LINE" becomes "LINE" through the Replace; the next two checks handle a name that
            // still begins with "_" or ".".
            cmd = _cmd.Replace("_.", "").Trim();
            if (cmd.Left(1) == "_") cmd = cmd.Mid(1, 100);
            if (cmd.Left(1) == ".") cmd = cmd.Mid(1, 100);
        }

        public bool CanExecute(object parameter)
        {
            return true;
        }

        public event EventHandler CanExecuteChanged;

        public void Execute(object parameter)
        {
            RunCommandCmds.Run(cmd);
        }
    }
}
