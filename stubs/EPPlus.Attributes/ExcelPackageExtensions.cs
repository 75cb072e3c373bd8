// Stands in for EPPlus 5+ members the code calls on the served EPPlus 4.5.3.3: ExcelPackage.License, SaveAs(string),
// and LoadFromCollection / LoadFromDictionaries that honour the OfficeOpenXml.Attributes column attributes.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using OfficeOpenXml.Attributes;
using OfficeOpenXml.Table;

namespace OfficeOpenXml
{
    /// <summary>EPPlus 5's licence setting; EPPlus 4.5.3.3 needs none, so it only keeps what it is told.</summary>
    public class EPPlusLicense
    {
        public string LicenseKey { get; private set; }
        public void SetCommercial(string licenseKey) => LicenseKey = licenseKey;
    }

    public static class ExcelPackageExtensions
    {
        static readonly EPPlusLicense license = new EPPlusLicense();

        extension(ExcelPackage)
        {
            public static EPPlusLicense License => license;
        }

        extension(ExcelPackage package)
        {
            public void SaveAs(string path) => package.SaveAs(new FileInfo(path));
        }

        /// <summary>
        /// Loads the public instance properties of T as columns: [EpplusIgnore] ones left out, ordered by
        /// [EpplusTableColumn] Order (unordered ones last, in declared order), headed by its Header (else the
        /// DisplayName, else the name with _ as space), formatted with its NumberFormat. Callers use it where EPPlus 5 had LoadFromCollection.
        /// </summary>
        public static ExcelRangeBase LoadFromCollectionWithAttributes<T>(this ExcelRangeBase range, IEnumerable<T> collection, bool printHeaders, TableStyles tableStyle)
        {
            var columns = typeof(T).GetProperties(BindingFlags.Public | BindingFlags.Instance)
                .Where(p => p.GetIndexParameters().Length == 0 && p.GetCustomAttribute<EpplusIgnore>() == null)
                .Select(p => (p, a: p.GetCustomAttribute<EpplusTableColumnAttribute>()))
                .OrderBy(c => c.a?.Order ?? int.MaxValue)
                .Select(c => (header: c.a?.Header ?? c.p.GetCustomAttribute<DisplayNameAttribute>()?.DisplayName ?? c.p.Name.Replace('_', ' '),
                              get: (Func<object, object>)(o => c.p.GetValue(o)), format: c.a?.NumberFormat))
                .ToList();
            return Load(range, collection.Cast<object>().ToList(), columns, printHeaders, tableStyle);
        }

        /// <summary>Loads one row per dictionary, one column per key (keys in order of first appearance).</summary>
        public static ExcelRangeBase LoadFromDictionaries(this ExcelRangeBase range, IEnumerable<IDictionary<string, object>> items, bool printHeaders, TableStyles tableStyle)
        {
            var rows = items.ToList();
            var columns = rows.SelectMany(d => d.Keys).Distinct()
                .Select(k => (header: k, get: (Func<object, object>)(o => ((IDictionary<string, object>)o).TryGetValue(k, out var v) ? v : null), format: (string)null))
                .ToList();
            return Load(range, rows.Cast<object>().ToList(), columns, printHeaders, tableStyle);
        }

        static ExcelRangeBase Load(ExcelRangeBase range, List<object> rows, List<(string header, Func<object, object> get, string format)> columns, bool printHeaders, TableStyles tableStyle)
        {
            var ws = range.Worksheet;
            int row = range.Start.Row, col = range.Start.Column, first = row;
            if (columns.Count == 0) return null;
            if (printHeaders)
            {
                for (int c = 0; c < columns.Count; c++) ws.Cells[row, col + c].Value = columns[c].header;
                row++;
            }
            foreach (var item in rows)
            {
                for (int c = 0; c < columns.Count; c++) ws.Cells[row, col + c].Value = columns[c].get(item);
                row++;
            }
            int last = Math.Max(row - 1, first);
            for (int c = 0; c < columns.Count; c++)
                if (columns[c].format != null && last >= first + (printHeaders ? 1 : 0))
                    ws.Cells[first + (printHeaders ? 1 : 0), col + c, last, col + c].Style.Numberformat.Format = columns[c].format;
            var loaded = ws.Cells[first, col, last, col + columns.Count - 1];
            if (tableStyle != TableStyles.None)
            {
                var table = ws.Tables.Add(loaded, "");
                table.ShowHeader = printHeaders;
                table.TableStyle = tableStyle;
            }
            return loaded;
        }
    }
}
