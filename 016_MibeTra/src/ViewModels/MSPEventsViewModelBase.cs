using MSProjectUtilities;
using Microsoft.Office.Interop.MSProject;


namespace MibeTra.ViewModels
{
    /// <summary>
    /// Basic ViewModel class to provide bound forms with access to MSP events, as well as basic connections with MSP application and Project
    /// </summary>
    public abstract class MSPEventsViewModelBase : MSProjectViewModelBase
    {
        #region Constructors

        /// <summary>
        /// The open plan is read once here, so a plan activated later is not picked up until the
        /// view model is rebuilt.
        /// </summary>
        public MSPEventsViewModelBase(IMSPHelper mspHelper) : base(mspHelper)
        {
            _prjEvents = _mspHelper.Application;
            _activePrj = _mspHelper.Application.ActiveProject;
            EventsHookedUp = false;
        }


        #endregion
    }
}
