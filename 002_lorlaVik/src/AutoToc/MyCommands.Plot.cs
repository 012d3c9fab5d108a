using Autodesk.AutoCAD.Runtime;

namespace AutoToc
{
    public partial class MyCommands
    {
        /// <summary>The drawing-list palette's plot button (cb_ATPTcmd): the quick plot of sxCadPT.</summary>
        [CommandMethod("ATPT", CommandFlags.Redraw)]
        public void cmd_ATPT() => EVVEFEN.MyCommands.PDFPT();

        /// <summary>The drawing-list palette's batch plot button (cb_ATPBcmd): the plot of sxCadPB.</summary>
        [CommandMethod("ATPB", CommandFlags.UsePickSet | CommandFlags.Redraw)]
        public void cmd_ATPB() => EVVEFEN.MyCommands.PDFPB();
    }
}
