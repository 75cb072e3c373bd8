/*
 * Declares setup and load steps for bindable settings classes.
 */
using Prism.Mvvm;
using CyraVik.Common.Registry;

namespace TalteRo.Settings
{
    public abstract class BRASATECSettingsBase : BindableBase
    {

        protected abstract void SetupSettings();

        protected abstract void GetSettings();
    }
}
