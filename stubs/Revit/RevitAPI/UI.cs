// A plain stand-in for Revit's UI API (RevitAPIUI.dll), written for this project: only the members lanroRia
// calls. The ribbon is kept in memory for the runner; dialogs and picks are shown as text on standard
// output and answered, as a user would, by lines from standard input (or the runner's answers). Not the maker's code.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI.Selection;

namespace Autodesk.Revit.UI
{
    /// <summary>Where the user's answers come from: standard input unless the runner hands in another reader.</summary>
    internal static class User
    {
        internal static System.IO.TextReader Input = Console.In;
    }

    public enum Result { Succeeded, Failed, Cancelled }

    public interface IExternalApplication
    {
        Result OnStartup(UIControlledApplication application);
        Result OnShutdown(UIControlledApplication application);
    }

    public interface IExternalCommand
    {
        Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements);
    }

    public class UIControlledApplication
    {
        internal readonly Dictionary<string, List<RibbonPanel>> Tabs = new Dictionary<string, List<RibbonPanel>>();

        public void CreateRibbonTab(string tabName)
        {
            if (Tabs.ContainsKey(tabName)) throw new ArgumentException("The tab \"" + tabName + "\" already exists.");
            Tabs[tabName] = new List<RibbonPanel>();
        }

        public RibbonPanel CreateRibbonPanel(string tabName, string panelName)
        {
            var panel = new RibbonPanel { Name = panelName };
            Tabs[tabName].Add(panel);
            return panel;
        }
    }

    public class RibbonItemData
    {
        internal RibbonItemData(string name, string text) { Name = name; Text = text; }
        internal readonly string Name, Text;
        public string ToolTip { get; set; }
    }

    public class PushButtonData : RibbonItemData
    {
        internal readonly string AssemblyName, ClassName;
        public PushButtonData(string name, string text, string assemblyName, string className) : base(name, text)
        {
            AssemblyName = assemblyName; ClassName = className;
        }
    }

    public class RibbonItem
    {
        internal RibbonItemData Data;
    }

    public class PushButton : RibbonItem
    {
        public System.Windows.Media.ImageSource LargeImage { get; set; }
    }

    public class RibbonPanel
    {
        internal string Name;
        internal readonly List<RibbonItem> Items = new List<RibbonItem>();

        public RibbonItem AddItem(RibbonItemData data)
        {
            var item = data is PushButtonData ? new PushButton { Data = data } : new RibbonItem { Data = data };
            Items.Add(item);
            return item;
        }

        public void AddSeparator() { }
    }

    public enum TaskDialogCommonButtons { None = 0 }
    public enum TaskDialogCommandLinkId { CommandLink1 = 1, CommandLink2 }
    public enum TaskDialogResult { CommandLink1 = 1, CommandLink2, Close }

    public class TaskDialog
    {
        readonly string title;
        readonly List<string> links = new List<string>();

        public TaskDialog(string title) { this.title = title; }
        public string MainInstruction { get; set; }
        public string MainContent { get; set; }
        public TaskDialogCommonButtons CommonButtons { get; set; }

        public void AddCommandLink(TaskDialogCommandLinkId id, string text)
        {
            while (links.Count < (int)id) links.Add(null);
            links[(int)id - 1] = text;
        }

        public static TaskDialogResult Show(string title, string mainInstruction)
        {
            Console.WriteLine("[TaskDialog] " + title + ": " + mainInstruction);
            return TaskDialogResult.Close;
        }

        /// <summary>The answer is a link's number or text; anything else closes the dialog.</summary>
        public TaskDialogResult Show()
        {
            Console.WriteLine("[TaskDialog] " + title + ": " + MainInstruction + " " + MainContent);
            for (int i = 0; i < links.Count; i++) if (links[i] != null) Console.WriteLine("  " + (i + 1) + ". " + links[i]);
            string answer = User.Input.ReadLine()?.Trim();
            Console.WriteLine("  > " + answer);
            int n = links.FindIndex(l => l != null && l == answer) + 1;
            if (n == 0 && int.TryParse(answer, out int k) && k >= 1 && k <= links.Count && links[k - 1] != null) n = k;
            return n == 0 ? TaskDialogResult.Close : (TaskDialogResult)n;
        }
    }

    public class ExternalCommandData
    {
        internal ExternalCommandData(UIApplication app) { Application = app; }
        public UIApplication Application { get; }
    }

    public class UIApplication
    {
        internal UIApplication(UIDocument uidoc) { ActiveUIDocument = uidoc; }
        public UIDocument ActiveUIDocument { get; }
    }

    public class UIDocument
    {
        internal UIDocument(Document doc) { Document = doc; Selection = new Selection.Selection(doc); }
        public Document Document { get; }
        public Selection.Selection Selection { get; }
    }
}

namespace Autodesk.Revit.UI.Selection
{
    public enum ObjectType { Element }

    public interface ISelectionFilter
    {
        bool AllowElement(Element elem);
        bool AllowReference(Reference reference, XYZ position);
    }

    public class Selection
    {
        readonly Document doc;
        internal Selection(Document doc) { this.doc = doc; }

        /// <summary>
        /// The answer lists element ids; an empty answer or "*" is a window drawn over the whole model. Only
        /// elements that the filter allows are picked.
        /// </summary>
        public IList<Reference> PickObjects(ObjectType objectType, ISelectionFilter filter, string statusPrompt)
        {
            Console.WriteLine("[Pick] " + statusPrompt);
            string answer = User.Input.ReadLine()?.Trim() ?? "";
            Console.WriteLine("  > " + answer);
            // Only elements drawn in the view, those with geometry, can be picked.
            IEnumerable<Element> offered = new FilteredElementCollector(doc).Where(e => e.GetSolid() != null);
            if (answer != "" && answer != "*")
            {
                var ids = answer.Split(new[] { ' ', ',' }, StringSplitOptions.RemoveEmptyEntries).Select(long.Parse).ToList();
                offered = offered.Where(e => ids.Contains(e.Id.Value));
            }
            return offered.Where(filter.AllowElement).Select(e => new Reference(e.Id)).ToList();
        }
    }
}
