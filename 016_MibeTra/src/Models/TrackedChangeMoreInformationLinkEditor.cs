/*
 * Opens a change-description window for a tracked-change hierarchical item. A snapshot change
 * shows the snapshot's detailed message, and any other change shows the item's verbose
 * description.
 */
using MibeTra.WinFormHosts;
using TalteRo.ChangeTracking;
using TalteRo.ChangeTracking.Snapshots;
using CyraVik.WPF.Extended;

namespace MibeTra.Models
{
    /// <summary>
    /// Used for displaying a more information link for a tracked change hierarchical item.
    /// </summary>
    public class TrackedChangeMoreInformationLinkEditor : IMoreInformationLinkEditor
    {
        public void ShowDialog(object datasource)
        {
            // Any other data source, including null, shows nothing.
            if(!(datasource is TrackedChangeHierarchicalItem tci)) { return; }
            string txt = tci.VerboseChangeDescription;
            if(tci.TrackedChange?.NodeType == TrackedChangeNodeType.Snapshot)
            {
                if(tci.TrackedChange is TrackedSnapshot snap)
                {
                    txt = snap.GetDetailedChangeMessage();
                }
            }
            WinFrmChangeDescription.ShowForm(txt, null);
        }
    }
}
