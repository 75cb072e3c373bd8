/*
 * A disposable status bar with an on/off state and a method to toggle it.
 */
using Microsoft.Office.Interop.MSProject;
using CyraVik.Common.Events;
using System;

namespace TalteRo.StatusBar
{
    public interface ISSIStatusBar : IHasEvents, IDisposable
    {
        bool TurnedOn { get; set; }

        void ToggleStatusBar();
    }
}
