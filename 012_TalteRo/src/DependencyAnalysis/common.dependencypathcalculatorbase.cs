/*
 * Base for path calculators. The constructor stores the integrated project helper it is given, and
 * derived classes keep their settings in the protected field typed by TSettings.
 */
using MSPTools = MSProjectUtilities;
using MSProjectUtilities.MultiProject;

namespace TalteRo.DependencyAnalysis
{
    public abstract partial class DependencyPathCalculatorBase<TSettings, TOut>
        where TSettings : DependencyPathToolSettings
    {
        #region Protected Fields
        protected TSettings _settings;
        #endregion
        #region Public Constructors
        public DependencyPathCalculatorBase(IMSPIntegratedProjectHelper mph)
        {
            this._mph = mph;
        }
        #endregion
    }
}
