// PowerPoint mode of the host: the PowerPoint stand-in with a presentation, the MS Project stand-in with the schedule
// the add-in imports from, MileVo's PresentationPro add-in started as PowerPoint starts it, and its ribbon clicked.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using Microsoft.Office.Tools.Ribbon;
using MileVo;
using MSP = Microsoft.Office.Interop.MSProject;
using PowerPoint = Microsoft.Office.Interop.PowerPoint;

namespace OfficeHost
{
    public static class PowerPointHost
    {
        const string Usage = "OfficeHost powerpoint <project.xml> [--open <presentation.json>] [--out <presentation.json>] [--select all|<shape id,...>] <control name>...";

        public static int Run(string[] args)
        {
            if (args.Length < 1 || args[0].StartsWith("--"))
            {
                Console.Error.WriteLine(Usage);
                return 2;
            }
            string project = args[0], open = null, output = null, select = null;
            var clicks = new List<string>();
            for (var i = 1; i < args.Length; i++)
            {
                if (args[i] == "--open" && i + 1 < args.Length) open = args[++i];
                else if (args[i] == "--out" && i + 1 < args.Length) output = args[++i];
                else if (args[i] == "--select" && i + 1 < args.Length) select = args[++i];
                else clicks.Add(args[i]);
            }
            MSP.Application msp = new MSP.ApplicationClass();
            if (!msp.FileOpen(Path.GetFullPath(project)))
            {
                Console.Error.WriteLine("Cannot open " + project);
                return 1;
            }
            var state = MSP.ApplicationClass.State.ToDictionary(k => k.Key, k => Program.Show(k.Value));

            var app = new PowerPoint.Application();
            var pres = open == null ? app.Presentations.Add() : app.Presentations.Open(Path.GetFullPath(open));
            if (pres.Slides.Count == 0) pres.Slides.Add(1, PowerPoint.PpSlideLayout.ppLayoutBlank);
            // Selected before the add-in starts: its selection handler needs the task panes, which need WPF.
            foreach (var shape in pres.Slides[1].Shapes.Where(x => select == "all" || (select?.Split(',').Contains(x.Id.ToString()) ?? false)))
                shape.Select(Microsoft.Office.Core.MsoTriState.msoFalse);

            var addIn = new PresentationPro(new Microsoft.Office.Tools.Factory(), new Program.HostItems(app));
            try
            {
                addIn.Start();
            }
            catch (Exception e)
            {
                // Under Mono the WPF application of the add-in's startup cannot start: the host runs the start steps that can.
                Console.WriteLine($"add-in startup ended in {e.GetType().Name}: {e.Message}");
                Console.WriteLine("  (WPF is absent under Mono; the host runs the bootstrapper, default settings and window of the startup, no task panes)");
                addIn.StartBootStrap();
                addIn.Defaults = new PresentationProDefaultSettings();
                PresentationPro.PPTWindow = new ActivePowerPointWindow();
            }
            // The ribbon CreateRibbonObjects gives (Start gives none when startup failed), shown: Load raised.
            var ribbon = addIn.Ribbons.OfType<PresentationProRibbon>().FirstOrDefault();
            if (ribbon == null)
            {
                ribbon = new PresentationProRibbon();
                ribbon.RaiseLoad();
            }

            // MileVo finds MS Project open by a running process named WINPROJ: the host starts a harmless one, as the test does.
            var exe = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "OfficeHost" + Process.GetCurrentProcess().Id)).FullName, "WINPROJ");
            File.Copy("/bin/sleep", exe, true);
            using (var winproj = Process.Start(exe, "600"))
            {
                Console.WriteLine($"started a stand-in process named WINPROJ (/bin/sleep, pid {winproj.Id}): MileVo checks MS Project runs by that name");
                Click(ribbon, clicks);
                winproj.Kill();
            }
            Directory.Delete(Path.GetDirectoryName(exe), true);

            output = Path.GetFullPath(output ?? Path.ChangeExtension(open ?? project, ".out.json"));
            pres.SaveAs(output);
            Console.WriteLine("saved " + output);
            Console.Write(pres.ListShapes());
            ProjectChanges(state);
            return 0;
        }

        /// <summary>Clicks each named control as a user would and prints how it ended.</summary>
        internal static void Click(RibbonBase ribbon, IEnumerable<string> names)
        {
            foreach (var name in names)
            {
                Console.WriteLine("click " + name);
                try
                {
                    if (!ribbon.PerformClick(name)) Console.WriteLine("  no such control");
                }
                catch (Exception e)
                {
                    Console.WriteLine($"  ended in {e.GetType().Name}: {e.Message}");
                    Console.WriteLine("  " + e.StackTrace?.Split('\n').FirstOrDefault()?.Trim());
                }
            }
        }

        /// <summary>The MS Project stand-in's state (view, filter, ...) that differs from before, and the tasks selected.</summary>
        internal static void ProjectChanges(Dictionary<string, string> before)
        {
            foreach (var s in MSP.ApplicationClass.State.Where(k => !before.TryGetValue(k.Key, out var v) || v != Program.Show(k.Value)))
                Console.WriteLine($"  project state {s.Key} = {Program.Show(s.Value)}");
            var tasks = MSP.ApplicationClass.Current.ActiveSelection.Tasks?.Cast<MSP.Task>().Select(t => $"{t.ID} {t.Name}");
            Console.WriteLine("  project selection: " + string.Join(", ", tasks ?? new string[0]));
        }
    }
}
