using Microsoft.Office.Interop.MSProject;
using CyraVik.Common.TextServices;
using System;

namespace MSProjectUtilities.Extensions
{
  /// <summary>
  /// Extensions for both within and outside MSP helper classes
  /// </summary>
  public static class MSPViewExtensions
  {
    #region Methods
    /// <summary>
    /// Whether or not the view is a built-in view
    /// </summary>
    /// <param name="v">This view</param>
    /// <returns>A bool value</returns>
    public static bool BuiltIn(this View v)
    {
      // Check each built in view
      foreach (MSPBuiltInView viewName in Enum.GetValues(typeof(MSPBuiltInView)))
      {
        // Return true if name equals
        if (v.Name == viewName.DescriptionAttr())
          return true;
      }

      // Matching is exact and case-sensitive against the enum Description text, so a renamed or
      // localized view name counts as custom.
      return false;
    }
    /// <summary>
    /// Whether or not the filter is a built-in filter
    /// </summary>
    /// <param name="f">This filter</param>
    /// <returns>A bool value</returns>
    public static bool BuiltIn(this Filter f)
    {
      // Check each built in filter
      foreach (MSPBuiltInFilter filtName in Enum.GetValues(typeof(MSPBuiltInFilter)))
      {
        // Return true if name equals
        if (f.Name == filtName.DescriptionAttr())
          return true;
      }

      // A filter only counts as built in when its name equals a MSPBuiltInFilter description
      // exactly, including any trailing "...".
      return false;
    }
    /// <summary>
    /// Whether or not the table is a built-in table
    /// </summary>
    /// <param name="t">This table</param>
    /// <returns>A bool value</returns>
    public static bool BuiltIn(this Table t)
    {
      // Check each built in table
      foreach (MSPBuiltInTable tableName in Enum.GetValues(typeof(MSPBuiltInTable)))
      {
        // Return true if name equals
        if (t.Name == tableName.DescriptionAttr())
          return true;
      }

      // A table only counts as built in when its name equals a MSPBuiltInTable description
      // exactly; case and spacing must match.
      return false;
    }
    /// <summary>
    /// Whether or not the group is a built-in group
    /// </summary>
    /// <param name="g">This group</param>
    /// <returns>A bool value</returns>
    public static bool BuiltIn(this Group g)
    {
      // Check each built in group
      foreach (MSPBuiltInGroup groupName in Enum.GetValues(typeof(MSPBuiltInGroup)))
      {
        // Return true if name equals
        if (g.Name.Replace("&", "") == groupName.DescriptionAttr())
          return true;
      }

      // Ampersands are removed from the group name before comparing, so a name like "Active &&
      // Inactive" style accelerators still match the plain description.
      return false;
    }

    /// <summary>
    /// Indicates if a view supports grouping
    /// </summary>
    /// <param name="view">The view</param>
    /// <returns>A bool</returns>
    public static bool CanGroup(this ViewSingle view)
    {
      // A null view supports nothing, so callers can pass an unresolved view without checking
      // first.
      if (view == null)
        return false;

      // Only these screens allow grouping; every other screen, including forms and the calendar,
      // returns false.
      switch (view.Screen)
      {
        case PjViewScreen.pjGantt:
        case PjViewScreen.pjNetworkDiagram:
        case PjViewScreen.pjTaskSheet:
        case PjViewScreen.pjResourceSheet:
        case PjViewScreen.pjTaskUsage:
        case PjViewScreen.pjResourceUsage:
        case PjViewScreen.pjResourceScheduling:
          return true;
      }

      return false;
    }
    /// <summary>
    /// Indicates if a view supports filtering
    /// </summary>
    /// <param name="view">The view</param>
    /// <returns>A bool</returns>
    public static bool CanFilter(this ViewSingle view)
    {
      // A null view cannot be filtered.
      if (view == null)
        return false;

      switch (view.Screen)
      {
        case PjViewScreen.pjGantt:
        case PjViewScreen.pjNetworkDiagram:
        case PjViewScreen.pjRelationshipDiagram:
        case PjViewScreen.pjTaskForm:
        case PjViewScreen.pjTaskSheet:
        case PjViewScreen.pjResourceSheet:
        case PjViewScreen.pjRSVDoNotUse:
        case PjViewScreen.pjTaskDetailsForm:
        case PjViewScreen.pjTaskNameForm:
        case PjViewScreen.pjResourceNameForm:
        case PjViewScreen.pjTaskUsage:
        case PjViewScreen.pjResourceUsage:
        case PjViewScreen.pjResourceScheduling:
        // This screen value has no named member here and is cast from its number; it is matched
        // the same as the named screens.
        case (PjViewScreen)22:
          return true;
      }

      return false;
    }
    /// <summary>
    /// Indicates if a view supports sorting
    /// </summary>
    /// <param name="view">The view</param>
    /// <returns>A bool</returns>
    public static bool CanSort(this ViewSingle view)
    {
      // A null view cannot be sorted.
      if (view == null)
        return false;

      // Unlike filtering, the network diagram is left out of the sortable screens.
      switch (view.Screen)
      {
        case PjViewScreen.pjGantt:
        case PjViewScreen.pjRelationshipDiagram:
        case PjViewScreen.pjTaskForm:
        case PjViewScreen.pjTaskSheet:
        case PjViewScreen.pjResourceSheet:
        case PjViewScreen.pjRSVDoNotUse:
        case PjViewScreen.pjTaskDetailsForm:
        case PjViewScreen.pjTaskNameForm:
        case PjViewScreen.pjResourceNameForm:
        case PjViewScreen.pjTaskUsage:
        case PjViewScreen.pjResourceUsage:
        case PjViewScreen.pjResourceScheduling:
          return true;
      }

      return false;
    }
    /// <summary>
    /// Indicates if a view supports highlighting
    /// </summary>
    /// <param name="view">The view</param>
    /// <returns>A bool</returns>
    public static bool CanHighlight(this ViewSingle view)
    {
      // A null view cannot be highlighted.
      if (view == null)
        return false;

      // The calendar is in this list even though it cannot be grouped, sorted or filtered here.
      switch (view.Screen)
      {
        case PjViewScreen.pjGantt:
        case PjViewScreen.pjNetworkDiagram:
        case PjViewScreen.pjTaskSheet:
        case PjViewScreen.pjResourceSheet:
        case PjViewScreen.pjCalendar:
        case PjViewScreen.pjTaskUsage:
        case PjViewScreen.pjResourceUsage:
          return true;
      }

      return false;
    }
    /// <summary>
    /// Indicates if a view supports expand and collpase: hide sub items
    /// </summary>
    /// <param name="view">The view</param>
    /// <returns>A bool</returns>
    public static bool CanHideCollapsableItems(this ViewSingle view)
    {
      // A null view has no collapsible items.
      if (view == null)
        return false;

      // Only task-based outline screens are listed; resource screens always return false.
      switch (view.Screen)
      {
        case PjViewScreen.pjGantt:
        case PjViewScreen.pjNetworkDiagram:
        case PjViewScreen.pjTaskSheet:
        case PjViewScreen.pjTaskUsage:
          return true;
      }

      return false;
    }
    #endregion
  }
}
