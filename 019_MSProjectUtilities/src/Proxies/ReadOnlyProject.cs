/*
 * Declares a class exposing seven Microsoft Project document events, each typed with the interop
 * library's own delegate.
 */
using Microsoft.Office.Interop.MSProject;
namespace MSProjectUtilities.Proxies
{
    public class ReadOnlyProject
    {
        /// <summary>
        /// Because these reuse the interop delegate types, a handler written for those delegates
        /// can subscribe here without changes.
        /// </summary>
        public event _EProjectDoc_OpenEventHandler Open;
        public event _EProjectDoc_BeforeCloseEventHandler BeforeClose;
        public event _EProjectDoc_BeforeSaveEventHandler BeforeSave;
        public event _EProjectDoc_BeforePrintEventHandler BeforePrint;
        public event _EProjectDoc_CalculateEventHandler Calculate;
        public event _EProjectDoc_ChangeEventHandler Change;
        public event _EProjectDoc_DeactivateEventHandler Deactivate;
    }
}
