// Short host runner for the Revit API stand-in, written for this project: it does Revit's part and no more.
// It reads an add-in's .addin manifest, creates its IExternalApplication and calls OnStartup, opens a new
// project (the few levels, families and types a structural template holds), clicks the named ribbon buttons
// in turn (running each button's IExternalCommand on that document), and prints the document.
// Dialogs are answered from standard input, one line each: a file dialog takes a path (empty cancels),
// a task dialog a link number, a pick element ids or "*" for a window over the whole model.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace RevitRunner
{
    public static class Program
    {
        const double MM = 304.8;

        // Revit hands WPF to its add-ins; under Mono the runner's own imaging types stand for PresentationCore.
        static Program()
        {
            AppDomain.CurrentDomain.AssemblyResolve += (s, e) => new AssemblyName(e.Name).Name == "PresentationCore" ? typeof(Program).Assembly : null;
        }

        public static int Main(string[] args)
        {
            if (args.Length < 1)
            {
                Console.WriteLine("usage: RevitRunner <add-in .addin manifest> [button name ...]  (dialog answers on standard input)");
                return 2;
            }
            Document doc = NewProject();
            List<Result> results = Run(doc, args[0], Console.In, args.Skip(1).ToArray());
            Print(doc);
            return results.All(r => r != Result.Failed) ? 0 : 1;
        }

        /// <summary>A new project: Level 1 at 0 and one family or type for each kind of element the template offers.</summary>
        public static Document NewProject()
        {
            var doc = new Document("Project1");
            using (var t = new Transaction(doc, "New project"))
            {
                t.Start();
                Level.Create(doc, 0);
                doc.Add(new ViewFamilyType { Name = "Structural Plan", ViewFamily = ViewFamily.StructuralPlan });
                Symbol(doc, BuiltInCategory.OST_StructuralColumns, "Concrete-Rectangular-Column", "300 x 300mm", ("b", 300), ("h", 300));
                Symbol(doc, BuiltInCategory.OST_StructuralFraming, "Concrete-Rectangular Beam", "300 x 600mm", ("b", 300), ("h", 600));
                Symbol(doc, BuiltInCategory.OST_StructuralFoundation, "Footing-Rectangular", "1800 x 1200 x 450mm",
                    ("Width", 1800), ("Length", 1200), ("Foundation Thickness", 450));
                doc.Add(new FloorType { Name = "Generic 150mm", Category = Category.Of(BuiltInCategory.OST_Floors), Structure = new CompoundStructure { Widths = { 150 / MM } } });
                doc.Add(new FloorType { Name = "Foundation Slab 300mm", IsFoundationSlab = true, Category = Category.Of(BuiltInCategory.OST_StructuralFoundation), Structure = new CompoundStructure { Widths = { 300 / MM } } });
                doc.Add(new WallType { Name = "Generic - 200mm", Thickness = 200 / MM, Category = Category.Of(BuiltInCategory.OST_Walls) });
                t.Commit();
            }
            return doc;
        }

        static void Symbol(Document doc, BuiltInCategory c, string family, string name, params (string, double)[] sizes)
        {
            var fam = doc.Add(new Family { Name = family, Category = Category.Of(c) });
            var sym = new FamilySymbol { Name = name, Family = fam, Category = fam.Category, IsActive = true };
            foreach (var (n, mm) in sizes) sym.Add(n, mm / MM);
            doc.Add(sym);
        }

        /// <summary>Starts the add-in named by the manifest and clicks each named button on the document.</summary>
        public static List<Result> Run(Document doc, string manifest, System.IO.TextReader answers, params string[] buttons)
        {
            User.Input = answers;
            XElement addIn = XDocument.Load(manifest).Root.Element("AddIn");
            string assemblyPath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(manifest)), addIn.Element("Assembly").Value);
            var app = (IExternalApplication)Assembly.LoadFrom(assemblyPath).CreateInstance(addIn.Element("FullClassName").Value);
            var ui = new UIControlledApplication();
            Console.WriteLine("OnStartup: " + app.OnStartup(ui));
            var items = ui.Tabs.SelectMany(t => t.Value.SelectMany(p => p.Items.Select(i => new { Tab = t.Key, Panel = p.Name, Item = i }))).ToList();
            foreach (var i in items) Console.WriteLine($"  [{i.Tab} / {i.Panel}] {Describe(i.Item)}");

            var results = new List<Result>();
            foreach (string name in buttons)
            {
                var data = items.Select(i => i.Item.Data).OfType<PushButtonData>().FirstOrDefault(d => d.Name == name)
                           ?? throw new ArgumentException("No ribbon button named " + name);
                Type type = Assembly.LoadFrom(data.AssemblyName).GetType(data.ClassName)
                            ?? throw new TypeLoadException("Failed to initialize the add-in command " + data.ClassName + ": the class is not in " + data.AssemblyName);
                var command = (IExternalCommand)Activator.CreateInstance(type);
                string message = "";
                Result result;
                using (AnswerFileDialogs())
                    result = command.Execute(new ExternalCommandData(new UIApplication(new UIDocument(doc))), ref message, new ElementSet());
                Console.WriteLine(name + ": " + result + (message != "" ? " " + message : ""));
                results.Add(result);
            }
            app.OnShutdown(ui);
            return results;
        }

        // Kept apart from Run: compiling a use of PushButton needs PresentationCore, resolved only once Run runs.
        static string Describe(RibbonItem item) =>
            $"{item.Data.Name} \"{item.Data.Text.Replace("\n", " ")}\" -> {(item.Data as PushButtonData)?.ClassName}{(item is PushButton && typeof(PushButton).GetProperty("LargeImage").GetValue(item) != null ? " (image)" : "")}";

        /// <summary>
        /// While a command runs, a timer watches for a modal file dialog and fills it as a user would: it types
        /// the path read from standard input into the file name box and presses Open or Save (Cancel for an
        /// empty answer). A question such as overwriting a file is answered Yes (or OK).
        /// </summary>
        static IDisposable AnswerFileDialogs()
        {
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                // Only the topmost dialog takes input.
                Form form = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal);
                if (form == null) return;
                var all = Controls(form).ToList();
                var label = all.OfType<Label>().FirstOrDefault(l => l.Text == "File name:");
                Func<string, Button> button = text => all.OfType<Button>().FirstOrDefault(b => b.Text.Replace("&", "") == text);
                if (label == null)
                {
                    Button yes = button("Yes") ?? button("OK");
                    if (yes == null) return;
                    Console.WriteLine("[Dialog] " + form.Text + " > " + yes.Text);
                    form.BeginInvoke((Action)yes.PerformClick);
                    return;
                }
                string path = User.Input.ReadLine()?.Trim();
                Console.WriteLine("[FileDialog] " + form.Text + " > " + path);
                var nameBox = all.OfType<ComboBox>().OrderBy(c => Math.Abs(c.Top - label.Top)).First();
                if (!string.IsNullOrEmpty(path)) nameBox.Text = System.IO.Path.GetFullPath(path);
                Button press = string.IsNullOrEmpty(path) ? button("Cancel") : button("Open") ?? button("Save");
                // Pressed after this tick: Save may ask a question of its own, which a later tick answers.
                form.BeginInvoke((Action)press.PerformClick);
            };
            timer.Start();
            return timer;
        }

        static IEnumerable<Control> Controls(Control c) => c.Controls.Cast<Control>().SelectMany(k => new[] { k }.Concat(Controls(k)));

        /// <summary>Every element of the document: lengths in millimetres, volumes in cubic metres.</summary>
        public static void Print(Document doc)
        {
            Console.WriteLine("Document " + doc.Title + ":");
            foreach (Element e in new FilteredElementCollector(doc))
            {
                string line = $"  {e.Id} {e.GetType().Name} [{e.Category?.Name}] \"{e.Name}\"";
                if (e is Level l) line += $" elevation {l.Elevation * MM:0.#}";
                if (e is Grid g) line += $" {g.Curve.Start} - {g.Curve.End}";
                if (e.LevelId != ElementId.InvalidElementId && !(e is Level)) line += " level \"" + doc.GetElement(e.LevelId)?.Name + "\"";
                foreach (Parameter p in e.Parameters.Where(p => p.Value is double))
                    line += $" {p.Name}={p.AsDouble() * MM:0.#}";
                BoundingBoxXYZ box = e.get_BoundingBox(null);
                if (box != null) line += $" box {box.Min} - {box.Max} volume {e.GetSolid().Volume * Math.Pow(MM / 1000, 3):0.###} m3";
                Console.WriteLine(line);
            }
            foreach (var j in doc.Joins) Console.WriteLine($"  join: {j[0].Id} cuts {j[1].Id}");
        }
    }
}
