/*
 * Holds one named set of sanitizer choices for a Microsoft Project file and stores it as indented
 * JSON in the install directory's Settings\Sanitizer Settings folder. Each DeleteAll switch has a
 * matching list of item names; the other flags, FieldsToSanitize and SanitizationOption stand on
 * their own. Saving first empties every list whose DeleteAll switch is on, then serializes the
 * object to <name>.json. Static helpers find the folder through IAldeTix resolved from the Prism
 * container, list its files, load a file by path, and copy a JSON file the user picks into the
 * folder once it deserializes.
 */
using MSProjectUtilities;
using Newtonsoft.Json;
using Prism.Ioc;
using Prism.Mvvm;
using CyraVik.Common;
using CyraVik.Common.FileServices;
using CyraVik.Common.Settings;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace TalteRo.Sanitization
{
    /// <summary>
    /// Prism's BindableBase supplies SetProperty, which assigns the backing field and raises
    /// PropertyChanged only when the new value differs from the old one.
    /// </summary>
    public class SanitizerSettings : BindableBase, ISanitizerSettings, ISavableSettings, IResettable, IDisposable
    {
        public event EventHandler AfterReset;

        private string name;

        public string Name
        {
            get { return name; }
            set { SetProperty(ref name, value); }
        }

        /// <summary>
        /// This flag and the four after it have no name list and are not touched by
        /// CheckProjectItemsToSanitize.
        /// </summary>
        private bool _deleteResourceSheet;
        public bool DeleteResourceSheet
        {
            get { return _deleteResourceSheet; }
            set { SetProperty(ref _deleteResourceSheet, value); }
        }

        private bool _deleteResourceAssignments;
        public bool DeleteResourceAssignments
        {
            get { return _deleteResourceAssignments; }
            set { SetProperty(ref _deleteResourceAssignments, value); }
        }

        private bool _clearResourceCostRates;
        public bool ClearResourceCostRates
        {
            get { return _clearResourceCostRates; }
            set { SetProperty(ref _clearResourceCostRates, value); }
        }

        private bool _clearBaslineWork;
        public bool ClearBaselineWork
        {
            get { return _clearBaslineWork; }
            set { SetProperty( ref _clearBaslineWork, value); }
        }

        private bool _clearBaslineCost;
        public bool ClearBaselineCost
        {
            get { return _clearBaslineCost; }
            set { SetProperty(ref _clearBaslineCost, value); }
        }

        /// <summary>
        /// Each DeleteAll flag from here on has a matching ToSanitize list that SaveAs empties
        /// while the flag is true, so a file written by SaveAs holds no names for a category set to
        /// delete all.
        /// </summary>
        private bool _deleteAllViews;
        public bool DeleteAllViews
        {
            get { return _deleteAllViews; }
            set { SetProperty(ref _deleteAllViews, value); }
        }

        private bool _deleteAllTaskTables;
        public bool DeleteAllTaskTables
        {
            get { return _deleteAllTaskTables; }
            set { SetProperty(ref _deleteAllTaskTables, value); }
        }

        private bool _deleteAllResourceTables;
        public bool DeleteAllResourceTables
        {
            get { return _deleteAllResourceTables; }
            set { SetProperty(ref _deleteAllResourceTables, value); }
        }

        private bool _deleteAllTaskFilters;
        public bool DeleteAllTaskFilters
        {
            get { return _deleteAllTaskFilters; }
            set { SetProperty(ref _deleteAllTaskFilters, value); }
        }

        private bool _deleteAllResourceFilters;
        public bool DeleteAllResourceFilters
        {
            get { return _deleteAllResourceFilters; }
            set { SetProperty(ref _deleteAllResourceFilters, value); }
        }
        private bool _deleteAllTaskGroups;
        public bool DeleteAllTaskGroups
        {
            get { return _deleteAllTaskGroups; }
            set { SetProperty(ref _deleteAllTaskGroups, value); }
        }

        private bool _deleteAllResourceGroups;
        public bool DeleteAllResourceGroups
        {
            get { return _deleteAllResourceGroups; }
            set { SetProperty(ref _deleteAllResourceGroups, value); }
        }

        /// <summary>
        /// The field is named _deleteMacros but the property is DeleteAllMacros, and the JSON key
        /// follows the property name.
        /// </summary>
        private bool _deleteMacros;
        public bool DeleteAllMacros
        {
            get { return _deleteMacros; }
            set { SetProperty(ref _deleteMacros, value); }
        }

        private bool _deleteAllCustomProperties;
        public bool DeleteAllCustomProperties
        {
            get { return _deleteAllCustomProperties; }
            set { SetProperty(ref _deleteAllCustomProperties, value); }
        }

        private OperationOption _sanitizationOption;
        public OperationOption SanitizationOption
        {
            get { return _sanitizationOption; }
            set { SetProperty(ref _sanitizationOption, value); }
        }

        /// <summary>
        /// Starts as an empty array, not null, so a new object serializes it as []. SetProperty
        /// compares arrays and lists by reference, so assigning a new collection raises
        /// PropertyChanged, while editing the existing one in place does not.
        /// </summary>
        private Microsoft.Office.Interop.MSProject.PjField[] _fieldsToSanitize = new Microsoft.Office.Interop.MSProject.PjField[] { };
        public Microsoft.Office.Interop.MSProject.PjField[] FieldsToSanitize
        {
            get { return _fieldsToSanitize; }
            set { SetProperty(ref _fieldsToSanitize, value); }
        }

        /// <summary>
        /// The lists start empty. When JsonConvert fills an object, by default it adds the file's
        /// items to these existing lists, and because the constructor leaves them empty, a loaded
        /// list holds just the file's entries.
        /// </summary>
        private List<string> _viewsToSanitize = new List<string>();
        public List<string> ViewsToSanitize
        {
            get { return _viewsToSanitize; }
            set { SetProperty(ref _viewsToSanitize, value); }
        }

        private List<string> _taskTablesToSanitize = new List<string>();
        public List<string> TaskTablesToSanitize
        {
            get { return _taskTablesToSanitize; }
            set { SetProperty(ref _taskTablesToSanitize, value); }
        }

        private List<string> _resourceTablesToSanitize = new List<string>();
        public List<string> ResourceTablesToSanitize
        {
            get { return _resourceTablesToSanitize; }
            set { SetProperty(ref _resourceTablesToSanitize, value); }
        }

        private List<string> _taskGroupsToSanitize = new List<string>();
        public List<string> TaskGroupsToSanitize
        {
            get { return _taskGroupsToSanitize; }
            set { SetProperty(ref _taskGroupsToSanitize, value); }
        }

        private List<string> _resourceGroupsToSanitize = new List<string>();
        public List<string> ResourceGroupsToSanitize
        {
            get { return _resourceGroupsToSanitize; }
            set { SetProperty(ref _resourceGroupsToSanitize, value); }
        }

        private List<string> _taskFiltersToSanitize = new List<string>();
        public List<string> TaskFiltersToSanitize
        {
            get { return _taskFiltersToSanitize; }
            set { SetProperty(ref _taskFiltersToSanitize, value); }
        }

        private List<string> _resourceFiltersToSanitize = new List<string>();
        public List<string> ResourceFiltersToSanitize
        {
            get { return _resourceFiltersToSanitize; }
            set { SetProperty(ref _resourceFiltersToSanitize, value); }
        }

        private List<string> _macrosToSanitize = new List<string>();
        public List<string> MacrosToSanitize
        {
            get { return _macrosToSanitize; }
            set { SetProperty(ref _macrosToSanitize, value); }
        }

        /// <summary>
        /// This list has no DeleteAll switch, so SaveAs does not clear it.
        /// </summary>
        private List<string> _summaryPropertiesToSanitize = new List<string>();
        public List<string> SummaryPropertiesToSanitize
        {
            get { return _summaryPropertiesToSanitize; }
            set { SetProperty(ref _summaryPropertiesToSanitize, value); }
        }

        private List<string> _customPropertiesToSanitize = new List<string>();
        public List<string> CustomPropertiesToSanitize
        {
            get { return _customPropertiesToSanitize; }
            set { SetProperty(ref _customPropertiesToSanitize, value); }
        }

        /// <summary>
        /// This property is serialized too, so on load the value stored in the file replaces the
        /// one the constructor computed.
        /// </summary>
        public string DirectoryLocation { get; set; }

        private readonly IAldeTix _brasatecApp;

        /// <summary>
        /// JsonConvert runs this parameterless constructor whenever it loads a file. That means
        /// every load and every import check makes sure the folder exists and rewrites None.json
        /// before the file's values are applied.
        /// </summary>
        public SanitizerSettings()
        {
            var brasatecApp = Prism.Ioc.ContainerLocator.Container.Resolve<IAldeTix>();
            _brasatecApp = brasatecApp;

            CreateSanitizerSettingsDirectory(_brasatecApp);

            var directoryLocation = Path.Combine(brasatecApp.InstallDirectory, "Settings", "Sanitizer Settings");
            this.DirectoryLocation = directoryLocation;
            Name = "None";
            // Overwrites None.json with the default values each time an instance is created, and
            // the result of the save is not checked.
            SaveAs("None");
        }

        /// <summary>
        /// Writes to &lt;Name&gt;.json. Setting a new Name and then calling Save therefore creates
        /// a new file and leaves the old one in place.
        /// </summary>
        public bool Save()
        {
            return SaveAs(Name);
        }

        /// <summary>
        /// Saves the current settings to a JSON file, but using <paramref name="settingsName"/> as the name of the file.
        /// </summary>
        /// <param name="settingsName">The name to save the current settings under</param>
        /// <returns>true is successfully saved, false if otherwise</returns>
        public bool SaveAs(string settingsName)
        {
            // Runs before the try block, so it changes this object's lists even when the write
            // later fails.
            CheckProjectItemsToSanitize();
            try
            {
                // For example, settingsName "Weekly" gives Settings\Sanitizer
                // Settings\Weekly.json, which GetSafePath resolves against InstallDirectory; when
                // it returns false, nothing is written.
                var relativePathToFile = Path.Combine("Settings", "Sanitizer Settings", settingsName + ".json");
                if (!FileHelper.GetSafePath(_brasatecApp.InstallDirectory, relativePathToFile, out string absolutePathToFile))
                    return false;

                // The JSON includes Name and DirectoryLocation along with the switches and lists,
                // so a loaded file brings them back.
                string jsonString = JsonConvert.SerializeObject(this, Formatting.Indented);

                // WriteAllText creates the file or overwrites it; any exception, such as denied
                // access, ends in the false result.
                File.WriteAllText(absolutePathToFile, jsonString);

                return true;
            }
            catch(Exception)
            {
                return false;
            }
        }

        public void ResetToDefault()
        {
        }

        /// <summary>
        /// Clears the project items to sanitize that have a corresponding delete all selected at the time of saving.
        /// </summary>
        /// <example>When the save method is called checks if 'DeleteAllViews' is checked. If so clears the list of views to sanitize.</example>
        private void CheckProjectItemsToSanitize()
        {
            if (DeleteAllViews)
                ViewsToSanitize.Clear();

            if (DeleteAllTaskTables)
                TaskTablesToSanitize.Clear();

            if (DeleteAllResourceTables)
                ResourceTablesToSanitize.Clear();

            if (DeleteAllTaskFilters)
                TaskFiltersToSanitize.Clear();

            if (DeleteAllResourceFilters)
                ResourceFiltersToSanitize.Clear();

            if (DeleteAllTaskGroups)
                TaskGroupsToSanitize.Clear();

            if (DeleteAllResourceGroups)
                ResourceGroupsToSanitize.Clear();

            if (DeleteAllMacros)
                MacrosToSanitize.Clear();

            if (DeleteAllCustomProperties)
                CustomPropertiesToSanitize.Clear();
        }

        //creates the Sanitizer Settings directory under the Settings directory.
        private static void CreateSanitizerSettingsDirectory(IAldeTix brasatecApp)
        {
            // settings path
            var directoryLocation = Path.Combine(brasatecApp.InstallDirectory, "Settings", "Sanitizer Settings");

            // if settings folder not found, then create it
            if (!Directory.Exists(Path.Combine(brasatecApp.InstallDirectory, "Settings", "Sanitizer Settings")))
                Directory.CreateDirectory(directoryLocation);
        }

        /// <summary>
        /// Resolves IAldeTix on each call and only builds the path; unlike GetSettingFiles, it does
        /// not create the folder.
        /// </summary>
        public static string GetSanitizerSettingsDirectory()
        {
            var brasatecApp = Prism.Ioc.ContainerLocator.Container.Resolve<IAldeTix>();

            var directoryLocation = Path.Combine(brasatecApp.InstallDirectory, "Settings", "Sanitizer Settings");

            return directoryLocation;
        }

        /// <summary>
        /// Returns the full paths of every file in the folder, whatever the extension, or an empty
        /// list if listing fails. Because the folder is created first, a fresh install gets an
        /// empty list rather than a DirectoryNotFoundException.
        /// </summary>
        public static List<string> GetSettingFiles()
        {
            var brasatecApp = Prism.Ioc.ContainerLocator.Container.Resolve<IAldeTix>();

            CreateSanitizerSettingsDirectory(brasatecApp);
            var fileNames = new List<string>();
            string settingsPath = Path.Combine(brasatecApp.InstallDirectory, "Settings", "Sanitizer Settings");
            try
            {
                fileNames = Directory.GetFiles(settingsPath).ToList();
            }
            catch (Exception)
            {
                //error getting files off machine, no big deal
                ;
            }
            return fileNames;
        }

        /// <summary>
        /// Returns null when filePath does not exist. Read and parse exceptions are not caught here
        /// and reach the caller, and deserializing runs the constructor before the file's values
        /// are applied.
        /// </summary>
        public static ISanitizerSettings GetSanitizerSettings(string filePath)
        {
            if (File.Exists(filePath))
            {
                string jsonText = System.IO.File.ReadAllText(filePath);

                return JsonConvert.DeserializeObject<SanitizerSettings>(jsonText);

            }
            return null;
        }

        /// <summary>
        /// Item1 tells whether the import succeeded, and Item2 holds the copied file's path, or an
        /// empty string on failure or when the browse returns a blank path.
        /// </summary>
        public static Tuple<bool,string> ImportSanitizerSettings()
        {
            var settingsFilePath = FileHelper.BrowseForJSONFile("Please browse for a sanitizer settings JSON file.");

            if (!string.IsNullOrWhiteSpace(settingsFilePath))
            {
                // The try covers reading, parsing and copying, and an exception in any of them
                // yields (false, empty). The deserialization check also runs the constructor,
                // which creates the destination folder before the copy.
                try
                {
                    //deserialize the file to double check we are importing the proper type
                    //if this throws, we will catch it and return
                    var dummyErrorCheck = JsonConvert.DeserializeObject<SanitizerSettings>(System.IO.File.ReadAllText(settingsFilePath));

                    //we've made it here, our deserialization didn't throw, now we just need to copy the file into the correct settings folder
                    var fileName = FileHelper.GetFileNameWithoutFilePath(settingsFilePath);
                    // The copy keeps the name returned by FileHelper.GetFileNameWithoutFilePath
                    // for the source path.
                    var destinationFileName = Path.Combine(Prism.Ioc.ContainerLocator.Container.Resolve<IAldeTix>().InstallDirectory, "Settings", "Sanitizer Settings", fileName);
                    // Overwrite is true, so an import replaces any settings file of the same name,
                    // including None.json.
                    System.IO.File.Copy(settingsFilePath, destinationFileName, true);

                    //we've made it here, so everything went OK.
                    return new Tuple<bool, string>(true, destinationFileName);
                }
                catch(Exception)
                {
                    //silently fail
                    return new Tuple<bool, string>(false, string.Empty);
                }
            }
            
            return new Tuple<bool, string>(false, String.Empty);
            
        }

        public void Dispose()
        {
        }
    }
}
