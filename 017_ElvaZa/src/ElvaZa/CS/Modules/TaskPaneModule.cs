/*
 * Registers one task pane implementation in the Prism container eight times, once for each member
 * of the task pane enum, with that member's name as the registration key. Callers get a pane by
 * resolving the interface with the matching name string.
 */
using Prism.Ioc;
using Prism.Modularity;
using ElvaZa.CS.Utilities;

namespace ElvaZa.CS.Modules
{
    public class TaskPaneModule : IModule
    {
        public void RegisterTypes(IContainerRegistry containerRegistry)
        {
            // The key comes from the enum member's ToString, so renaming a member changes the key
            // callers must use; for example, DependencyTracer registers under "DependencyTracer".
            containerRegistry.RegisterSingleton<ISSITaskPane, BRASATECTaskPane>(BRASATECTaskPaneType.DependencyTracer.ToString());
            containerRegistry.RegisterSingleton<ISSITaskPane, BRASATECTaskPane>(BRASATECTaskPaneType.FourteenPointAssessment.ToString());
            containerRegistry.RegisterSingleton<ISSITaskPane, BRASATECTaskPane>(BRASATECTaskPaneType.WatchList.ToString());
            containerRegistry.RegisterSingleton<ISSITaskPane, BRASATECTaskPane>(BRASATECTaskPaneType.Toolbox.ToString());
            containerRegistry.RegisterSingleton<ISSITaskPane, BRASATECTaskPane>(BRASATECTaskPaneType.ChangeImporter.ToString());
            containerRegistry.RegisterSingleton<ISSITaskPane, BRASATECTaskPane>(BRASATECTaskPaneType.ChangeRecorder.ToString());
            containerRegistry.RegisterSingleton<ISSITaskPane, BRASATECTaskPane>(BRASATECTaskPaneType.CasperAI.ToString());
            containerRegistry.RegisterSingleton<ISSITaskPane, BRASATECTaskPane>(BRASATECTaskPaneType.SubtasksTool.ToString());
        }

        /// <summary>
        /// Nothing is set up after registration, so all of the module's work happens in
        /// RegisterTypes.
        /// </summary>
        public void OnInitialized(IContainerProvider containerProvider)
        {
        }
    }
}

/// <summary>
/// Members take implicit values 0 through 7 in declaration order, so FourteenPointAssessment is 3,
/// but registration keys use the names, not these values.
/// </summary>
public enum BRASATECTaskPaneType
{
    DependencyTracer,
    WatchList,
    Toolbox,
    FourteenPointAssessment,
    ChangeRecorder,
    ChangeImporter,
    CasperAI,
    SubtasksTool,
}
