// Excel mode of the host: the Excel stand-in with the workbook given, the MS Project stand-in with the schedule the
// find and filter work on, JalviLio's add-in started as Excel starts it, and its ribbon clicked.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.Office.Interop.Excel;
using Microsoft.Office.Tools.Ribbon;
using MSP = Microsoft.Office.Interop.MSProject;

namespace OfficeHost
{
    public static class ExcelHost
    {
        const string Usage = "OfficeHost excel <workbook.xlsx> <project.xml> [--select <range>] [--out <workbook.xlsx>] <control name>...";

        /// <summary>
        /// Returns 2 for a usage error, 1 when the project file cannot be opened, and 0 after the
        /// clicks have run and the workbook is saved.
        /// </summary>
        public static int Run(string[] args)
        {
            // The workbook and project paths are positional, so an option in either of the first
            // two slots is a usage error.
            if (args.Length < 2 || args[0].StartsWith("--") || args[1].StartsWith("--"))
            {
                Console.Error.WriteLine(Usage);
                return 2;
            }
            string select = null, output = null;
            var clicks = new List<string>();
            for (var i = 2; i < args.Length; i++)
            {
                // An option given as the last argument has no value, so it falls through and is
                // clicked as a control name.
                if (args[i] == "--select" && i + 1 < args.Length) select = args[++i];
                else if (args[i] == "--out" && i + 1 < args.Length) output = args[++i];
                else clicks.Add(args[i]);
            }
            MSP.Application project = new MSP.ApplicationClass();
            // The project is opened first, so a failure returns before any workbook is opened.
            if (!project.FileOpen(Path.GetFullPath(args[1])))
            {
                Console.Error.WriteLine("Cannot open " + args[1]);
                return 1;
            }
            var excel = new ApplicationClass();
            var book = excel.Workbooks.Open(Path.GetFullPath(args[0]));
            // The selection is made before the add-in starts, so startup already sees it.
            if (select != null) excel.Goto(select);

            var addIn = new JalviLio.ThisAddIn(new Microsoft.Office.Tools.Factory(), new Program.HostItems(excel));
            addIn.Start();
            var ribbon = addIn.Ribbons.OfType<RibbonBase>().Single();
            // Both snapshots are taken after Start, so only changes the clicks make are printed,
            // not those of startup.
            var cells = Cells(excel);
            var state = MSP.ApplicationClass.State.ToDictionary(k => k.Key, k => Program.Show(k.Value));
            PowerPointHost.Click(ribbon, clicks);

            var after = Cells(excel);
            // Without --out, book.xlsx is saved as book.out.xlsx beside it.
            book.SaveAs(Path.GetFullPath(output ?? Path.ChangeExtension(args[0], ".out.xlsx")));
            Console.WriteLine("saved " + book.FullName);
            // These are set differences of the cell strings: a changed cell prints its old line
            // with - and its new one with +.
            cells.Except(after).ToList().ForEach(c => Console.WriteLine("  - " + c));
            after.Except(cells).ToList().ForEach(c => Console.WriteLine("  + " + c));
            excel.RanMacros.ForEach(m => Console.WriteLine("  macro " + m));
            PowerPointHost.ProjectChanges(state);
            return 0;
        }

        /// <summary>Every filled cell of every open workbook as "book!sheet!R1C1 = value".</summary>
        static List<string> Cells(ApplicationClass excel) =>
            (from Workbook b in excel.Workbooks
             from Worksheet s in b.Sheets
             from Range c in s.UsedRange
             let v = (object)c.Value
             where v != null
             select $"{b.Name}!{s.Name}!R{c.Row}C{c.Column} = {v}").ToList();
    }
}
