/*
 * Finds custom fields of the open Project file by name, and creates new task, resource and project
 * custom fields through the Project interop API. InitializeCustomFieldsListAsync loads the field
 * and lookup-table lists in the background. The lookups then read from GetProjectCustomFields or
 * from the MSPHelper view-field list. CreateMSPCustomField refuses a name that is already in use,
 * then passes the info to the CreateCustomField overload for its subtype. Each overload claims the
 * next free slot of the requested type, renames and formats it, then either attaches a lookup
 * table or sets a formula, and reads the new field back from Prj.CustomFields.
 */
using Microsoft.Office.Interop.MSProject;
using CyraVik.Metro.CustomFields.ProjectFields;
using CyraVik.Metro.CustomFields.ResourceFields;
using CyraVik.Metro.CustomFields.TaskFields;
using CyraVik.Metro.Models;
using System;
using System.Linq;
using System.Windows;
using System.Windows.Media;
using System.Windows.Controls;
using CyraVik.Metro.Helpers;
using System.Threading.Tasks;
using CyraVik.Metro.TextServices;

namespace MSProjectUtilities
{
    public partial class MSPFieldHelper : IMSPFieldHelper, IDisposable
    {
        public MSPFieldHelper()
        {
        }

        public async System.Threading.Tasks.Task InitializeCustomFieldsListAsync()
        {
            // The load runs on a thread-pool thread. The caller can await it without blocking the
            // calling thread.
            await System.Threading.Tasks.Task.Run(() =>
            {
                try
                {
                    // GetCustomLookupTables runs only if GetCustomFields returns without throwing,
                    // because both calls share one try block.
                    Prj.GetCustomFields();
                    Prj.GetCustomLookupTables();
                }
                catch (Exception ex)
                {
                    // Any load failure goes to ErrorHelper with showMessageBox false and is not
                    // rethrown, so the returned task still completes successfully after a failed
                    // load.
                    ErrorHelper err = new ErrorHelper();
                    err.SetExceptionMessage(ex: ex, showMessageBox: false);
                }
            });
        }

        #region Custom Field GUI Methods

        /// <summary>
        /// Tries to find a custom field by it's name.
        /// </summary>
        /// <param name="fieldName">The name of the field.</param>
        /// <param name="fieldInfo">The info of the found custom field.</param>
        /// <returns>true if found, false if not.</returns>
        public bool FindCustomField(string fieldName, out CustomFieldInfo fieldInfo)
        {
            // Names are compared with ordinal, case-sensitive equality. If several fields share a
            // name, the first in GetProjectCustomFields order wins. No match leaves fieldInfo
            // null.
            fieldInfo = GetProjectCustomFields().FirstOrDefault(f => f.Name == fieldName);

            if (fieldInfo != null)
            {
                return true;
            }
            return false;
        }

        public bool TryGetConstantFrom<T>(string fieldName, out T mspConstant)
        {
            CustomFieldInfo fi;
            // The requested type T decides which constant of the found field is returned. Task,
            // resource and project constant types, in either their interop or Interface form, map
            // to TaskConstant, ResourceConstant and ProjectConstant, and PjCustomField maps to
            // PjConstant. For example, T = ResourceProjectConstants returns fi.ResourceConstant.
            if (FindCustomField(fieldName, out fi))
            {
                if(typeof(T).Equals(typeof(TaskProjectConstants)) || typeof(T).Equals(typeof(InterfaceTaskProjectConstants)))
                {
                    // Boxing to object and casting back lets a property of fixed type be returned
                    // as the generic T. The cast throws InvalidCastException if the stored value
                    // is not actually a T.
                    mspConstant = (T)(object)fi.TaskConstant;
                    return true;
                }
                if(typeof(T).Equals(typeof(ResourceProjectConstants)) || typeof(T).Equals(typeof(InterfaceResourceProjectConstants)))
                {
                    mspConstant = (T)(object)fi.ResourceConstant;
                    return true;
                }
                if (typeof(T).Equals(typeof(ProjectProjectConstants)) || typeof(T).Equals(typeof(InterfaceProjectProjectConstants)))
                {
                    mspConstant = (T)(object)fi.ProjectConstant;
                    return true;
                }
                if (typeof(T).Equals(typeof(PjCustomField)))
                {
                    mspConstant = (T)(object)fi.PjConstant;
                    return true;
                }
            }

            // Reached both for an unknown name and for a T that matches none of the checks above;
            // either way the caller gets default(T) and false.
            mspConstant = default;
            return false;
        }

        /// <summary>
        /// Tries to find a custom field by it's name.
        /// </summary>
        /// <param name="fieldName">The name of the field.</param>
        /// <param name="field">The equivalent of the custom field for the 3 object types.</param>
        /// <returns>true if found, false if not.</returns>
        public bool GetFieldProjectConstantFor(string fieldName, out object field)
        {
            CustomFieldInfo cf;

            if (FindCustomField(fieldName, out cf))
            {
                // Hands back the constant that matches the kind of field that was found.
                string kind = cf.PjConstant.ToString();
                // The choice rests on the enum name of PjConstant. A name that starts with
                // pjCustomResource, such as pjCustomResourceCost1, gives ResourceConstant, one
                // that starts with pjCustomProject gives ProjectConstant, and every other name
                // falls back to TaskConstant.
                if (kind.StartsWith("pjCustomResource")) field = cf.ResourceConstant;
                else if (kind.StartsWith("pjCustomProject")) field = cf.ProjectConstant;
                else field = cf.TaskConstant;
                return true;
            }

            // The out value is null whenever the field name is not found.
            field = null;
            return false;
        }

        /// <summary>
        /// Tries to get the View Custom Field from the View Unique ID.
        /// </summary>
        /// <param name="fieldName">The Custom Field name.</param>
        /// <param name="viewID">The View ID.</param>
        /// <param name="viewCF">The view Custom Field found if true.</param>
        /// <returns>True if found. False if not.</returns>
        public bool FindViewCustomField(string fieldName, int viewID, out MSProjectUtilities.Models.FieldInfo viewCF)
        {
            // viewCF is set to an empty FieldInfo first, so callers get a non-null object even
            // when false is returned.
            viewCF = new MSProjectUtilities.Models.FieldInfo();

            // A match needs both the view's unique ID and the custom field's name (exact,
            // case-sensitive) to agree. The whole matching list is built before the first entry is
            // taken.
            var customFields = (from f in MSPHelper.Instance.MSPViewFields
                                where f.ViewUID == viewID && f.CustomFieldInfo.Name == fieldName
                                select f).ToList();
            if (customFields.Count <= 0)
            {
                return false;
            }

            // When several view fields match, the first in MSPViewFields order is returned.
            viewCF = customFields.First();
            return true;
        }

        #endregion

        #region Custom Field Creation Methods

        public bool CreateMSPCustomField(InterfaceCustomFieldInfo cfInfo, out CustomField resultField, bool showWarning = true)
        {
            resultField = null;
            string cfName = cfInfo.Name;

            // The out variable's type InterfaceCustomFieldInfo selects the overload that searches
            // GetProjectCustomFields, so this name check covers only that list.
            if (FieldNameAlreadyExists(cfName, out InterfaceCustomFieldInfo cfExists))
            {
                if (showWarning)
                {
                    string win2Title = "Custom Field Name Already Used";
                    string msg2 = "The 'Name' you selected is used in Microsoft Project and the.\n";
                    msg2 += "'Alias' is elsewhere as well. The custom field's 'name' and ID is:\n";
                    msg2 += cfExists.Name + "\t" + cfExists.PjConstant;
                    // The warning shows the clashing field's name and its PjConstant, separated by
                    // a tab, before false is returned.
                    MessageBox.Show(msg2, win2Title, MessageBoxButton.OK, MessageBoxImage.Warning);
                    return false;
                }
                // When warnings are off, a name that already exists yields true with resultField
                // still null, so a true result alone does not mean that a new field was made.
                return true;
            }

            // Task and resource infos go to their own overloads. Any other info is cast with as to
            // ProjectCustomFieldInfo and goes to the project overload.
            if (cfInfo is TaskCustomFieldInfo)
            {
                return CreateCustomField(cfInfo as TaskCustomFieldInfo, out resultField);
            }
            else if (cfInfo is ResourceCustomFieldInfo)
            {
                return CreateCustomField(cfInfo as ResourceCustomFieldInfo, out resultField);
            }
            else
            {
                return CreateCustomField(cfInfo as ProjectCustomFieldInfo, out resultField);
            }
        }

        /// <summary>
        /// Creates New Custom Field
        /// </summary>
        /// <param name="cfInfo">Custom Field Info</param>
        /// <param name="newlyCreatedField">New MSP Custom Field if created</param>
        /// <returns>True if created. False if not.</returns>
        public bool CreateCustomField(TaskCustomFieldInfo cfInfo, out CustomField newlyCreatedField)
        {
            // newlyCreatedField is cleared first, so it stays null on every failure path.
            newlyCreatedField = null;
            try
            {
                // CustomFieldGetNext picks the next unused field of the requested type. Its number
                // is kept as PjCustomField for the Application calls, and the same integer is cast
                // to PjField for the FindById lookup.
                PjCustomField customField = (PjCustomField)MSPApp.Application.CustomFieldGetNext(cfInfo.EnumPjCustomFieldType);
                PjField theConstant = (PjField)((int)customField);

                #region Setting the Custom Field Attributes
                // Rename and format are applied before any lookup or formula setup, and the catch
                // block does not undo them if a later step throws.
                MSPApp.Application.CustomFieldRename(customField, cfInfo.Name);
                MSPApp.Application.CustomFieldSetFormat(customField, cfInfo.EnumPjCustomFieldAttribute);
                #endregion

                #region Creation for Lookup Tables
                // A lookup-table field never reaches the formula switch; this branch returns from
                // inside itself.
                if (cfInfo.HasLookupTable)
                {
                    CustomFieldDefinition customDefinition = new CustomFieldDefinition();
                    // An enum's GetHashCode is its underlying integer, so this stores the field
                    // number. It is cast back to PjField for the value-list and protection calls
                    // below.
                    customDefinition.CustomFieldID = customField.GetHashCode();
                    // Entries are added in the same order as cfInfo.LookupTableEntries, one
                    // Project entry per info entry.
                    for (int i = 0; i < cfInfo.LookupTableEntries.Count; i++)
                    {
                        var v = cfInfo.LookupTableEntries[i];
                        // Task Name is a constant value LookUpTableEntry
                        if (v.Value == "Task Name")
                        {
                            var customFieldTaskName = (PjCustomField)TaskName.TaskNameValue;
                            // The match on "Task Name" is exact and case-sensitive. FieldEnum is
                            // also written through the list indexer, so cfInfo's own entries carry
                            // the task-name constant afterwards.
                            v.FieldEnum = customFieldTaskName;
                            cfInfo.LookupTableEntries[i].FieldEnum = customFieldTaskName;
                        }

                        // Type addition because of v.Type error (It's a string!)
                        LookupTableEntry thisEntry = new LookupTableEntry
                        {
                            ID = v.ID
                            ,
                            Value = v.Value
                            ,
                            Color = v.Color
                        };
                        // Only ID, Value and Color are copied into the Project entry, so a
                        // FieldEnum set above stays on cfInfo and is not sent with the definition.
                        customDefinition.Entries.Add(thisEntry);
                    }

                    // Lookup Table check
                    string check = SaveCheck(cfInfo.Name);
                    // SaveCheck receives the field name. An empty result adds the definition as a
                    // new global lookup table. Any other result is passed to
                    // GlobalCustomLookupTableEdit to name the table that receives this definition.
                    if (check == "")
                    {
                        MSPApp.Application.GlobalCustomLookupTableAdd(customDefinition, false, false);
                    }
                    else
                    {
                        MSPApp.Application.GlobalCustomLookupTableEdit(check, customDefinition);
                    }

                    // Lookup Table activation and security
                    MSPApp.Application.CustomFieldValueListAdd((PjField)customDefinition.CustomFieldID, "Default", true, false);
                    // ProtectValueList from the info is applied after the table and its value list
                    // are attached to the field number.
                    MSPApp.Application.CustomFieldProtectLookup((PjField)customDefinition.CustomFieldID, cfInfo.ProtectValueList);
                    // The created field is read back from Prj.CustomFields using the PjField form
                    // of the slot number.
                    newlyCreatedField = Prj.CustomFields.FindById(theConstant);
                    return true;
                }
                else
                {
                    // Without a lookup table, the slot type decides how the formula is set. Only
                    // duration, cost and work slots (base and 1 to 10) get their own handling, and
                    // every other type falls to the default case.
                    switch (cfInfo.EnumPjCustomFieldType)
                    {
                        #region Duration Settings
                        case PjCustomField.pjCustomTaskDuration:
                        case PjCustomField.pjCustomTaskDuration1:
                        case PjCustomField.pjCustomTaskDuration2:
                        case PjCustomField.pjCustomTaskDuration3:
                        case PjCustomField.pjCustomTaskDuration4:
                        case PjCustomField.pjCustomTaskDuration5:
                        case PjCustomField.pjCustomTaskDuration6:
                        case PjCustomField.pjCustomTaskDuration7:
                        case PjCustomField.pjCustomTaskDuration8:
                        case PjCustomField.pjCustomTaskDuration9:
                        case PjCustomField.pjCustomTaskDuration10:
                            // Duration slots pass the application's CalendarDuration value as the
                            // formula data type and make no separate data-format call.
                            MSPApp.Application.CustomFieldSetFormulaEx(customField
                                , cfInfo.Formula
                                , MSPApp.Application.CalendarDuration
                                , cfInfo.KeepResultsInSync);
                            break;
                        #endregion
                        #region Cost Settings
                        case PjCustomField.pjCustomTaskCost:
                        case PjCustomField.pjCustomTaskCost1:
                        case PjCustomField.pjCustomTaskCost2:
                        case PjCustomField.pjCustomTaskCost3:
                        case PjCustomField.pjCustomTaskCost4:
                        case PjCustomField.pjCustomTaskCost5:
                        case PjCustomField.pjCustomTaskCost6:
                        case PjCustomField.pjCustomTaskCost7:
                        case PjCustomField.pjCustomTaskCost8:
                        case PjCustomField.pjCustomTaskCost9:
                        case PjCustomField.pjCustomTaskCost10:
                            // Cost slots first set the data format to the project's
                            // CurrencyDigits, then pass that same digit count, as a string, as the
                            // formula's data type argument.
                            MSPApp.Application.CustomFieldSetDataFormat(customField, MSPApp.ActiveProject.CurrencyDigits);
                            MSPApp.Application.CustomFieldSetFormulaEx(customField
                                , cfInfo.Formula
                                , MSPApp.ActiveProject.CurrencyDigits.ToString()
                                , cfInfo.KeepResultsInSync);
                            break;
                        #endregion
                        #region Work Settings
                        case PjCustomField.pjCustomTaskWork:
                        case PjCustomField.pjCustomTaskWork1:
                        case PjCustomField.pjCustomTaskWork2:
                        case PjCustomField.pjCustomTaskWork3:
                        case PjCustomField.pjCustomTaskWork4:
                        case PjCustomField.pjCustomTaskWork5:
                        case PjCustomField.pjCustomTaskWork6:
                        case PjCustomField.pjCustomTaskWork7:
                        case PjCustomField.pjCustomTaskWork8:
                        case PjCustomField.pjCustomTaskWork9:
                        case PjCustomField.pjCustomTaskWork10:
                            // Work slots use the fixed value 5 both as the data format and as the
                            // formula data type argument.
                            MSPApp.Application.CustomFieldSetDataFormat(customField, 5);
                            MSPApp.Application.CustomFieldSetFormulaEx(customField
                                , cfInfo.Formula
                                , 5
                                , cfInfo.KeepResultsInSync);
                            break;
                        #endregion
                        default:
                            // Every other type gets pjFormulaDataTypeNone. The info's Formula and
                            // KeepResultsInSync are still applied.
                            MSPApp.Application.CustomFieldSetFormulaEx(customField
                                , cfInfo.Formula
                                , PjFormulaDataType.pjFormulaDataTypeNone
                                , cfInfo.KeepResultsInSync);
                            break;
                    }
                    // After this lookup the non-lookup branch leaves the try block and reaches the
                    // shared return true below.
                    newlyCreatedField = Prj.CustomFields.FindById(theConstant);
                }
                #endregion         
            }
            catch (Exception ex)
            {
                // Set exception
                SetException convert = new SetException();
                // A failure in any step is reported through SetException with this header, ending
                // and title, and the method returns false with newlyCreatedField null.
                convert.Header = "There was a error. The following data was not entered correctly:";
                convert.Ending = "Contact Jordan Rivers for help.";
                convert.Title = "Create Custom Field Error";
                convert.SetExceptionMessage(ex, true);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Creates New Custom Field
        /// </summary>
        /// <param name="cfInfo">Custom Field Info</param>
        /// <param name="newlyCreatedField">New MSP Custom Field if created</param>
        /// <returns>True if created. False if not.</returns>
        public bool CreateCustomField(ResourceCustomFieldInfo cfInfo, out CustomField newlyCreatedField)
        {
            // Follows the same claim, rename, format, then lookup-or-formula sequence as the task
            // overload, but returns from inside both branches.
            newlyCreatedField = null;
            try
            {
                PjCustomField customField = (PjCustomField)MSPApp.Application.CustomFieldGetNext(cfInfo.EnumPjCustomFieldType);
                PjField theConstant = (PjField)((int)customField);

                #region Setting the Custom Field Attributes
                MSPApp.Application.CustomFieldRename(customField, cfInfo.Name);
                MSPApp.Application.CustomFieldSetFormat(customField, cfInfo.EnumPjCustomFieldAttribute);
                #endregion

                #region Creation for Lookup Tables
                if (cfInfo.HasLookupTable)
                {
                    CustomFieldDefinition customDefinition = new CustomFieldDefinition();
                    customDefinition.CustomFieldID = customField.GetHashCode();
                    for (int i = 0; i < cfInfo.LookupTableEntries.Count; i++)
                    {
                        var v = cfInfo.LookupTableEntries[i];

                        // Resource Name is a constant value LookUpTableEntry
                        if (v.Value == "Resource Name")
                        {
                            // An entry valued exactly "Resource Name" gets the resource-name field
                            // constant as FieldEnum, written back into cfInfo's entries. As in the
                            // task overload, it is not copied into the Project entry.
                            var customFieldResourceName = (PjCustomField)ResourceName.ResourceNameValue;
                            v.FieldEnum = customFieldResourceName;
                            cfInfo.LookupTableEntries[i].FieldEnum = customFieldResourceName;
                        }

                        LookupTableEntry thisEntry = new LookupTableEntry
                        {
                            ID = v.ID
                            ,
                            Value = v.Value
                            ,
                            Color = v.Color
                        };
                        customDefinition.Entries.Add(thisEntry);
                    }

                    // Lookup Table check
                    string check = SaveCheck(cfInfo.Name);
                    // The same add-or-edit choice on SaveCheck's result as in the task overload.
                    if (check == "")
                    {
                        MSPApp.Application.GlobalCustomLookupTableAdd(customDefinition, false, false);
                    }
                    else
                    {
                        MSPApp.Application.GlobalCustomLookupTableEdit(check, customDefinition);
                    }

                    // Lookup Table activation and security
                    MSPApp.Application.CustomFieldValueListAdd((PjField)customDefinition.CustomFieldID, "Default", true, false);
                    MSPApp.Application.CustomFieldProtectLookup((PjField)customDefinition.CustomFieldID, cfInfo.ProtectValueList);
                    newlyCreatedField = Prj.CustomFields.FindById(theConstant);
                    return true;
                }
                else
                {
                    switch (cfInfo.EnumPjCustomFieldType)
                    {
                        // The base-calendar slot gets a lookup table named "System" and no formula
                        // at all.
                        case PjCustomField.pjCustomResourceBaseCalendar:
                            MSPApp.Application.CustomFieldSetLookupTable(customField, true, "System");
                            break;
                        case PjCustomField.pjCustomResourceCost:
                        case PjCustomField.pjCustomResourceCost1:
                        case PjCustomField.pjCustomResourceCost2:
                        case PjCustomField.pjCustomResourceCost3:
                        case PjCustomField.pjCustomResourceCost4:
                        case PjCustomField.pjCustomResourceCost5:
                        case PjCustomField.pjCustomResourceCost6:
                        case PjCustomField.pjCustomResourceCost7:
                        case PjCustomField.pjCustomResourceCost8:
                        case PjCustomField.pjCustomResourceCost9:
                        case PjCustomField.pjCustomResourceCost10:
                            // Resource cost slots, in this order, are marked as currency
                            // calculations, formatted with the project's CurrencyDigits and set to
                            // roll up, and then receive the formula with the digit count as its
                            // data type string.
                            MSPApp.Application.CustomFieldSetFormatEx(customField, PjCustomFieldAttributes.pjCalculationCurrency);
                            MSPApp.Application.CustomFieldSetDataFormat(customField, MSPApp.ActiveProject.CurrencyDigits);
                            MSPApp.Application.CustomFieldSetCalculation(customField, PjFormulaType.pjFormulaTypeRollup);
                            MSPApp.Application.CustomFieldSetFormulaEx(customField
                                , cfInfo.Formula
                                , MSPApp.ActiveProject.CurrencyDigits.ToString()
                                , cfInfo.KeepResultsInSync);
                            break;
                        case PjCustomField.pjCustomResourceWork:
                        case PjCustomField.pjCustomResourceWork1:
                        case PjCustomField.pjCustomResourceWork2:
                        case PjCustomField.pjCustomResourceWork3:
                        case PjCustomField.pjCustomResourceWork4:
                        case PjCustomField.pjCustomResourceWork5:
                        case PjCustomField.pjCustomResourceWork6:
                        case PjCustomField.pjCustomResourceWork7:
                        case PjCustomField.pjCustomResourceWork8:
                        case PjCustomField.pjCustomResourceWork9:
                        case PjCustomField.pjCustomResourceWork10:
                            // Resource work slots are marked as time calculations, use 5 as both
                            // data format and formula data type, and are set to roll up before the
                            // formula is applied.
                            MSPApp.Application.CustomFieldSetFormatEx(customField, PjCustomFieldAttributes.pjCalculationTime);
                            MSPApp.Application.CustomFieldSetDataFormat(customField, 5);
                            MSPApp.Application.CustomFieldSetCalculation(customField, PjFormulaType.pjFormulaTypeRollup);
                            MSPApp.Application.CustomFieldSetFormulaEx(customField
                                , cfInfo.Formula
                                , 5
                                , cfInfo.KeepResultsInSync);
                            break;
                        default:
                            // Other resource types get only the formula, with
                            // pjFormulaDataTypeNone.
                            MSPApp.Application.CustomFieldSetFormulaEx(customField
                                , cfInfo.Formula
                                , PjFormulaDataType.pjFormulaDataTypeNone
                                , cfInfo.KeepResultsInSync);
                            break;
                    }
                    newlyCreatedField = Prj.CustomFields.FindById(theConstant);
                    return true;
                }
                #endregion  
            }
            catch (Exception ex)
            {
                // Set exception
                SetException convert = new SetException(ex, true);
                // Here the SetException is built from the exception and the flag first, and then
                // given its header, ending and title. The method returns false with
                // newlyCreatedField null.
                convert.Header = "There was a error. The following data was not entered correctly:";
                convert.Ending = "Contact Jordan Rivers for help.";
                convert.Title = "Create Custom Field Error";
                return false;
            }
        }

        /// <summary>
        /// Creates New Custom Field
        /// </summary>
        /// <param name="cfInfo">Custom Field Info</param>
        /// <param name="newlyCreatedField">New MSP Custom Field if created</param>
        /// <returns>True if created. False if not.</returns>
        public bool CreateCustomField(ProjectCustomFieldInfo cfInfo, out CustomField newlyCreatedField)
        {
            newlyCreatedField = null;
            try
            {
                PjCustomField customField = (PjCustomField)MSPApp.Application.CustomFieldGetNext(cfInfo.EnumPjCustomFieldType);
                PjField theConstant = (PjField)((int)customField);

                #region Setting the Custom Field Attributes
                MSPApp.Application.CustomFieldRename(customField, cfInfo.Name);
                MSPApp.Application.CustomFieldSetFormat(customField, cfInfo.EnumPjCustomFieldAttribute);
                #endregion

                #region Creation for Lookup Tables
                if (cfInfo.HasLookupTable)
                {
                    CustomFieldDefinition customDefinition = new CustomFieldDefinition();
                    customDefinition.CustomFieldID = customField.GetHashCode();
                    // Project-level lookup entries are copied as they are, with no name-based
                    // FieldEnum substitution like the task and resource overloads use.
                    for (int i = 0; i < cfInfo.LookupTableEntries.Count; i++)
                    {
                        var v = cfInfo.LookupTableEntries[i];

                        LookupTableEntry thisEntry = new LookupTableEntry
                        {
                            ID = v.ID
                            ,
                            Value = v.Value
                            ,
                            Color = v.Color
                        };
                        customDefinition.Entries.Add(thisEntry);
                    }

                    // Lookup Table check
                    string check = SaveCheck(cfInfo.Name);
                    if (check == "")
                    {
                        MSPApp.Application.GlobalCustomLookupTableAdd(customDefinition, false, false);
                    }
                    else
                    {
                        MSPApp.Application.GlobalCustomLookupTableEdit(check, customDefinition);
                    }

                    // Lookup Table activation and security
                    MSPApp.Application.CustomFieldValueListAdd((PjField)customDefinition.CustomFieldID,"Default", true, false);
                    MSPApp.Application.CustomFieldProtectLookup((PjField)customDefinition.CustomFieldID, cfInfo.ProtectValueList);
                    newlyCreatedField = Prj.CustomFields.FindById(theConstant);
                    return true;
                }
                else
                {
                    // Start and finish date slots 1 to 10 take their calculation attribute from
                    // CalculateAs. Start gives pjCalculationStartDate and any other value gives
                    // pjCalculationDate. Other types keep only the format set earlier.
                    switch (cfInfo.EnumPjCustomFieldType)
                    {
                        case PjCustomField.pjCustomProjectFinishDate1:
                        case PjCustomField.pjCustomProjectFinishDate10:
                        case PjCustomField.pjCustomProjectFinishDate2:
                        case PjCustomField.pjCustomProjectFinishDate3:
                        case PjCustomField.pjCustomProjectFinishDate4:
                        case PjCustomField.pjCustomProjectFinishDate5:
                        case PjCustomField.pjCustomProjectFinishDate6:
                        case PjCustomField.pjCustomProjectFinishDate7:
                        case PjCustomField.pjCustomProjectFinishDate8:
                        case PjCustomField.pjCustomProjectFinishDate9:
                        case PjCustomField.pjCustomProjectStartDate1:
                        case PjCustomField.pjCustomProjectStartDate10:
                        case PjCustomField.pjCustomProjectStartDate2:
                        case PjCustomField.pjCustomProjectStartDate3:
                        case PjCustomField.pjCustomProjectStartDate4:
                        case PjCustomField.pjCustomProjectStartDate5:
                        case PjCustomField.pjCustomProjectStartDate6:
                        case PjCustomField.pjCustomProjectStartDate7:
                        case PjCustomField.pjCustomProjectStartDate8:
                        case PjCustomField.pjCustomProjectStartDate9:
                            if (cfInfo.CalculateAs == TypeDateOrEnd.Start) MSPApp.Application.CustomFieldSetFormatEx(customField, PjCustomFieldAttributes.pjCalculationStartDate);
                            else MSPApp.Application.CustomFieldSetFormatEx(customField, PjCustomFieldAttributes.pjCalculationDate);
                            break;
                        default:
                            break;
                    }
                    // Unlike the task and resource overloads, the formula is set after the switch
                    // for every non-lookup project field, always with pjFormulaDataTypeNone.
                    MSPApp.Application.CustomFieldSetFormulaEx(customField
                        , cfInfo.Formula
                        , PjFormulaDataType.pjFormulaDataTypeNone
                        , cfInfo.KeepResultsInSync);
                    newlyCreatedField = Prj.CustomFields.FindById(theConstant);
                    return true;
                }
                #endregion         
            }
            catch (Exception ex)
            {
                // Set exception
                SetException convert = new SetException(ex, true);
                // As in the resource overload, the SetException is built before its texts are set,
                // and the result is false with newlyCreatedField null.
                convert.Header = "There was a error. The following data was not entered correctly:";
                convert.Ending = "Contact Jordan Rivers for help.";
                convert.Title = "Create Custom Field Error";
                return false;
            }
        }
        #endregion

        #region Generic Utilities
        /// <summary>
        /// Scans GetProjectCustomFields in order with exact, case-sensitive name comparison. The
        /// first match is returned. An empty list or no match gives null and false.
        /// </summary>
        public bool FieldNameAlreadyExists(string fieldName, out InterfaceCustomFieldInfo cfExists)
        {
            cfExists = null;
            var cfs = GetProjectCustomFields();
            foreach (var item in cfs)
            {
                if (item.Name == fieldName)
                {
                    cfExists = item;
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Scans GetResourceCustomFields in the same way. The declared type of the caller's out
        /// variable decides which of the two overloads runs.
        /// </summary>
        public bool FieldNameAlreadyExists(string fieldName, out InterfaceResourceCustomFieldInfo cfExists)
        {
            cfExists = null;
            var cfs = GetResourceCustomFields();
            foreach (var item in cfs)
            {
                if (item.Name == fieldName)
                {
                    cfExists = item;
                    return true;
                }
            }
            return false;
        }

        #endregion
    }
}
