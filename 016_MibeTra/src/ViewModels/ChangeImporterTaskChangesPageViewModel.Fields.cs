/*
 * Holds the full tracked change hierarchy for the task changes page.
 */
using System.Collections.Generic;

namespace MibeTra.ViewModels
{
    public partial class ChangeImporterTaskChangesPageViewModel
    {
        private List<MibeTra.Models.TrackedChangeHierarchicalItem> _allChangesHierarchy;
    }
}
