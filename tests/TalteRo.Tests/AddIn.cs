/*
 * Builds, for each test, the add-in's Prism container over a fresh temporary copy of a schedule,
 * so tests resolve the real services and drive them against an open project. The constructor
 * resets the view, opens the copy, registers the host application and shared singletons, lets each
 * module register its types, then publishes the container and initializes the licensing service
 * last. Dispose tears the container down and closes every open project without saving. xUnit
 * creates a new instance per test, and parallel runs are turned off because the tests share the
 * host's static event and state fields.
 */
using System;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using CyraVik.Common;
using CyraVik.Common.Modules;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Modules;
using Prism.Events;
using Prism.Ioc;
using Prism.Modularity;
using Prism.Unity;
using TalteRo.Modules;
using Xunit;
using Task = Microsoft.Office.Interop.MSProject.Task;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace TalteRo.Tests
{
    /// <summary>
    /// The container the MS Project add-in builds (its modules and the host's application), over a fresh
    /// copy of examples/Sample.xml opened in the MS Project stand-in.
    /// </summary>
    public class AddIn : IDisposable
    {
        public readonly Application App = new ApplicationClass();
        public readonly Project Prj;
        public readonly IContainerExtension Container = new UnityContainerExtension();

        public AddIn()
        {
            // Clearing filters and showing summary tasks before opening makes the view list every
            // task, so tests that select rows by ID hit the rows they expect.
            App.FilterClear();
            App.SummaryTasksShow(true);
            Prj = Open();
            Container.RegisterInstance<IContainerExtension>(Container);
            Container.RegisterInstance(App);
            Container.RegisterInstance<IMSPApp>(new MSPApp(App));
            Container.RegisterSingleton<IEventAggregator, EventAggregator>();
            Container.RegisterSingleton<IAldeTix, AldeTix>();
            IModule[] modules = { new BRASATECHelperModule(), new CyraVik.Common.EPPlusExcelUtilities.Modules.ExcelUtilitiesModule(), new BRASATECLicensingModule(), new BRASATECUpdatingModule(), new MSPUtilitiesModule(),
                new DependencyAnalysisModule(), new MultiProjectModule(), new RiskAssessmentsModule(), new SanitizerModule(),
                new ScheduleHealthModule(), new StatusingModule(), new ToolboxModule() };
            foreach (var m in modules) m.RegisterTypes(Container);
            // The locator is set before the resolve below, so code that finds the container
            // through the locator gets this one.
            ContainerLocator.SetContainerExtension(() => Container);
            Container.Resolve<IAldeTix>().Initialize(AldeTixName.SSI_Tools_For_MSProject, DateTime.Today, "1.0.0", () => { });
        }

        /// <summary>Opens a fresh copy of examples/Sample.xml, or of the named schedule in tests/data.</summary>
        public Project Open(string testData = null)
        {
            var copy = Path.Combine(Path.GetTempPath(), "talte-" + Guid.NewGuid().ToString("N") + ".xml");
            // Each copy gets a new GUID file name, so copies stay apart and edits never reach the
            // source schedules.
            File.Copy(testData == null ? Path.Combine(Path.GetDirectoryName(SourceFile()), "..", "..", "examples", "Sample.xml") : Path.Combine(Path.GetDirectoryName(SourceFile()), "..", "data", testData), copy);
            Assert.True(App.FileOpen(copy));
            return App.ActiveProject;
        }

        public T Resolve<T>() => Container.Resolve<T>();

        /// <summary>
        /// Null entries come from blank rows and are skipped; First throws when no task has the
        /// name.
        /// </summary>
        public Task T(string name, Project p = null) => (p ?? Prj).Tasks.Cast<Task>().First(t => t != null && t.Name == name);

        public void Dispose()
        {
            ((UnityContainerExtension)Container).Instance.Dispose();
            while (App.ActiveProject != null) App.FileCloseEx(PjSaveType.pjDoNotSave);
        }

        /// <summary>
        /// CallerFilePath supplies this file's path at compile time, so data files are found beside
        /// the sources rather than the build output.
        /// </summary>
        static string SourceFile([CallerFilePath] string path = null) => path;
    }
}
