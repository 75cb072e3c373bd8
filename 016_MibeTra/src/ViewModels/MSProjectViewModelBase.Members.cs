/*
 * Shared state of the MS Project view model base: the helper, the application event source, the
 * active project and an events-attached flag.
 */
using MSProjectUtilities;
using Microsoft.Office.Interop.MSProject;

namespace MibeTra.ViewModels
{
    public abstract partial class MSProjectViewModelBase
    {
        protected IMSPHelper _mspHelper;
        protected _EProjectApp2_Event _prjEvents;
        protected Project _activePrj;

        /// <summary>
        /// Only derived classes set this. Their HookupEvents and UnhookEvents check it to avoid
        /// attaching or detaching twice.
        /// </summary>
        public bool EventsHookedUp { get; protected set; }
    }
}
