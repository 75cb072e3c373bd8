namespace ElvaZa.CS.Utilities
{
    /// <summary>
    /// Names of the dialogs the ribbon opens through the dialog service, as their views are registered.
    /// </summary>
    public enum FormRegionNames
    {
        AddCommonDependency,
        AldeTixUpdaterForm,
        ChangeRecorderOptions,
        ConnectingPath,
        DirectionalPath,
        DistributeProjects,
        ElvaZaAddInSettings,
        ExternalDependencyConverter,
        FloatingProgressBar,
        HandoffIdentifier,
        IPMDARExportView,
        IntegrateProjects,
        MasterProjectLinker,
        MemoryYesNo,
        MultiProjectToolsCommonSettings,
        SSIDatePicker,
        ScheduleSanitizer,
        ServerFileDownloader,
        SetupEnterpriseFields,
        SingleFieldSelector,
        SyncRemoteProjects,
    }
}
