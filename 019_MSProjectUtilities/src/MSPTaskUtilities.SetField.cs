/*
 * Takes one field identifier and one piece of text and turns them into a single typed property
 * assignment on a Project task, so that callers holding every value as a string can write any
 * supported field through one entry point. SetField2 finds the target property with a switch on
 * the PjField value, and each case group applies its own conversion. Text-like, date, duration,
 * cost and work values go to the interop property unchanged. Number fields become doubles,
 * OutlineLevel and DeliverableType become shorts, yes/no fields become bools and enumerated fields
 * become interop enums, all through the MSPFieldHelper parsers shown earlier. No state is kept
 * between calls, so each call writes at most one property of one task.
 */
using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;
using System;

namespace MSProjectUtilities
{
	public static partial class MSPTaskUtilities
	{
		/// <summary>
		/// Writes one text value into the task field named by field, converting it first where the
		/// interop property needs a number, a flag or an enumeration. A null task makes the call do
		/// nothing, with no error. A field with no explicit case is passed to the task's generic
		/// SetField if it is an enterprise field; any other field throws. Errors from parsing or
		/// from Project are not caught here, so they reach the caller and that field is left
		/// unwritten.
		/// </summary>
		public static void SetField2(Task t, PjField field, string val)
		{
			// A null task returns quietly, so a caller cannot tell a skipped write from a
			// successful one. Check the task first if that matters.
			if (t != null)
			{
				// The cases do not depend on one another, so their order does not matter. The
				// exception is default, which handles every field without a case. A field listed
				// here never reaches the enterprise check below. Adding a case for an enterprise
				// field therefore replaces the SetField path for that field.
				switch (field)
				{
					// Each PjField value may have only one case label in this switch. A second
					// label for the same value does not compile, even when it uses another member
					// name with the same number. Adding a field means adding one case and choosing
					// its conversion from the groups below: raw string, double, short, flag or
					// enum. The case must end with break, because C# does not let one case run on
					// into the next.
					case PjField.pjTaskName:
						// Plain text properties take val unchanged. A null or empty val is passed
						// through as it is, and what it means is up to Project.
						t.Name = val;
						break;
					// MSPFieldHelper.ClearTaskFields rewrites pjTaskNotes to pjTaskSheetNotes
					// before its sheet-wide write. Here, both identifiers end in the same t.Notes
					// assignment, so for a single task it makes no difference which of the two the
					// caller passes.
					case PjField.pjTaskNotes:
						t.Notes = val;
						break;
					case PjField.pjTaskWBS:
						t.WBS = val;
						break;
					// The subproject is given as text and passed on unchanged. This method does
					// not check that the text names anything, and it loads nothing itself. What
					// the text does is decided by Project.
					case PjField.pjTaskSubproject:
						t.Subproject = val;
						break;
					// The whole predecessor text is assigned in one step, so val stands for the
					// complete list for this task, not for one link to add. To add a link, read
					// t.Predecessors, append the new link, and pass the combined text back through
					// this case. The successors case works the same way.
					case PjField.pjTaskPredecessors:
						t.Predecessors = val;
						break;
					case PjField.pjTaskSuccessors:
						t.Successors = val;
						break;
					// ResourceNames and ResourceInitials are separate properties. This method
					// writes only the one named by field and does not keep the two in step. A
					// caller that needs both must call SetField2 twice.
					case PjField.pjTaskResourceNames:
						t.ResourceNames = val;
						break;
					case PjField.pjTaskResourceInitials:
						t.ResourceInitials = val;
						break;
					// pjTaskSheetNotes writes the same Notes property as pjTaskNotes. Setting
					// either one overwrites what the other wrote.
					case PjField.pjTaskSheetNotes:
						t.Notes = val;
						break;
					// These take unique-ID lists, while the Predecessors and Successors cases
					// above take the same kind of text in terms of row IDs. Pick the case that
					// matches the numbers in val.
					case PjField.pjTaskUniquePredecessors:
						t.UniqueIDPredecessors = val;
						break;
					case PjField.pjTaskUniqueSuccessors:
						t.UniqueIDSuccessors = val;
						break;
					case PjField.pjTaskContact:
						t.Contact = val;
						break;
					// The five hyperlink properties are written one per call. Setting Hyperlink
					// here does not set HyperlinkAddress, HyperlinkSubAddress, HyperlinkHREF or
					// HyperlinkScreenTip. A caller that needs several of them must call SetField2
					// once for each field.
					case PjField.pjTaskHyperlink:
						t.Hyperlink = val;
						break;
					case PjField.pjTaskHyperlinkAddress:
						t.HyperlinkAddress = val;
						break;
					case PjField.pjTaskHyperlinkSubAddress:
						t.HyperlinkSubAddress = val;
						break;
					case PjField.pjTaskHyperlinkHref:
						t.HyperlinkHREF = val;
						break;
					case PjField.pjTaskHyperlinkScreenTip:
						t.HyperlinkScreenTip = val;
						break;
					// The calendar is given as text and passed on unchanged. Project decides
					// whether the text must name an existing calendar. Any error it raises reaches
					// the caller, because nothing in this method catches it.
					case PjField.pjTaskCalendar:
						t.Calendar = val;
						break;
					// The custom text fields Text1 to Text30 map one-to-one by number. Keep the
					// number in the enum name and in the property name the same when editing.
					case PjField.pjTaskText1:
						// An empty string is accepted here and simply written, the same value
						// MSPFieldHelper.ClearTaskFields writes to clear columns. The same empty
						// string behaves differently elsewhere in this switch. Number and short
						// fields turn it into 0, flag fields throw from Boolean.Parse, and enum
						// fields throw ArgumentException. Code that clears fields through
						// SetField2 must therefore choose a value per field type rather than one
						// blank for all.
						t.Text1 = val;
						break;
					case PjField.pjTaskText2:
						t.Text2 = val;
						break;
					case PjField.pjTaskText3:
						t.Text3 = val;
						break;
					case PjField.pjTaskText4:
						t.Text4 = val;
						break;
					case PjField.pjTaskText5:
						t.Text5 = val;
						break;
					case PjField.pjTaskText6:
						t.Text6 = val;
						break;
					case PjField.pjTaskText7:
						t.Text7 = val;
						break;
					case PjField.pjTaskText8:
						t.Text8 = val;
						break;
					case PjField.pjTaskText9:
						t.Text9 = val;
						break;
					case PjField.pjTaskText10:
						t.Text10 = val;
						break;
					case PjField.pjTaskText11:
						t.Text11 = val;
						break;
					case PjField.pjTaskText12:
						t.Text12 = val;
						break;
					case PjField.pjTaskText13:
						t.Text13 = val;
						break;
					case PjField.pjTaskText14:
						t.Text14 = val;
						break;
					case PjField.pjTaskText15:
						t.Text15 = val;
						break;
					case PjField.pjTaskText16:
						t.Text16 = val;
						break;
					case PjField.pjTaskText17:
						t.Text17 = val;
						break;
					case PjField.pjTaskText18:
						t.Text18 = val;
						break;
					case PjField.pjTaskText19:
						t.Text19 = val;
						break;
					case PjField.pjTaskText20:
						t.Text20 = val;
						break;
					case PjField.pjTaskText21:
						t.Text21 = val;
						break;
					case PjField.pjTaskText22:
						t.Text22 = val;
						break;
					case PjField.pjTaskText23:
						t.Text23 = val;
						break;
					case PjField.pjTaskText24:
						t.Text24 = val;
						break;
					case PjField.pjTaskText25:
						t.Text25 = val;
						break;
					case PjField.pjTaskText26:
						t.Text26 = val;
						break;
					case PjField.pjTaskText27:
						t.Text27 = val;
						break;
					case PjField.pjTaskText28:
						t.Text28 = val;
						break;
					case PjField.pjTaskText29:
						t.Text29 = val;
						break;
					case PjField.pjTaskText30:
						t.Text30 = val;
						break;
					// Enterprise text fields 1 to 40 have explicit cases and so skip the generic
					// enterprise path in default.
					case PjField.pjTaskEnterpriseText1:
						// No writability check is made before any assignment in this switch.
						// MSPFieldHelper.ClearTaskFields and ClearTaskFields2 both skip a field
						// for which prj.IsFieldWritable returns false. Here, a field Project will
						// not let the task change is left to the property setter and whatever it
						// does. Callers that want the same skip should test IsFieldWritable on the
						// project before calling SetField2.
						t.EnterpriseText1 = val;
						break;
					case PjField.pjTaskEnterpriseText2:
						t.EnterpriseText2 = val;
						break;
					case PjField.pjTaskEnterpriseText3:
						t.EnterpriseText3 = val;
						break;
					case PjField.pjTaskEnterpriseText4:
						t.EnterpriseText4 = val;
						break;
					case PjField.pjTaskEnterpriseText5:
						t.EnterpriseText5 = val;
						break;
					case PjField.pjTaskEnterpriseText6:
						t.EnterpriseText6 = val;
						break;
					case PjField.pjTaskEnterpriseText7:
						t.EnterpriseText7 = val;
						break;
					case PjField.pjTaskEnterpriseText8:
						t.EnterpriseText8 = val;
						break;
					case PjField.pjTaskEnterpriseText9:
						t.EnterpriseText9 = val;
						break;
					case PjField.pjTaskEnterpriseText10:
						t.EnterpriseText10 = val;
						break;
					case PjField.pjTaskEnterpriseText11:
						t.EnterpriseText11 = val;
						break;
					case PjField.pjTaskEnterpriseText12:
						t.EnterpriseText12 = val;
						break;
					case PjField.pjTaskEnterpriseText13:
						t.EnterpriseText13 = val;
						break;
					case PjField.pjTaskEnterpriseText14:
						t.EnterpriseText14 = val;
						break;
					case PjField.pjTaskEnterpriseText15:
						t.EnterpriseText15 = val;
						break;
					case PjField.pjTaskEnterpriseText16:
						t.EnterpriseText16 = val;
						break;
					case PjField.pjTaskEnterpriseText17:
						t.EnterpriseText17 = val;
						break;
					case PjField.pjTaskEnterpriseText18:
						t.EnterpriseText18 = val;
						break;
					case PjField.pjTaskEnterpriseText19:
						t.EnterpriseText19 = val;
						break;
					case PjField.pjTaskEnterpriseText20:
						t.EnterpriseText20 = val;
						break;
					case PjField.pjTaskEnterpriseText21:
						t.EnterpriseText21 = val;
						break;
					case PjField.pjTaskEnterpriseText22:
						t.EnterpriseText22 = val;
						break;
					case PjField.pjTaskEnterpriseText23:
						t.EnterpriseText23 = val;
						break;
					case PjField.pjTaskEnterpriseText24:
						t.EnterpriseText24 = val;
						break;
					case PjField.pjTaskEnterpriseText25:
						t.EnterpriseText25 = val;
						break;
					case PjField.pjTaskEnterpriseText26:
						t.EnterpriseText26 = val;
						break;
					case PjField.pjTaskEnterpriseText27:
						t.EnterpriseText27 = val;
						break;
					case PjField.pjTaskEnterpriseText28:
						t.EnterpriseText28 = val;
						break;
					case PjField.pjTaskEnterpriseText29:
						t.EnterpriseText29 = val;
						break;
					case PjField.pjTaskEnterpriseText30:
						t.EnterpriseText30 = val;
						break;
					case PjField.pjTaskEnterpriseText31:
						t.EnterpriseText31 = val;
						break;
					case PjField.pjTaskEnterpriseText32:
						t.EnterpriseText32 = val;
						break;
					case PjField.pjTaskEnterpriseText33:
						t.EnterpriseText33 = val;
						break;
					case PjField.pjTaskEnterpriseText34:
						t.EnterpriseText34 = val;
						break;
					case PjField.pjTaskEnterpriseText35:
						t.EnterpriseText35 = val;
						break;
					case PjField.pjTaskEnterpriseText36:
						t.EnterpriseText36 = val;
						break;
					case PjField.pjTaskEnterpriseText37:
						t.EnterpriseText37 = val;
						break;
					case PjField.pjTaskEnterpriseText38:
						t.EnterpriseText38 = val;
						break;
					case PjField.pjTaskEnterpriseText39:
						t.EnterpriseText39 = val;
						break;
					case PjField.pjTaskEnterpriseText40:
						t.EnterpriseText40 = val;
						break;
					// Enterprise project text fields 1 to 40 follow the same one-to-one mapping as
					// the enterprise text fields above.
					case PjField.pjTaskEnterpriseProjectText1:
						t.EnterpriseProjectText1 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText2:
						t.EnterpriseProjectText2 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText3:
						t.EnterpriseProjectText3 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText4:
						t.EnterpriseProjectText4 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText5:
						t.EnterpriseProjectText5 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText6:
						t.EnterpriseProjectText6 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText7:
						t.EnterpriseProjectText7 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText8:
						t.EnterpriseProjectText8 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText9:
						t.EnterpriseProjectText9 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText10:
						t.EnterpriseProjectText10 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText11:
						t.EnterpriseProjectText11 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText12:
						t.EnterpriseProjectText12 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText13:
						t.EnterpriseProjectText13 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText14:
						t.EnterpriseProjectText14 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText15:
						t.EnterpriseProjectText15 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText16:
						t.EnterpriseProjectText16 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText17:
						t.EnterpriseProjectText17 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText18:
						t.EnterpriseProjectText18 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText19:
						t.EnterpriseProjectText19 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText20:
						t.EnterpriseProjectText20 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText21:
						t.EnterpriseProjectText21 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText22:
						t.EnterpriseProjectText22 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText23:
						t.EnterpriseProjectText23 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText24:
						t.EnterpriseProjectText24 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText25:
						t.EnterpriseProjectText25 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText26:
						t.EnterpriseProjectText26 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText27:
						t.EnterpriseProjectText27 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText28:
						t.EnterpriseProjectText28 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText29:
						t.EnterpriseProjectText29 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText30:
						t.EnterpriseProjectText30 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText31:
						t.EnterpriseProjectText31 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText32:
						t.EnterpriseProjectText32 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText33:
						t.EnterpriseProjectText33 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText34:
						t.EnterpriseProjectText34 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText35:
						t.EnterpriseProjectText35 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText36:
						t.EnterpriseProjectText36 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText37:
						t.EnterpriseProjectText37 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText38:
						t.EnterpriseProjectText38 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText39:
						t.EnterpriseProjectText39 = val;
						break;
					case PjField.pjTaskEnterpriseProjectText40:
						t.EnterpriseProjectText40 = val;
						break;
					// Outline codes take the code text as it is. Whether the text must match an
					// entry in a lookup table is checked by Project, not here.
					case PjField.pjTaskOutlineCode1:
						t.OutlineCode1 = val;
						break;
					case PjField.pjTaskOutlineCode2:
						t.OutlineCode2 = val;
						break;
					case PjField.pjTaskOutlineCode3:
						t.OutlineCode3 = val;
						break;
					case PjField.pjTaskOutlineCode4:
						t.OutlineCode4 = val;
						break;
					case PjField.pjTaskOutlineCode5:
						t.OutlineCode5 = val;
						break;
					case PjField.pjTaskOutlineCode6:
						t.OutlineCode6 = val;
						break;
					case PjField.pjTaskOutlineCode7:
						t.OutlineCode7 = val;
						break;
					case PjField.pjTaskOutlineCode8:
						t.OutlineCode8 = val;
						break;
					case PjField.pjTaskOutlineCode9:
						t.OutlineCode9 = val;
						break;
					case PjField.pjTaskOutlineCode10:
						t.OutlineCode10 = val;
						break;
					// Enterprise outline codes 1 to 30 and enterprise project outline codes 1 to
					// 30 are assigned directly, like the local outline codes.
					case PjField.pjTaskEnterpriseOutlineCode1:
						t.EnterpriseOutlineCode1 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode2:
						t.EnterpriseOutlineCode2 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode3:
						t.EnterpriseOutlineCode3 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode4:
						t.EnterpriseOutlineCode4 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode5:
						t.EnterpriseOutlineCode5 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode6:
						t.EnterpriseOutlineCode6 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode7:
						t.EnterpriseOutlineCode7 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode8:
						t.EnterpriseOutlineCode8 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode9:
						t.EnterpriseOutlineCode9 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode10:
						t.EnterpriseOutlineCode10 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode11:
						t.EnterpriseOutlineCode11 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode12:
						t.EnterpriseOutlineCode12 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode13:
						t.EnterpriseOutlineCode13 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode14:
						t.EnterpriseOutlineCode14 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode15:
						t.EnterpriseOutlineCode15 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode16:
						t.EnterpriseOutlineCode16 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode17:
						t.EnterpriseOutlineCode17 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode18:
						t.EnterpriseOutlineCode18 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode19:
						t.EnterpriseOutlineCode19 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode20:
						t.EnterpriseOutlineCode20 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode21:
						t.EnterpriseOutlineCode21 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode22:
						t.EnterpriseOutlineCode22 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode23:
						t.EnterpriseOutlineCode23 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode24:
						t.EnterpriseOutlineCode24 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode25:
						t.EnterpriseOutlineCode25 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode26:
						t.EnterpriseOutlineCode26 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode27:
						t.EnterpriseOutlineCode27 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode28:
						t.EnterpriseOutlineCode28 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode29:
						t.EnterpriseOutlineCode29 = val;
						break;
					case PjField.pjTaskEnterpriseOutlineCode30:
						t.EnterpriseOutlineCode30 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode1:
						t.EnterpriseProjectOutlineCode1 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode2:
						t.EnterpriseProjectOutlineCode2 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode3:
						t.EnterpriseProjectOutlineCode3 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode4:
						t.EnterpriseProjectOutlineCode4 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode5:
						t.EnterpriseProjectOutlineCode5 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode6:
						t.EnterpriseProjectOutlineCode6 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode7:
						t.EnterpriseProjectOutlineCode7 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode8:
						t.EnterpriseProjectOutlineCode8 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode9:
						t.EnterpriseProjectOutlineCode9 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode10:
						t.EnterpriseProjectOutlineCode10 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode11:
						t.EnterpriseProjectOutlineCode11 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode12:
						t.EnterpriseProjectOutlineCode12 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode13:
						t.EnterpriseProjectOutlineCode13 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode14:
						t.EnterpriseProjectOutlineCode14 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode15:
						t.EnterpriseProjectOutlineCode15 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode16:
						t.EnterpriseProjectOutlineCode16 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode17:
						t.EnterpriseProjectOutlineCode17 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode18:
						t.EnterpriseProjectOutlineCode18 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode19:
						t.EnterpriseProjectOutlineCode19 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode20:
						t.EnterpriseProjectOutlineCode20 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode21:
						t.EnterpriseProjectOutlineCode21 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode22:
						t.EnterpriseProjectOutlineCode22 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode23:
						t.EnterpriseProjectOutlineCode23 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode24:
						t.EnterpriseProjectOutlineCode24 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode25:
						t.EnterpriseProjectOutlineCode25 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode26:
						t.EnterpriseProjectOutlineCode26 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode27:
						t.EnterpriseProjectOutlineCode27 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode28:
						t.EnterpriseProjectOutlineCode28 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode29:
						t.EnterpriseProjectOutlineCode29 = val;
						break;
					case PjField.pjTaskEnterpriseProjectOutlineCode30:
						t.EnterpriseProjectOutlineCode30 = val;
						break;
					// StatusManagerName and DeliverableName are plain text writes, like the fields
					// at the top of the switch. Their place after the outline codes has no effect,
					// because a switch on an enum value jumps straight to the matching label,
					// whatever the order of the cases.
					case PjField.pjTaskStatusManagerName:
						t.StatusManagerName = val;
						break;
					case PjField.pjTaskDeliverableName:
						t.DeliverableName = val;
						break;
					// The Start, Finish and Duration text variants, including those for each
					// baseline, take free text. Project stores this text as it is, separately from
					// the typed date and duration fields set further down.
					case PjField.pjTaskStartText:
						t.StartText = val;
						break;
					case PjField.pjTaskBaselineStartText:
						t.BaselineStartText = val;
						break;
					case PjField.pjTaskBaseline1StartText:
						t.Baseline1StartText = val;
						break;
					case PjField.pjTaskBaseline2StartText:
						t.Baseline2StartText = val;
						break;
					case PjField.pjTaskBaseline3StartText:
						t.Baseline3StartText = val;
						break;
					case PjField.pjTaskBaseline4StartText:
						t.Baseline4StartText = val;
						break;
					case PjField.pjTaskBaseline5StartText:
						t.Baseline5StartText = val;
						break;
					case PjField.pjTaskBaseline6StartText:
						t.Baseline6StartText = val;
						break;
					case PjField.pjTaskBaseline7StartText:
						t.Baseline7StartText = val;
						break;
					case PjField.pjTaskBaseline8StartText:
						t.Baseline8StartText = val;
						break;
					case PjField.pjTaskBaseline9StartText:
						t.Baseline9StartText = val;
						break;
					case PjField.pjTaskBaseline10StartText:
						t.Baseline10StartText = val;
						break;

					// The finish-text group mirrors the start-text group entry for entry:
					// FinishText, then the unnumbered baseline, then Baseline1 to Baseline10.
					// Naming pjTaskFinishText never reaches the pjTaskFinish case further down, so
					// this method assigns nothing to Finish when only the text field is given.
					case PjField.pjTaskFinishText:
						t.FinishText = val;
						break;
					case PjField.pjTaskBaselineFinishText:
						t.BaselineFinishText = val;
						break;
					case PjField.pjTaskBaseline1FinishText:
						t.Baseline1FinishText = val;
						break;
					case PjField.pjTaskBaseline2FinishText:
						t.Baseline2FinishText = val;
						break;
					case PjField.pjTaskBaseline3FinishText:
						t.Baseline3FinishText = val;
						break;
					case PjField.pjTaskBaseline4FinishText:
						t.Baseline4FinishText = val;
						break;
					case PjField.pjTaskBaseline5FinishText:
						t.Baseline5FinishText = val;
						break;
					case PjField.pjTaskBaseline6FinishText:
						t.Baseline6FinishText = val;
						break;
					case PjField.pjTaskBaseline7FinishText:
						t.Baseline7FinishText = val;
						break;
					case PjField.pjTaskBaseline8FinishText:
						t.Baseline8FinishText = val;
						break;
					case PjField.pjTaskBaseline9FinishText:
						t.Baseline9FinishText = val;
						break;
					case PjField.pjTaskBaseline10FinishText:
						t.Baseline10FinishText = val;
						break;
					// DurationText is the only unnumbered duration-text field that is not a
					// baseline.
					case PjField.pjTaskDurationText:
						t.DurationText = val;
						break;

					// BaselineDurationText through Baseline10DurationText each hold text for one
					// baseline slot. The number in the enum name picks the slot and must match the
					// number in the property name, as in every numbered series in this switch. A
					// mismatch would compile and silently write the wrong slot.
					case PjField.pjTaskBaselineDurationText:
						t.BaselineDurationText = val;
						break;
					case PjField.pjTaskBaseline1DurationText:
						t.Baseline1DurationText = val;
						break;
					case PjField.pjTaskBaseline2DurationText:
						t.Baseline2DurationText = val;
						break;
					case PjField.pjTaskBaseline3DurationText:
						t.Baseline3DurationText = val;
						break;
					case PjField.pjTaskBaseline4DurationText:
						t.Baseline4DurationText = val;
						break;
					case PjField.pjTaskBaseline5DurationText:
						t.Baseline5DurationText = val;
						break;
					case PjField.pjTaskBaseline6DurationText:
						t.Baseline6DurationText = val;
						break;
					case PjField.pjTaskBaseline7DurationText:
						t.Baseline7DurationText = val;
						break;
					case PjField.pjTaskBaseline8DurationText:
						t.Baseline8DurationText = val;
						break;
					case PjField.pjTaskBaseline9DurationText:
						t.Baseline9DurationText = val;
						break;
					case PjField.pjTaskBaseline10DurationText:
						t.Baseline10DurationText = val;
						break;
					// LevelingDelay and Priority receive the raw string. Converting it to a delay
					// or a number is left to the interop property.
					case PjField.pjTaskLevelDelay:
						t.LevelingDelay = val;
						break;
					case PjField.pjTaskPriority:
						t.Priority = val;
						break;
					// OutlineLevel is one of only two properties here converted to a short by
					// MSPFieldHelper. A value that fails to parse fails in that helper, before the
					// task is touched.
					case PjField.pjTaskOutlineLevel:
						// Worked cases through ParseNumberFieldValueShort. "3" gives 3, and " 2 "
						// gives 2 because Int16.Parse allows spaces around the number. An empty or
						// whitespace val gives 0, so a blank writes outline level 0 rather than
						// leaving the level alone. "3.0" throws FormatException because only whole
						// numbers are accepted, and "40000" throws OverflowException.
						t.OutlineLevel = MSPFieldHelper.ParseNumberFieldValueShort(val);
						break;
					// The protected actual-work values take the string as given, like Work further
					// down. No unit is added and no number is checked here, so an empty string or
					// text with a unit reaches Project unchanged.
					case PjField.pjTaskActualWorkProtected:
						t.ActualWorkProtected = val;
						break;
					case PjField.pjTaskActualOvertimeWorkProtected:
						t.ActualOvertimeWorkProtected = val;
						break;
					// DeliverableType uses the same short conversion as OutlineLevel.
					case PjField.pjTaskDeliverableType:
						// A blank val writes 0 here, as it does for OutlineLevel. Any other text
						// must be a whole number from -32768 to 32767. Decimal text or a number
						// out of that range throws before DeliverableType is assigned.
						t.DeliverableType = MSPFieldHelper.ParseNumberFieldValueShort(val);
						break;
					// Number1 to Number20 are converted to double by MSPFieldHelper before
					// assignment. They do not accept the raw string.
					case PjField.pjTaskNumber1:
						// Worked cases through ParseNumberFieldValueDouble, which calls
						// Double.Parse with the current culture. In an English culture "12.5"
						// gives 12.5 and "1,5" gives 15, because the comma is read as a group
						// separator. In a culture with a decimal comma, "12.5" reads as 125
						// instead. An empty, null or whitespace val writes 0, so a Number field
						// cannot be set blank through this case, and "abc" throws FormatException.
						t.Number1 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber2:
						t.Number2 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber3:
						t.Number3 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber4:
						t.Number4 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber5:
						t.Number5 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber6:
						t.Number6 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber7:
						t.Number7 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber8:
						t.Number8 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber9:
						t.Number9 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber10:
						t.Number10 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber11:
						t.Number11 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber12:
						t.Number12 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber13:
						t.Number13 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber14:
						t.Number14 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber15:
						t.Number15 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber16:
						t.Number16 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber17:
						t.Number17 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber18:
						t.Number18 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber19:
						t.Number19 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskNumber20:
						t.Number20 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					// Enterprise number fields 1 to 40, and the enterprise project number fields
					// after them, use the same double conversion as the local number fields.
					case PjField.pjTaskEnterpriseNumber1:
						// The enterprise number cases are listed explicitly, so they use the
						// culture-dependent double parsing above instead of handing the raw string
						// to the task's SetField. If one of these cases were removed, default
						// would still send the field to SetField with the unparsed text, provided
						// IsFieldAnEnterpriseField accepts it.
						t.EnterpriseNumber1 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber2:
						t.EnterpriseNumber2 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber3:
						t.EnterpriseNumber3 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber4:
						t.EnterpriseNumber4 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber5:
						t.EnterpriseNumber5 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber6:
						t.EnterpriseNumber6 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber7:
						t.EnterpriseNumber7 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber8:
						t.EnterpriseNumber8 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber9:
						t.EnterpriseNumber9 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber10:
						t.EnterpriseNumber10 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber11:
						t.EnterpriseNumber11 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber12:
						t.EnterpriseNumber12 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber13:
						t.EnterpriseNumber13 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber14:
						t.EnterpriseNumber14 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber15:
						t.EnterpriseNumber15 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber16:
						t.EnterpriseNumber16 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber17:
						t.EnterpriseNumber17 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber18:
						t.EnterpriseNumber18 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber19:
						t.EnterpriseNumber19 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber20:
						t.EnterpriseNumber20 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber21:
						t.EnterpriseNumber21 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber22:
						t.EnterpriseNumber22 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber23:
						t.EnterpriseNumber23 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber24:
						t.EnterpriseNumber24 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber25:
						t.EnterpriseNumber25 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber26:
						t.EnterpriseNumber26 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber27:
						t.EnterpriseNumber27 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber28:
						t.EnterpriseNumber28 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber29:
						t.EnterpriseNumber29 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber30:
						t.EnterpriseNumber30 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber31:
						t.EnterpriseNumber31 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber32:
						t.EnterpriseNumber32 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber33:
						t.EnterpriseNumber33 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber34:
						t.EnterpriseNumber34 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber35:
						t.EnterpriseNumber35 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber36:
						t.EnterpriseNumber36 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber37:
						t.EnterpriseNumber37 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber38:
						t.EnterpriseNumber38 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber39:
						t.EnterpriseNumber39 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseNumber40:
						t.EnterpriseNumber40 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					// Enterprise project number fields 1 to 40 follow straight after the
					// enterprise number fields and parse the same way. For each of them, a blank
					// val becomes 0 and text that is not a number throws before the property is
					// touched.
					case PjField.pjTaskEnterpriseProjectNumber1:
						t.EnterpriseProjectNumber1 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber2:
						t.EnterpriseProjectNumber2 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber3:
						t.EnterpriseProjectNumber3 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber4:
						t.EnterpriseProjectNumber4 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber5:
						t.EnterpriseProjectNumber5 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber6:
						t.EnterpriseProjectNumber6 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber7:
						t.EnterpriseProjectNumber7 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber8:
						t.EnterpriseProjectNumber8 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber9:
						t.EnterpriseProjectNumber9 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber10:
						t.EnterpriseProjectNumber10 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber11:
						t.EnterpriseProjectNumber11 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber12:
						t.EnterpriseProjectNumber12 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber13:
						t.EnterpriseProjectNumber13 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber14:
						t.EnterpriseProjectNumber14 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber15:
						t.EnterpriseProjectNumber15 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber16:
						t.EnterpriseProjectNumber16 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber17:
						t.EnterpriseProjectNumber17 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber18:
						t.EnterpriseProjectNumber18 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber19:
						t.EnterpriseProjectNumber19 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber20:
						t.EnterpriseProjectNumber20 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber21:
						t.EnterpriseProjectNumber21 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber22:
						t.EnterpriseProjectNumber22 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber23:
						t.EnterpriseProjectNumber23 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber24:
						t.EnterpriseProjectNumber24 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber25:
						t.EnterpriseProjectNumber25 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber26:
						t.EnterpriseProjectNumber26 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber27:
						t.EnterpriseProjectNumber27 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber28:
						t.EnterpriseProjectNumber28 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber29:
						t.EnterpriseProjectNumber29 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber30:
						t.EnterpriseProjectNumber30 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber31:
						t.EnterpriseProjectNumber31 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber32:
						t.EnterpriseProjectNumber32 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber33:
						t.EnterpriseProjectNumber33 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber34:
						t.EnterpriseProjectNumber34 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber35:
						t.EnterpriseProjectNumber35 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber36:
						t.EnterpriseProjectNumber36 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber37:
						t.EnterpriseProjectNumber37 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber38:
						t.EnterpriseProjectNumber38 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber39:
						t.EnterpriseProjectNumber39 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					case PjField.pjTaskEnterpriseProjectNumber40:
						t.EnterpriseProjectNumber40 = MSPFieldHelper.ParseNumberFieldValueDouble(val);
						break;
					// All yes/no properties from here to EnterpriseProjectFlag20 go through
					// ParseFlagFieldValue. Which strings count as true is set by that helper
					// alone.
					case PjField.pjTaskMilestone:
						// Worked cases through ParseFlagFieldValue. "Yes", "yes" and "TRUE" give
						// true, and "No" and "false" give false. " true " with spaces fails the
						// exact comparisons, but Boolean.Parse trims it and gives true. "1", "Y"
						// and the empty string throw FormatException. A null val throws
						// NullReferenceException from val.Equals. In each failing case no property
						// is written.
						t.Milestone = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskMarked:
						t.Marked = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskRollup:
						t.Rollup = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskHideBar:
						t.HideBar = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEffortDriven:
						t.EffortDriven = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEstimated:
						t.Estimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskIgnoreResourceCalendar:
						t.IgnoreResourceCalendar = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskIsPublished:
						t.IsPublished = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskActive:
						t.Active = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskIgnoreWarnings:
						t.IgnoreWarnings = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskLevelCanSplit:
						t.LevelingCanSplit = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskLevelAssignments:
						t.LevelIndividualAssignments = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFixedDuration:
						t.FixedDuration = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskSubprojectReadOnly:
						t.SubProjectReadOnly = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskManual:
						// AdjustTaskFinishDate reads Manual back. When it is true, that method
						// measures the finish gap with t.StartDriver; otherwise it uses
						// Application.DateDifference on the task calendar. Changing this flag
						// therefore changes which path a later finish-date adjustment takes for
						// this task.
						t.Manual = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag1:
						// ConvertBoolToFlagFieldValue produces "Yes" or "No", and both parse back
						// here to the same bool, so values written out by that helper round-trip.
						// A blank does not round-trip: an empty string reaches Boolean.Parse and
						// throws. To reset a flag, pass "No" or "false" rather than "".
						t.Flag1 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag2:
						t.Flag2 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag3:
						t.Flag3 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag4:
						t.Flag4 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag5:
						t.Flag5 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag6:
						t.Flag6 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag7:
						t.Flag7 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag8:
						t.Flag8 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag9:
						t.Flag9 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag10:
						t.Flag10 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag11:
						t.Flag11 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag12:
						t.Flag12 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag13:
						t.Flag13 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag14:
						t.Flag14 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag15:
						t.Flag15 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag16:
						t.Flag16 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag17:
						t.Flag17 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag18:
						t.Flag18 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag19:
						t.Flag19 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskFlag20:
						t.Flag20 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					// Enterprise flags 1 to 20 are explicit cases. They therefore take the same
					// yes/no parsing as Flag1 to Flag20, rather than reaching default and passing
					// the unconverted text to SetField.
					case PjField.pjTaskEnterpriseFlag1:
						t.EnterpriseFlag1 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag2:
						t.EnterpriseFlag2 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag3:
						t.EnterpriseFlag3 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag4:
						t.EnterpriseFlag4 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag5:
						t.EnterpriseFlag5 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag6:
						t.EnterpriseFlag6 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag7:
						t.EnterpriseFlag7 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag8:
						t.EnterpriseFlag8 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag9:
						t.EnterpriseFlag9 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag10:
						t.EnterpriseFlag10 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag11:
						t.EnterpriseFlag11 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag12:
						t.EnterpriseFlag12 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag13:
						t.EnterpriseFlag13 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag14:
						t.EnterpriseFlag14 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag15:
						t.EnterpriseFlag15 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag16:
						t.EnterpriseFlag16 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag17:
						t.EnterpriseFlag17 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag18:
						t.EnterpriseFlag18 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag19:
						t.EnterpriseFlag19 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseFlag20:
						t.EnterpriseFlag20 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					// The flags for custom and baseline durations marked as estimated use the same
					// flag parsing as the other flags.
					case PjField.pjTaskDuration1Estimated:
						// Duration1Estimated to Duration10Estimated pair with the Duration1 to
						// Duration10 cases further down, but each is written on its own. Setting
						// an estimated flag here does not write the matching duration, and writing
						// a duration does not set the flag.
						t.Duration1Estimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskDuration2Estimated:
						t.Duration2Estimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskDuration3Estimated:
						t.Duration3Estimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskDuration4Estimated:
						t.Duration4Estimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskDuration5Estimated:
						t.Duration5Estimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskDuration6Estimated:
						t.Duration6Estimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskDuration7Estimated:
						t.Duration7Estimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskDuration8Estimated:
						t.Duration8Estimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskDuration9Estimated:
						t.Duration9Estimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskDuration10Estimated:
						t.Duration10Estimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					// The unnumbered baseline comes before Baseline1 to Baseline10 in each
					// baseline group.
					case PjField.pjTaskBaselineDurationEstimated:
						t.BaselineDurationEstimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskBaseline1DurationEstimated:
						t.Baseline1DurationEstimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskBaseline2DurationEstimated:
						t.Baseline2DurationEstimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskBaseline3DurationEstimated:
						t.Baseline3DurationEstimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskBaseline4DurationEstimated:
						t.Baseline4DurationEstimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskBaseline5DurationEstimated:
						t.Baseline5DurationEstimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskBaseline6DurationEstimated:
						t.Baseline6DurationEstimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskBaseline7DurationEstimated:
						t.Baseline7DurationEstimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskBaseline8DurationEstimated:
						t.Baseline8DurationEstimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskBaseline9DurationEstimated:
						t.Baseline9DurationEstimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskBaseline10DurationEstimated:
						t.Baseline10DurationEstimated = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					// The enterprise project flags close the block of bool conversions. Every case
					// after this point either passes the text unchanged or converts it to an enum,
					// so a "Yes"/"No" value sent to a later field is not treated as a bool.
					case PjField.pjTaskEnterpriseProjectFlag1:
						t.EnterpriseProjectFlag1 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag2:
						t.EnterpriseProjectFlag2 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag3:
						t.EnterpriseProjectFlag3 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag4:
						t.EnterpriseProjectFlag4 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag5:
						t.EnterpriseProjectFlag5 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag6:
						t.EnterpriseProjectFlag6 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag7:
						t.EnterpriseProjectFlag7 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag8:
						t.EnterpriseProjectFlag8 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag9:
						t.EnterpriseProjectFlag9 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag10:
						t.EnterpriseProjectFlag10 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag11:
						t.EnterpriseProjectFlag11 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag12:
						t.EnterpriseProjectFlag12 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag13:
						t.EnterpriseProjectFlag13 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag14:
						t.EnterpriseProjectFlag14 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag15:
						t.EnterpriseProjectFlag15 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag16:
						t.EnterpriseProjectFlag16 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag17:
						t.EnterpriseProjectFlag17 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag18:
						t.EnterpriseProjectFlag18 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag19:
						t.EnterpriseProjectFlag19 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					case PjField.pjTaskEnterpriseProjectFlag20:
						t.EnterpriseProjectFlag20 = MSPFieldHelper.ParseFlagFieldValue(val);
						break;
					// Durations, dates, costs and work from here on receive the raw string.
					// Parsing units, date formats and currency is left to Project, and any error
					// it raises propagates to the caller.
					case PjField.pjTaskBaselineDuration:
						t.BaselineDuration = val;
						break;

					// ActualDuration and RemainingDuration are separate cases. This method writes
					// only the one named and does not compute either one from the other or from
					// Duration.
					case PjField.pjTaskActualDuration:
						t.ActualDuration = val;
						break;

					case PjField.pjTaskDuration:
						// Duration takes text here, while AdjustTaskFinishDate adds and subtracts
						// minute counts on the same property. A caller that already holds minutes
						// can assign a number directly, as that method does. This case is for
						// values that arrive as text, and the meaning of the text, with or without
						// a unit, is up to Project.
						t.Duration = val;
						break;
					case PjField.pjTaskRemainingDuration:
						t.RemainingDuration = val;
						break;
					// Custom durations Duration1 to Duration10 also receive val unchanged. Unlike
					// the Number fields, a blank is not turned into 0 here but passed on as an
					// empty string.
					case PjField.pjTaskDuration1:
						t.Duration1 = val;
						break;
					case PjField.pjTaskDuration2:
						t.Duration2 = val;
						break;
					case PjField.pjTaskDuration3:
						t.Duration3 = val;
						break;
					case PjField.pjTaskDuration4:
						t.Duration4 = val;
						break;
					case PjField.pjTaskDuration5:
						t.Duration5 = val;
						break;
					case PjField.pjTaskDuration6:
						t.Duration6 = val;
						break;
					case PjField.pjTaskDuration7:
						t.Duration7 = val;
						break;
					case PjField.pjTaskDuration8:
						t.Duration8 = val;
						break;
					case PjField.pjTaskDuration9:
						t.Duration9 = val;
						break;
					case PjField.pjTaskDuration10:
						t.Duration10 = val;
						break;
					case PjField.pjTaskBaseline1Duration:
						t.Baseline1Duration = val;
						break;
					case PjField.pjTaskBaseline2Duration:
						t.Baseline2Duration = val;
						break;
					case PjField.pjTaskBaseline3Duration:
						t.Baseline3Duration = val;
						break;
					case PjField.pjTaskBaseline4Duration:
						t.Baseline4Duration = val;
						break;
					case PjField.pjTaskBaseline5Duration:
						t.Baseline5Duration = val;
						break;
					case PjField.pjTaskBaseline6Duration:
						t.Baseline6Duration = val;
						break;
					case PjField.pjTaskBaseline7Duration:
						t.Baseline7Duration = val;
						break;
					case PjField.pjTaskBaseline8Duration:
						t.Baseline8Duration = val;
						break;
					case PjField.pjTaskBaseline9Duration:
						t.Baseline9Duration = val;
						break;
					case PjField.pjTaskBaseline10Duration:
						t.Baseline10Duration = val;
						break;
					// Enterprise durations 1 to 10 and enterprise project durations 1 to 10 are
					// explicit raw-string cases. These field values therefore never reach
					// IsFieldAnEnterpriseField in default, and the text goes straight to the named
					// property.
					case PjField.pjTaskEnterpriseDuration1:
						t.EnterpriseDuration1 = val;
						break;
					case PjField.pjTaskEnterpriseDuration2:
						t.EnterpriseDuration2 = val;
						break;
					case PjField.pjTaskEnterpriseDuration3:
						t.EnterpriseDuration3 = val;
						break;
					case PjField.pjTaskEnterpriseDuration4:
						t.EnterpriseDuration4 = val;
						break;
					case PjField.pjTaskEnterpriseDuration5:
						t.EnterpriseDuration5 = val;
						break;
					case PjField.pjTaskEnterpriseDuration6:
						t.EnterpriseDuration6 = val;
						break;
					case PjField.pjTaskEnterpriseDuration7:
						t.EnterpriseDuration7 = val;
						break;
					case PjField.pjTaskEnterpriseDuration8:
						t.EnterpriseDuration8 = val;
						break;
					case PjField.pjTaskEnterpriseDuration9:
						t.EnterpriseDuration9 = val;
						break;
					case PjField.pjTaskEnterpriseDuration10:
						t.EnterpriseDuration10 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDuration1:
						t.EnterpriseProjectDuration1 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDuration2:
						t.EnterpriseProjectDuration2 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDuration3:
						t.EnterpriseProjectDuration3 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDuration4:
						t.EnterpriseProjectDuration4 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDuration5:
						t.EnterpriseProjectDuration5 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDuration6:
						t.EnterpriseProjectDuration6 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDuration7:
						t.EnterpriseProjectDuration7 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDuration8:
						t.EnterpriseProjectDuration8 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDuration9:
						t.EnterpriseProjectDuration9 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDuration10:
						t.EnterpriseProjectDuration10 = val;
						break;
					// Setting a scheduling date such as Start, Finish or ConstraintDate can make
					// Project reschedule other values of the task. Writing several such fields in
					// a row can therefore give a result that depends on their order.
					case PjField.pjTaskStart:
						// AdjustTaskFinishDate refuses a new finish earlier than t.Start. Writing
						// a later Start here first can turn a finish adjustment that would have
						// worked into a failure result. The value is a string, and how a date
						// given as text is read, including day and month order, is left to
						// Project.
						t.Start = val;
						break;
					case PjField.pjTaskFinish:
						// This writes Finish directly from text. AdjustTaskFinishDate reaches a
						// new finish by changing Duration instead, and then puts the saved task
						// type and constraint back. None of that saving or restoring happens in
						// this case.
						t.Finish = val;
						break;
					case PjField.pjTaskActualStart:
						// ActualStart and ActualFinish are assignments separate from Start and
						// Finish. This method does not copy a value between the planned and actual
						// dates.
						t.ActualStart = val;
						break;
					case PjField.pjTaskActualFinish:
						t.ActualFinish = val;
						break;
					case PjField.pjTaskBaselineStart:
						t.BaselineStart = val;
						break;
					case PjField.pjTaskBaselineFinish:
						t.BaselineFinish = val;
						break;
					case PjField.pjTaskConstraintDate:
						// AdjustTaskFinishDate clears a constraint date by assigning the text "NA"
						// and compares t.ConstraintDate.ToString() with "NA". The same text passed
						// as val reaches the property unchanged here. ConstraintType is a separate
						// case near the end of the switch, so setting a date here does not choose
						// the constraint type.
						t.ConstraintDate = val;
						break;
					case PjField.pjTaskResumeNoEarlierThan:
						// GetTaskResumeDateFromAssignments reads t.Resume and the resume dates of
						// the assignments, not this property. A value written here is therefore
						// not what that method returns.
						t.ResumeNoEarlierThan = val;
						break;
					case PjField.pjTaskDeadline:
						t.Deadline = val;
						break;
					case PjField.pjTaskStart1:
						t.Start1 = val;
						break;
					case PjField.pjTaskStart2:
						t.Start2 = val;
						break;
					case PjField.pjTaskStart3:
						t.Start3 = val;
						break;
					case PjField.pjTaskStart4:
						t.Start4 = val;
						break;
					case PjField.pjTaskStart5:
						t.Start5 = val;
						break;
					case PjField.pjTaskStart6:
						t.Start6 = val;
						break;
					case PjField.pjTaskStart7:
						t.Start7 = val;
						break;
					case PjField.pjTaskStart8:
						t.Start8 = val;
						break;
					case PjField.pjTaskStart9:
						t.Start9 = val;
						break;
					case PjField.pjTaskStart10:
						t.Start10 = val;
						break;
					// Baseline1Start to Baseline10Start write numbered baseline slots, separate
					// from the unnumbered BaselineStart written above. pjTaskBaselineStart and
					// pjTaskBaseline1Start are different fields and reach different properties.
					case PjField.pjTaskBaseline1Start:
						t.Baseline1Start = val;
						break;
					case PjField.pjTaskBaseline2Start:
						t.Baseline2Start = val;
						break;
					case PjField.pjTaskBaseline3Start:
						t.Baseline3Start = val;
						break;
					case PjField.pjTaskBaseline4Start:
						t.Baseline4Start = val;
						break;
					case PjField.pjTaskBaseline5Start:
						t.Baseline5Start = val;
						break;
					case PjField.pjTaskBaseline6Start:
						t.Baseline6Start = val;
						break;
					case PjField.pjTaskBaseline7Start:
						t.Baseline7Start = val;
						break;
					case PjField.pjTaskBaseline8Start:
						t.Baseline8Start = val;
						break;
					case PjField.pjTaskBaseline9Start:
						t.Baseline9Start = val;
						break;
					case PjField.pjTaskBaseline10Start:
						t.Baseline10Start = val;
						break;
					// Custom Start1 to Start10 and Finish1 to Finish10 are independent
					// assignments. Setting Start3 here neither needs nor changes Finish3, so a
					// caller that wants a consistent pair must write both.
					case PjField.pjTaskFinish1:
						t.Finish1 = val;
						break;
					case PjField.pjTaskFinish2:
						t.Finish2 = val;
						break;
					case PjField.pjTaskFinish3:
						t.Finish3 = val;
						break;
					case PjField.pjTaskFinish4:
						t.Finish4 = val;
						break;
					case PjField.pjTaskFinish5:
						t.Finish5 = val;
						break;
					case PjField.pjTaskFinish6:
						t.Finish6 = val;
						break;
					case PjField.pjTaskFinish7:
						t.Finish7 = val;
						break;
					case PjField.pjTaskFinish8:
						t.Finish8 = val;
						break;
					case PjField.pjTaskFinish9:
						t.Finish9 = val;
						break;
					case PjField.pjTaskFinish10:
						t.Finish10 = val;
						break;
					case PjField.pjTaskBaseline1Finish:
						t.Baseline1Finish = val;
						break;
					case PjField.pjTaskBaseline2Finish:
						t.Baseline2Finish = val;
						break;
					case PjField.pjTaskBaseline3Finish:
						t.Baseline3Finish = val;
						break;
					case PjField.pjTaskBaseline4Finish:
						t.Baseline4Finish = val;
						break;
					case PjField.pjTaskBaseline5Finish:
						t.Baseline5Finish = val;
						break;
					case PjField.pjTaskBaseline6Finish:
						t.Baseline6Finish = val;
						break;
					case PjField.pjTaskBaseline7Finish:
						t.Baseline7Finish = val;
						break;
					case PjField.pjTaskBaseline8Finish:
						t.Baseline8Finish = val;
						break;
					case PjField.pjTaskBaseline9Finish:
						t.Baseline9Finish = val;
						break;
					case PjField.pjTaskBaseline10Finish:
						t.Baseline10Finish = val;
						break;
					case PjField.pjTaskDate1:
						// Custom dates Date1 to Date10 receive the text with no parsing here, like
						// the other date cases. An empty val is passed on as an empty string, and
						// Project decides whether that clears the date or is refused.
						t.Date1 = val;
						break;
					case PjField.pjTaskDate2:
						t.Date2 = val;
						break;
					case PjField.pjTaskDate3:
						t.Date3 = val;
						break;
					case PjField.pjTaskDate4:
						t.Date4 = val;
						break;
					case PjField.pjTaskDate5:
						t.Date5 = val;
						break;
					case PjField.pjTaskDate6:
						t.Date6 = val;
						break;
					case PjField.pjTaskDate7:
						t.Date7 = val;
						break;
					case PjField.pjTaskDate8:
						t.Date8 = val;
						break;
					case PjField.pjTaskDate9:
						t.Date9 = val;
						break;
					case PjField.pjTaskDate10:
						t.Date10 = val;
						break;
					// Enterprise dates 1 to 30 and enterprise project dates 1 to 30 are listed
					// here. Any enterprise field with no case in this switch is left to default
					// and to IsFieldAnEnterpriseField instead.
					case PjField.pjTaskEnterpriseDate1:
						t.EnterpriseDate1 = val;
						break;
					case PjField.pjTaskEnterpriseDate2:
						t.EnterpriseDate2 = val;
						break;
					case PjField.pjTaskEnterpriseDate3:
						t.EnterpriseDate3 = val;
						break;
					case PjField.pjTaskEnterpriseDate4:
						t.EnterpriseDate4 = val;
						break;
					case PjField.pjTaskEnterpriseDate5:
						t.EnterpriseDate5 = val;
						break;
					case PjField.pjTaskEnterpriseDate6:
						t.EnterpriseDate6 = val;
						break;
					case PjField.pjTaskEnterpriseDate7:
						t.EnterpriseDate7 = val;
						break;
					case PjField.pjTaskEnterpriseDate8:
						t.EnterpriseDate8 = val;
						break;
					case PjField.pjTaskEnterpriseDate9:
						t.EnterpriseDate9 = val;
						break;
					case PjField.pjTaskEnterpriseDate10:
						t.EnterpriseDate10 = val;
						break;
					case PjField.pjTaskEnterpriseDate11:
						t.EnterpriseDate11 = val;
						break;
					case PjField.pjTaskEnterpriseDate12:
						t.EnterpriseDate12 = val;
						break;
					case PjField.pjTaskEnterpriseDate13:
						t.EnterpriseDate13 = val;
						break;
					case PjField.pjTaskEnterpriseDate14:
						t.EnterpriseDate14 = val;
						break;
					case PjField.pjTaskEnterpriseDate15:
						t.EnterpriseDate15 = val;
						break;
					case PjField.pjTaskEnterpriseDate16:
						t.EnterpriseDate16 = val;
						break;
					case PjField.pjTaskEnterpriseDate17:
						t.EnterpriseDate17 = val;
						break;
					case PjField.pjTaskEnterpriseDate18:
						t.EnterpriseDate18 = val;
						break;
					case PjField.pjTaskEnterpriseDate19:
						t.EnterpriseDate19 = val;
						break;
					case PjField.pjTaskEnterpriseDate20:
						t.EnterpriseDate20 = val;
						break;
					case PjField.pjTaskEnterpriseDate21:
						t.EnterpriseDate21 = val;
						break;
					case PjField.pjTaskEnterpriseDate22:
						t.EnterpriseDate22 = val;
						break;
					case PjField.pjTaskEnterpriseDate23:
						t.EnterpriseDate23 = val;
						break;
					case PjField.pjTaskEnterpriseDate24:
						t.EnterpriseDate24 = val;
						break;
					case PjField.pjTaskEnterpriseDate25:
						t.EnterpriseDate25 = val;
						break;
					case PjField.pjTaskEnterpriseDate26:
						t.EnterpriseDate26 = val;
						break;
					case PjField.pjTaskEnterpriseDate27:
						t.EnterpriseDate27 = val;
						break;
					case PjField.pjTaskEnterpriseDate28:
						t.EnterpriseDate28 = val;
						break;
					case PjField.pjTaskEnterpriseDate29:
						t.EnterpriseDate29 = val;
						break;
					case PjField.pjTaskEnterpriseDate30:
						t.EnterpriseDate30 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate1:
						t.EnterpriseProjectDate1 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate2:
						t.EnterpriseProjectDate2 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate3:
						t.EnterpriseProjectDate3 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate4:
						t.EnterpriseProjectDate4 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate5:
						t.EnterpriseProjectDate5 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate6:
						t.EnterpriseProjectDate6 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate7:
						t.EnterpriseProjectDate7 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate8:
						t.EnterpriseProjectDate8 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate9:
						t.EnterpriseProjectDate9 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate10:
						t.EnterpriseProjectDate10 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate11:
						t.EnterpriseProjectDate11 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate12:
						t.EnterpriseProjectDate12 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate13:
						t.EnterpriseProjectDate13 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate14:
						t.EnterpriseProjectDate14 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate15:
						t.EnterpriseProjectDate15 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate16:
						t.EnterpriseProjectDate16 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate17:
						t.EnterpriseProjectDate17 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate18:
						t.EnterpriseProjectDate18 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate19:
						t.EnterpriseProjectDate19 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate20:
						t.EnterpriseProjectDate20 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate21:
						t.EnterpriseProjectDate21 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate22:
						t.EnterpriseProjectDate22 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate23:
						t.EnterpriseProjectDate23 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate24:
						t.EnterpriseProjectDate24 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate25:
						t.EnterpriseProjectDate25 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate26:
						t.EnterpriseProjectDate26 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate27:
						t.EnterpriseProjectDate27 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate28:
						t.EnterpriseProjectDate28 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate29:
						t.EnterpriseProjectDate29 = val;
						break;
					case PjField.pjTaskEnterpriseProjectDate30:
						t.EnterpriseProjectDate30 = val;
						break;
					// Deliverable start and finish fields, with their baseline variants, are plain
					// assignments like the other date fields.
					case PjField.pjTaskDeliverableStart:
						t.DeliverableStart = val;
						break;

					case PjField.pjTaskBaselineDeliverableStart:
						t.BaselineDeliverableStart = val;
						break;
					case PjField.pjTaskBaseline1DeliverableStart:
						t.Baseline1DeliverableStart = val;
						break;
					case PjField.pjTaskBaseline2DeliverableStart:
						t.Baseline2DeliverableStart = val;
						break;
					case PjField.pjTaskBaseline3DeliverableStart:
						t.Baseline3DeliverableStart = val;
						break;
					case PjField.pjTaskBaseline4DeliverableStart:
						t.Baseline4DeliverableStart = val;
						break;
					case PjField.pjTaskBaseline5DeliverableStart:
						t.Baseline5DeliverableStart = val;
						break;
					case PjField.pjTaskBaseline6DeliverableStart:
						t.Baseline6DeliverableStart = val;
						break;

					case PjField.pjTaskBaseline7DeliverableStart:
						t.Baseline7DeliverableStart = val;
						break;
					case PjField.pjTaskBaseline8DeliverableStart:
						t.Baseline8DeliverableStart = val;
						break;
					case PjField.pjTaskBaseline9DeliverableStart:
						t.Baseline9DeliverableStart = val;
						break;
					case PjField.pjTaskBaseline10DeliverableStart:
						t.Baseline10DeliverableStart = val;
						break;
					// DeliverableFinish and its baselines mirror the DeliverableStart block entry
					// for entry. Each start and each finish is written on its own, so setting a
					// start here never moves the paired finish through this method.
					case PjField.pjTaskDeliverableFinish:
						t.DeliverableFinish = val;
						break;

					case PjField.pjTaskBaselineDeliverableFinish:
						t.BaselineDeliverableFinish = val;
						break;
					case PjField.pjTaskBaseline1DeliverableFinish:
						t.Baseline1DeliverableFinish = val;
						break;
					case PjField.pjTaskBaseline2DeliverableFinish:
						t.Baseline2DeliverableFinish = val;
						break;
					case PjField.pjTaskBaseline3DeliverableFinish:
						t.Baseline3DeliverableFinish = val;
						break;
					case PjField.pjTaskBaseline4DeliverableFinish:
						t.Baseline4DeliverableFinish = val;
						break;
					case PjField.pjTaskBaseline5DeliverableFinish:
						t.Baseline5DeliverableFinish = val;
						break;
					case PjField.pjTaskBaseline6DeliverableFinish:
						t.Baseline6DeliverableFinish = val;
						break;
					case PjField.pjTaskBaseline7DeliverableFinish:
						t.Baseline7DeliverableFinish = val;
						break;
					case PjField.pjTaskBaseline8DeliverableFinish:
						t.Baseline8DeliverableFinish = val;
						break;
					case PjField.pjTaskBaseline9DeliverableFinish:
						t.Baseline9DeliverableFinish = val;
						break;
					case PjField.pjTaskBaseline10DeliverableFinish:
						t.Baseline10DeliverableFinish = val;
						break;
					// Cost, BaselineCost, ActualCost and FixedCost get the string without any
					// numeric conversion here, unlike the Number fields.
					case PjField.pjTaskCost:
						// Unlike Number fields, costs are not run through Double.Parse. A currency
						// symbol or group separator in val is therefore not rejected here, and the
						// text reaches Project as typed. A blank is passed as an empty string, not
						// turned into 0.
						t.Cost = val;
						break;
					case PjField.pjTaskBaselineCost:
						t.BaselineCost = val;
						break;
					case PjField.pjTaskActualCost:
						t.ActualCost = val;
						break;
					case PjField.pjTaskFixedCost:
						// FixedCost is written on its own. The accrual for the fixed cost is set
						// through the pjTaskFixedCostAccrual case near the end of the switch, with
						// its own enum conversion.
						t.FixedCost = val;
						break;
					case PjField.pjTaskCost1:
						t.Cost1 = val;
						break;
					case PjField.pjTaskCost2:
						t.Cost2 = val;
						break;
					case PjField.pjTaskCost3:
						t.Cost3 = val;
						break;
					case PjField.pjTaskCost4:
						t.Cost4 = val;
						break;
					case PjField.pjTaskCost5:
						t.Cost5 = val;
						break;
					case PjField.pjTaskCost6:
						t.Cost6 = val;
						break;
					case PjField.pjTaskCost7:
						t.Cost7 = val;
						break;
					case PjField.pjTaskCost8:
						t.Cost8 = val;
						break;
					case PjField.pjTaskCost9:
						t.Cost9 = val;
						break;
					case PjField.pjTaskCost10:
						t.Cost10 = val;
						break;
					case PjField.pjTaskBaseline1Cost:
						t.Baseline1Cost = val;
						break;
					case PjField.pjTaskBaseline2Cost:
						t.Baseline2Cost = val;
						break;
					case PjField.pjTaskBaseline3Cost:
						t.Baseline3Cost = val;
						break;
					case PjField.pjTaskBaseline4Cost:
						t.Baseline4Cost = val;
						break;
					case PjField.pjTaskBaseline5Cost:
						t.Baseline5Cost = val;
						break;
					case PjField.pjTaskBaseline6Cost:
						t.Baseline6Cost = val;
						break;
					case PjField.pjTaskBaseline7Cost:
						t.Baseline7Cost = val;
						break;
					case PjField.pjTaskBaseline8Cost:
						t.Baseline8Cost = val;
						break;
					case PjField.pjTaskBaseline9Cost:
						t.Baseline9Cost = val;
						break;
					case PjField.pjTaskBaseline10Cost:
						t.Baseline10Cost = val;
						break;
					// Enterprise costs 1 to 10 and enterprise project costs 1 to 10 are raw-string
					// cases as well. They do not get the double conversion used for enterprise
					// number fields.
					case PjField.pjTaskEnterpriseCost1:
						t.EnterpriseCost1 = val;
						break;
					case PjField.pjTaskEnterpriseCost2:
						t.EnterpriseCost2 = val;
						break;
					case PjField.pjTaskEnterpriseCost3:
						t.EnterpriseCost3 = val;
						break;
					case PjField.pjTaskEnterpriseCost4:
						t.EnterpriseCost4 = val;
						break;
					case PjField.pjTaskEnterpriseCost5:
						t.EnterpriseCost5 = val;
						break;
					case PjField.pjTaskEnterpriseCost6:
						t.EnterpriseCost6 = val;
						break;
					case PjField.pjTaskEnterpriseCost7:
						t.EnterpriseCost7 = val;
						break;
					case PjField.pjTaskEnterpriseCost8:
						t.EnterpriseCost8 = val;
						break;
					case PjField.pjTaskEnterpriseCost9:
						t.EnterpriseCost9 = val;
						break;
					case PjField.pjTaskEnterpriseCost10:
						t.EnterpriseCost10 = val;
						break;
					case PjField.pjTaskEnterpriseProjectCost1:
						t.EnterpriseProjectCost1 = val;
						break;
					case PjField.pjTaskEnterpriseProjectCost2:
						t.EnterpriseProjectCost2 = val;
						break;
					case PjField.pjTaskEnterpriseProjectCost3:
						t.EnterpriseProjectCost3 = val;
						break;
					case PjField.pjTaskEnterpriseProjectCost4:
						t.EnterpriseProjectCost4 = val;
						break;
					case PjField.pjTaskEnterpriseProjectCost5:
						t.EnterpriseProjectCost5 = val;
						break;
					case PjField.pjTaskEnterpriseProjectCost6:
						t.EnterpriseProjectCost6 = val;
						break;
					case PjField.pjTaskEnterpriseProjectCost7:
						t.EnterpriseProjectCost7 = val;
						break;
					case PjField.pjTaskEnterpriseProjectCost8:
						t.EnterpriseProjectCost8 = val;
						break;
					case PjField.pjTaskEnterpriseProjectCost9:
						t.EnterpriseProjectCost9 = val;
						break;
					case PjField.pjTaskEnterpriseProjectCost10:
						t.EnterpriseProjectCost10 = val;
						break;
					// BudgetCost and its baseline slots take the string like the other costs.
					// BudgetWork further down is a separate field, so a caller setting both budget
					// cost and budget work must make two calls.
					case PjField.pjTaskBudgetCost:
						t.BudgetCost = val;
						break;
					case PjField.pjTaskBaselineBudgetCost:
						t.BaselineBudgetCost = val;
						break;
					case PjField.pjTaskBaseline1BudgetCost:
						t.Baseline1BudgetCost = val;
						break;
					case PjField.pjTaskBaseline2BudgetCost:
						t.Baseline2BudgetCost = val;
						break;
					case PjField.pjTaskBaseline3BudgetCost:
						t.Baseline3BudgetCost = val;
						break;
					case PjField.pjTaskBaseline4BudgetCost:
						t.Baseline4BudgetCost = val;
						break;
					case PjField.pjTaskBaseline5BudgetCost:
						t.Baseline5BudgetCost = val;
						break;
					case PjField.pjTaskBaseline6BudgetCost:
						t.Baseline6BudgetCost = val;
						break;
					case PjField.pjTaskBaseline7BudgetCost:
						t.Baseline7BudgetCost = val;
						break;
					case PjField.pjTaskBaseline8BudgetCost:
						t.Baseline8BudgetCost = val;
						break;
					case PjField.pjTaskBaseline9BudgetCost:
						t.Baseline9BudgetCost = val;
						break;
					case PjField.pjTaskBaseline10BudgetCost:
						t.Baseline10BudgetCost = val;
						break;
					// Work, actual, remaining, baseline and budget work values all receive the
					// string as it is.
					case PjField.pjTaskWork:
						// AdjustTaskFinishDate switches a task with assignments to fixed work
						// before it changes Duration. This case goes the other way: it writes Work
						// itself from text and changes no task type first.
						t.Work = val;
						break;

					case PjField.pjTaskBaselineWork:
						t.BaselineWork = val;
						break;
					case PjField.pjTaskActualWork:
						t.ActualWork = val;
						break;
					case PjField.pjTaskRemainingWork:
						t.RemainingWork = val;
						break;
					case PjField.pjTaskBaseline1Work:
						t.Baseline1Work = val;
						break;
					case PjField.pjTaskBaseline2Work:
						t.Baseline2Work = val;
						break;
					case PjField.pjTaskBaseline3Work:
						t.Baseline3Work = val;
						break;
					case PjField.pjTaskBaseline4Work:
						t.Baseline4Work = val;
						break;
					case PjField.pjTaskBaseline5Work:
						t.Baseline5Work = val;
						break;
					case PjField.pjTaskBaseline6Work:
						t.Baseline6Work = val;
						break;
					case PjField.pjTaskBaseline7Work:
						t.Baseline7Work = val;
						break;
					case PjField.pjTaskBaseline8Work:
						t.Baseline8Work = val;
						break;
					case PjField.pjTaskBaseline9Work:
						t.Baseline9Work = val;
						break;
					case PjField.pjTaskBaseline10Work:
						t.Baseline10Work = val;
						break;
					case PjField.pjTaskBudgetWork:
						t.BudgetWork = val;
						break;
					case PjField.pjTaskBaselineBudgetWork:
						t.BaselineBudgetWork = val;
						break;
					case PjField.pjTaskBaseline1BudgetWork:
						t.Baseline1BudgetWork = val;
						break;
					case PjField.pjTaskBaseline2BudgetWork:
						t.Baseline2BudgetWork = val;
						break;
					case PjField.pjTaskBaseline3BudgetWork:
						t.Baseline3BudgetWork = val;
						break;
					case PjField.pjTaskBaseline4BudgetWork:
						t.Baseline4BudgetWork = val;
						break;
					case PjField.pjTaskBaseline5BudgetWork:
						t.Baseline5BudgetWork = val;
						break;
					case PjField.pjTaskBaseline6BudgetWork:
						t.Baseline6BudgetWork = val;
						break;
					case PjField.pjTaskBaseline7BudgetWork:
						t.Baseline7BudgetWork = val;
						break;
					case PjField.pjTaskBaseline8BudgetWork:
						t.Baseline8BudgetWork = val;
						break;
					case PjField.pjTaskBaseline9BudgetWork:
						t.Baseline9BudgetWork = val;
						break;
					case PjField.pjTaskBaseline10BudgetWork:
						t.Baseline10BudgetWork = val;
						break;
					// Enumerated properties go through ParseFieldEnumValue. The first type
					// argument is the interop enum being assigned and the second is the library's
					// own MSP enum, so the two must describe the same field.
					case PjField.pjTaskConstraintType:
						// Worked cases through ParseFieldEnumValue. Ignoring case, val is compared
						// with each MSPConstraintType member's description, with its name as
						// PjConstraint prints it, and with its integer text; the first member that
						// matches wins. Text that matches none, the empty string included, throws
						// ArgumentException, and null throws from val.Equals.
						// AdjustTaskFinishDate2 restores ConstraintType from a saved int, and this
						// case would accept that number as digit text when it is a member's value.
						t.ConstraintType = MSPFieldHelper.ParseFieldEnumValue<PjConstraint, MSPConstraintType>(val);
						break;
					case PjField.pjTaskType:
						// The type written here is what AdjustTaskFinishDate later captures
						// through ResetableMSPTask.FromTask. That method puts the type back after
						// its temporary switch to fixed work, so the type set here survives a
						// finish-date adjustment.
						t.Type = MSPFieldHelper.ParseFieldEnumValue<PjTaskFixedType, MSPTaskType>(val);
						break;
					case PjField.pjTaskEarnedValueMethod:
						// EarnedValueMethod uses its own pair of enums. Because the match also
						// accepts a member's integer text, a digit string is read as an enum
						// value, not as a position in the list of members.
						t.EarnedValueMethod = MSPFieldHelper.ParseFieldEnumValue<PjEarnedValueMethod, MSPEarnedValueMethod>(val);
						break;
					// FixedCostAccrual and all eleven of its baseline variants share the
					// PjAccrueAt and MSPAccrueAt pair.
					case PjField.pjTaskFixedCostAccrual:
						// Every accrual case uses the same pair of enums. One val text therefore
						// gives the same PjAccrueAt value whichever accrual slot it is written to.
						t.FixedCostAccrual = MSPFieldHelper.ParseFieldEnumValue<PjAccrueAt, MSPAccrueAt>(val);
						break;
					case PjField.pjTaskBaselineFixedCostAccrual:
						t.BaselineFixedCostAccrual = MSPFieldHelper.ParseFieldEnumValue<PjAccrueAt, MSPAccrueAt>(val);
						break;
					case PjField.pjTaskBaseline1FixedCostAccrual:
						t.Baseline1FixedCostAccrual = MSPFieldHelper.ParseFieldEnumValue<PjAccrueAt, MSPAccrueAt>(val);
						break;
					case PjField.pjTaskBaseline2FixedCostAccrual:
						t.Baseline2FixedCostAccrual = MSPFieldHelper.ParseFieldEnumValue<PjAccrueAt, MSPAccrueAt>(val);
						break;
					case PjField.pjTaskBaseline3FixedCostAccrual:
						t.Baseline3FixedCostAccrual = MSPFieldHelper.ParseFieldEnumValue<PjAccrueAt, MSPAccrueAt>(val);
						break;
					case PjField.pjTaskBaseline4FixedCostAccrual:
						t.Baseline4FixedCostAccrual = MSPFieldHelper.ParseFieldEnumValue<PjAccrueAt, MSPAccrueAt>(val);
						break;
					case PjField.pjTaskBaseline5FixedCostAccrual:
						t.Baseline5FixedCostAccrual = MSPFieldHelper.ParseFieldEnumValue<PjAccrueAt, MSPAccrueAt>(val);
						break;
					case PjField.pjTaskBaseline6FixedCostAccrual:
						t.Baseline6FixedCostAccrual = MSPFieldHelper.ParseFieldEnumValue<PjAccrueAt, MSPAccrueAt>(val);
						break;
					case PjField.pjTaskBaseline7FixedCostAccrual:
						t.Baseline7FixedCostAccrual = MSPFieldHelper.ParseFieldEnumValue<PjAccrueAt, MSPAccrueAt>(val);
						break;
					case PjField.pjTaskBaseline8FixedCostAccrual:
						t.Baseline8FixedCostAccrual = MSPFieldHelper.ParseFieldEnumValue<PjAccrueAt, MSPAccrueAt>(val);
						break;
					case PjField.pjTaskBaseline9FixedCostAccrual:
						t.Baseline9FixedCostAccrual = MSPFieldHelper.ParseFieldEnumValue<PjAccrueAt, MSPAccrueAt>(val);
						break;
					case PjField.pjTaskBaseline10FixedCostAccrual:
						t.Baseline10FixedCostAccrual = MSPFieldHelper.ParseFieldEnumValue<PjAccrueAt, MSPAccrueAt>(val);
						break;
					// The three percent-complete properties take the raw string. No range check
					// happens here.
					case PjField.pjTaskPercentComplete:
						// Percent values are not parsed or limited here. Text such as "150" or
						// "-5" is handed to the property as it is, and the outcome, including any
						// error, comes from Project.
						t.PercentComplete = val;
						break;

					// PercentComplete, PercentWorkComplete and PhysicalPercentComplete are
					// separate properties. This method writes only the one named and never copies
					// a value from one to another.
					case PjField.pjTaskPercentWorkComplete:
						t.PercentWorkComplete = val;
						break;
					case PjField.pjTaskPhysicalPercentComplete:
						t.PhysicalPercentComplete = val;
						break;
					// Reached only for fields without an explicit case above.
					default:
						// Only enterprise fields are passed to the task's generic SetField.
						if (MSPFieldHelper.IsFieldAnEnterpriseField(field))
						{
							// The break sits inside the if, so a successful SetField ends the
							// switch. Any other field falls through to the throw.
							t.SetField(field, val);
							break;
						}
						// Thrown for a field that is neither listed nor an enterprise field,
						// including read-only or calculated fields. It is a plain Exception whose
						// message does not name the field.
						throw new Exception("The value could not be set to the field supplied");
				}
			}
		}
	} // MSPTaskUtilities

} // namespace MSProjectUtilities
