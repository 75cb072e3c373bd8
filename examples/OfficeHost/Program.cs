// Plays the Office host for an add-in and no more: makes the stand-in application, opens the file given,
// starts the add-in as the VSTO runtime would, loads its ribbon, clicks the controls named on the command
// line in order, saves the file and prints what changed.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Linq;
using Microsoft.Office.Core;
using MSP = Microsoft.Office.Interop.MSProject;

namespace OfficeHost
{
    public static class Program
    {
        const string Usage = "OfficeHost project|powerpoint|excel <input> [options] <control>...\n" +
                             "  OfficeHost project <input.xml> [--out <output.xml>] [--select <task ID,...>] <control id>...";

        [STAThread]
        public static int Main(string[] args)
        {
            DeclineDialogs();
            if (args.Length > 0 && args[0] == "powerpoint") return PowerPointHost.Run(args.Skip(1).ToArray());
            if (args.Length > 0 && args[0] == "excel") return ExcelHost.Run(args.Skip(1).ToArray());
            if (args.Length < 2 || args[0] != "project")
            {
                Console.Error.WriteLine(Usage);
                return 2;
            }
            string input = args[1], output = null, select = null;
            var clicks = new List<string>();
            for (var i = 2; i < args.Length; i++)
            {
                if (args[i] == "--out" && i + 1 < args.Length) output = args[++i];
                else if (args[i] == "--select" && i + 1 < args.Length) select = args[++i];
                else clicks.Add(args[i]);
            }
            return RunProject(input, output ?? Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(input) + ".out.xml"), select, clicks);
        }

        /// <summary>MS Project: the stand-in application, the ElvaZa add-in and its XML ribbon.</summary>
        static int RunProject(string input, string output, string select, List<string> clicks)
        {
            MSP.Application app = new MSP.ApplicationClass();
            if (!app.FileOpen(Path.GetFullPath(input)))
            {
                Console.Error.WriteLine("Cannot open " + input);
                return 1;
            }
            var before = Path.GetTempFileName();
            MSP.Mspdi.Write((MSP.ProjectClass)app.ActiveProject, before);
            var state = MSP.ApplicationClass.State.ToDictionary(k => k.Key, k => Show(k.Value));

            var addIn = new ElvaZa.ThisAddIn(new Microsoft.Office.Tools.Factory(), new HostItems(app));
            addIn.Start();
            var ribbon = addIn.RibbonExtensibility;
            var ui = XDocument.Parse(ribbon.GetCustomUI("Microsoft.Project.Project"));
            var ribbonUI = new HostRibbonUI();
            Callback(ribbon, ui.Root, "onLoad", ribbonUI);
            // Drawing the ribbon asks the add-in for the labels, images and visibility its markup leaves to callbacks.
            foreach (var a in ui.Descendants().Attributes().Where(a => a.Name.LocalName.StartsWith("get")).ToList())
                Callback(ribbon, a.Parent, a.Name.LocalName, new HostRibbonControl((string)a.Parent.Attribute("id")));

            if (select != null)
            {
                var ids = select.Split(',').Select(int.Parse).ToList();
                // The rows of those tasks, with their Name cells, as a user's selection in the task sheet.
                app.SelectTaskField(ids[0], "Name", false);
                for (var i = 1; i < ids.Count; i++) app.SelectRow(ids[i], false, 1, null, true);
            }
            foreach (var id in clicks)
            {
                var control = ui.Descendants().FirstOrDefault(e => (string)e.Attribute("id") == id);
                Console.WriteLine("click " + id);
                if (control == null) Console.WriteLine("  no such control");
                else Callback(ribbon, control, "onAction", new HostRibbonControl(id));
            }

            app.FileSaveAs(Path.GetFullPath(output));
            addIn.Stop();
            Console.WriteLine("saved " + output);
            foreach (var s in MSP.ApplicationClass.State.Where(k => !state.TryGetValue(k.Key, out var v) || v != Show(k.Value)))
                Console.WriteLine($"  state {s.Key} = {Show(s.Value)}");
            MSP.ApplicationClass.MacrosRun.ForEach(m => Console.WriteLine("  macro " + m));
            ribbonUI.Invalidated.ForEach(c => Console.WriteLine("  ribbon invalidated " + c));
            Diff(Flatten(XDocument.Load(before).Root, ""), Flatten(XDocument.Load(output).Root, ""));
            File.Delete(before);
            return 0;
        }

        /// <summary>Calls the ribbon callback the control's attribute names, as Office does by name.</summary>
        static void Callback(object ribbon, XElement control, string attribute, object argument)
        {
            var name = (string)control.Attribute(attribute);
            if (name == null) return;
            try
            {
                var result = ribbon.GetType().GetMethod(name).Invoke(ribbon, new[] { argument });
                if (result != null) Console.WriteLine($"  {name} -> {result}");
            }
            catch (TargetInvocationException e)
            {
                Console.WriteLine($"  {name} ended in {e.InnerException.GetType().Name}: {e.InnerException.Message}");
                Console.WriteLine("  at " + e.InnerException.StackTrace?.Split('\n').FirstOrDefault()?.Trim());
            }
        }

        /// <summary>Answers every modal window the way a user who declines would: prints it, closes it with No or Cancel.</summary>
        static void DeclineDialogs()
        {
            var timer = new Timer { Interval = 200 };
            timer.Tick += (s, e) =>
            {
                foreach (var form in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                {
                    var text = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(form) ?? "";
                    var buttons = form.GetType().GetField("msgbox_buttons", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(form)?.ToString() ?? "";
                    Console.WriteLine($"  dialog [{form.Text}] {text}");
                    form.DialogResult = buttons.Contains("No") ? DialogResult.No : DialogResult.Cancel;
                }
            };
            timer.Start();
        }

        internal static string Show(object v) => v is System.Collections.IEnumerable e && !(v is string) ? string.Join(",", e.Cast<object>()) : Convert.ToString(v);

        /// <summary>Each leaf of the project file as "path = value"; items are keyed by their UID, predecessor or field id.</summary>
        static IEnumerable<string> Flatten(XElement e, string path) => !e.HasElements ? new[] { path + " = " + e.Value } :
            e.Elements().SelectMany(c => Flatten(c, path + "/" + c.Name.LocalName +
                (new[] { "UID", "PredecessorUID", "FieldID", "Number" }.Select(k => c.Element(c.Name.Namespace + k)).FirstOrDefault(k => k != null) is XElement key ? $"[{key.Value}]" : "")));

        static void Diff(IEnumerable<string> before, IEnumerable<string> after)
        {
            var b = before.ToList();
            var a = after.ToList();
            b.Except(a).ToList().ForEach(l => Console.WriteLine("  - " + l));
            a.Except(b).ToList().ForEach(l => Console.WriteLine("  + " + l));
        }

        /// <summary>What the VSTO runtime hands the add-in for GetHostItem: the host's application.</summary>
        internal sealed class HostItems : IServiceProvider
        {
            readonly object application;
            public HostItems(object application) { this.application = application; }
            public object GetService(Type serviceType) => serviceType.IsInstanceOfType(application) ? application : null;
        }
    }
}
