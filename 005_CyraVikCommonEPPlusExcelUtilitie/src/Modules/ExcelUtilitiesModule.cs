using Prism.Ioc;
using Prism.Modularity;

namespace CyraVik.Common.EPPlusExcelUtilities.Modules
{
    /// <summary>
    /// Registers the Excel helper with the Prism container. The module needs no setup after it is
    /// initialized.
    /// </summary>
    public class ExcelUtilitiesModule : IModule
    {
        public void OnInitialized(IContainerProvider containerProvider)
        {
            
        }

        public void RegisterTypes(IContainerRegistry containerRegistry)
        {
            // Register creates a new BRASATECExcelHelper on each resolve.
            containerRegistry.Register<ISSIExcelHelper, BRASATECExcelHelper>();
        }
    }
}
