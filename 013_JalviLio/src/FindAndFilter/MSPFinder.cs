/*
 * Looks up the text of the active Excel cell, or of each visible cell in the selection, in the
 * active Microsoft Project plan through the IMSPApp wrapper. Both public methods depend on
 * GetLookupField, which maps a header found above the active cell in its column to a Project field
 * through the lookup settings. FindCurrentSelectionInProject runs Project's Find on that field
 * with an Equals test, while FilterForCurrentSelectionInProject gathers matching tasks and filters
 * the task view by their unique IDs. Each returns a FindFilterResult giving success or the reason
 * it stopped.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using Microsoft.Office.Interop.Excel;
using MSProjectUtilities;


namespace JalviLio.FindAndFilter
{
    public partial class MSPFinder
    {
        private readonly List<LookupSetting> _lookupSettings;
        private Application _xlApp;

        public MSPFinder(List<LookupSetting> lookupSettings, IMSPApp mspApp)
        {
            _lookupSettings = lookupSettings;
            _mspApp = mspApp;
            // The Excel application comes from the add-in globals once, at construction, and
            // serves every later call.
            _xlApp = Globals.ThisAddIn.Application;
        }

        public FindFilterResult FindCurrentSelectionInProject()
        {
            var retval = FindFilterResult.SelectionNotFoundError;
            // A blank or whitespace-only cell stops before any header lookup and yields
            // NullSelectionError.
            if (!string.IsNullOrWhiteSpace(_xlApp.ActiveCell.Text))
            {
               var fe = GetLookupField();
               if (fe.HasValue)
               {
                  // The field comes from the column header and the value from the cell's displayed
                  // text; Find's boolean picks Success or SelectionNotFoundError.
                  if(_mspApp.Application.Find(Field:fe,Test: "Equals", Value: _xlApp.ActiveCell.Text))
                  {
                     retval = FindFilterResult.Success;
                  }
                  else
                  {
                     retval = FindFilterResult.SelectionNotFoundError;
                  }
               }
               else
               {
                  retval = FindFilterResult.FieldNotFoundError;
               }
            }
            else
            {
               retval = FindFilterResult.NullSelectionError;
            }

            return retval;
         }

        public FindFilterResult FilterForCurrentSelectionInProject()
        {
            // This result is kept unless the selection is empty, the header is unknown or a task matches.
            var retVal = FindFilterResult.SelectionNotFoundError;

            Worksheet _xlActiveSheet = _xlApp.ActiveSheet;
            int count = 0;
            
            // Blank visible cells are counted so that a selection holding no text at all can be
            // detected.
            foreach (Range Rng in _xlApp.Selection.SpecialCells(XlCellType.xlCellTypeVisible))
            {
               if (string.IsNullOrWhiteSpace(Rng.Text.ToString()))
               {
                  count += 1;
               }
            }
         
            // For example, three visible cells that are all blank give 3 == 3 and
            // NullSelectionError, with no header lookup.
            if (_xlApp.Selection.SpecialCells(XlCellType.xlCellTypeVisible).Count == count)
            {

               retVal = FindFilterResult.NullSelectionError;
            }
            else
            {
               var f = GetLookupField();
               if (f.HasValue)
               {

                  var tempTaskList = new List<Microsoft.Office.Interop.MSProject.Task>();

                  foreach (Range Rng in _xlApp.Selection.SpecialCells(XlCellType.xlCellTypeVisible))
                  {
                     var rangeFilterVal = Rng.Text;

                     if (!string.IsNullOrWhiteSpace(rangeFilterVal.ToString()))
                     {
                        // Each non-blank cell adds every non-null task whose field text equals it
                        // exactly, so a task matched by two cells is added twice.
                        tempTaskList.AddRange(_mspApp.Application.ActiveProject.Tasks.Cast<Microsoft.Office.Interop.MSProject.Task>().Where(t => t != null && t.GetField(f.Value) == rangeFilterVal.ToString()));
                     }
                  }

                  // With no matches the view is left as it was and SelectionNotFoundError is
                  // returned.
                  if (tempTaskList.Count > 0)
                  {
                     // Matches are passed as UniqueID strings filtered on the unique ID field.
                     MSPViewUtilities.FilterTaskViewForUniqueValues(_mspApp.Application, Microsoft.Office.Interop.MSProject.PjField.pjTaskUniqueID, tempTaskList.Select(t => t.UniqueID.ToString()).ToList(), true);
                     retVal = FindFilterResult.Success;
                  }

               }
               else
               {
                  retVal = FindFilterResult.FieldNotFoundError;
               }
            }


            return retVal;
         }

         private Microsoft.Office.Interop.MSProject.PjField? GetLookupField()
      {
         Microsoft.Office.Interop.MSProject.PjField? retval = null;
         // The rows above the active cell are checked from the top; the first row holding a known
         // header gives the field. On row 1 the loop never runs and null is returned.
         for (int i = 1; i < _xlApp.ActiveCell.Row; i++)
         {
            string tempCellVal = _xlApp.ActiveSheet.Cells[i, _xlApp.ActiveCell.Column].Text;
            try
            {
               // First throws when no setting lists this header text; the catch below then leaves
               // null and the loop moves to the next row down.
               retval = _lookupSettings.Where(ls => ls.HeaderPossibilities.Contains(tempCellVal)).Select(ls => ls.Field.FieldConstant).First();
               break;
            }
            catch (Exception ex)
            {
               retval = null;
            }
         }

         return retval;
         }
    }
}
