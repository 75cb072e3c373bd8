using System;
using System.Collections.Generic;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.Fields;

namespace MSProjectUtilities
{
  public interface IMSPFieldHelper : IDisposable
  {
    /// <summary>
    /// Reloads the custom fields so CustomFields matches the current project.
    /// </summary>
    void RefreshCustomFields();
    /// <summary>
    /// Gets a field by its type value
    /// </summary>
    /// <param name="fieldConstant">Example : pjTaskCost</param>
    /// <returns>MSPFieldInfo object corresponding to the given type field (value and text are set to the empty string</returns>
    IMSPField GetMSPField(PjField fieldConstant);
    /// <summary>
    /// Gets a field by its type name
    /// </summary>
    /// <param name="fieldName">Example : "Cost"</param>
    /// <param name="fieldType">Example : pjTask</param>
    /// <returns>MSPFieldInfo object corrsponding to the field name (value and text are set to the empty string</returns>
    IMSPField GetMSPField(string fieldName, PjFieldType fieldType);
    /// <summary>
    /// Gets a field of a specific data type
    /// </summary>
    /// <param name="dataType">The data type</param>
    /// <param name="entityType">The field type, task or resource</param>
    /// <returns>MSPFieldInfo object (value and text are set to the empty string</returns>
    List<IMSPField> GetMSPFields(MSPFieldDataType dataType, PjFieldType entityType = PjFieldType.pjTask);
    /// <summary>
    /// Gets a field using a set of data types
    /// </summary>
    /// <param name="dataType">The data types</param>
    /// <param name="entityType">The field type, task or resource</param>
    /// <returns>MSPFieldInfo object (value and text are set to the empty string</returns>
    List<IMSPField> GetMSPFields(HashSet<MSPFieldDataType> dataType, PjFieldType entityType = PjFieldType.pjTask);
    /// <summary>
    /// Holds the custom fields as of the most recent refresh.
    /// </summary>
    List<IMSPField> CustomFields { get; }
  }
}
