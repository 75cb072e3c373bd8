/*
 * Base for settings classes that keep options as custom properties of a Project file and can carry
 * over older values kept in the registry or in older file properties. Each derived class fills
 * _settingsValuesDictionary, mapping its current property names (T1) to old names (T2). The
 * protected helpers look up the old name, read the old value, and store the result under the new
 * name.
 */
using Exception = System.Exception;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Newtonsoft.Json;
using OfficeOpenXml.ConditionalFormatting;
using Prism.Mvvm;
using CyraVik.Common.Registry;
using CyraVik.Common.Settings;
using System;
using System.Collections.Generic;
using System.Linq;

namespace TalteRo.MultiProject
{
    public abstract class MultiProjectSettingsClassBase<T1,T2>  : BindableBase
    {
        protected string _regPath;
        public abstract void InitializeProperties(Project prj);
        protected abstract void InitializeSettingsValuesDictionary();
        public abstract void SaveProperties(Project prj);
        protected Dictionary<T1,T2> _settingsValuesDictionary = new Dictionary<T1,T2>();
        /// <summary>
        /// This calls the abstract InitializeSettingsValuesDictionary before any derived
        /// constructor body runs. It works because _settingsValuesDictionary is created by its
        /// field initializer, which runs first, so overrides must not rely on anything set in a
        /// derived constructor.
        /// </summary>
        public MultiProjectSettingsClassBase() : base()
        {
            InitializeSettingsValuesDictionary();
        }


        protected E GetOldRegistrySetting<E>(T1 propName, E defaultValue)
        {
            var regPath = @"HKEY_CURRENT_USER\SOFTWARE\VB and VBA Program Settings\BRASATECMultiProjectTools\Settings";
            // Keys are matched by ToString(), so enum keys match by name. First() throws
            // InvalidOperationException when propName has no entry, so every name passed here must
            // be added in InitializeSettingsValuesDictionary.
            T2 oldRegistryPropertyName = _settingsValuesDictionary.Where(v => v.Key.ToString() == propName.ToString()).First().Value;
            return RegistryHelper.GetRegistryKeyValue(regPath, oldRegistryPropertyName.ToString(), defaultValue);
        }

        protected E GetOldProjectSetting<E>(Project prj, T1 propName, E defaultValue )
        {
             T2 oldProjectPropertyName = _settingsValuesDictionary.Where(v => v.Key.ToString() == propName.ToString()).First().Value;
             return prj.GetCustomProperty<E>(oldProjectPropertyName.ToString(), defaultValue);
        }

        protected void AddCustomFieldPropToProject(Project prj, T1 propName, PjField defaultValue, SettingStorageLocation oldSettingLocation)
        {
            // The default is turned into the decimal text of its integer value, so it has the same
            // form as a stored numeric setting.
            string defaultPjFieldCode = ((int)defaultValue).ToString();
            string outputFieldString = string.Empty;
            if (oldSettingLocation == SettingStorageLocation.Registry)
            {
                outputFieldString = GetOldRegistrySetting<string>(propName, defaultPjFieldCode);
            }
            if (oldSettingLocation == SettingStorageLocation.FileProperties)
            {
                outputFieldString = GetOldProjectSetting<string>(prj, propName, defaultPjFieldCode);
            }

            PjField outputField;
            try
            {
                int outputFieldId;
                // Numeric text is cast straight to PjField. Any other text, including an empty
                // string left by an unmatched storage location, is resolved as a task field name.
                if (int.TryParse(outputFieldString, out outputFieldId))
                {
                    outputField = (PjField)outputFieldId;
                }
                else
                {
                    outputField = prj.GetApplication().FieldNameToFieldConstant2(outputFieldString, PjFieldType.pjTask);
                }
            }
            catch (Exception)
            {
                outputField = defaultValue;
            }

            // The value is stored as an int under the new name, not the old one.
            prj.AddCustomProperty(propName.ToString(), (int)outputField);
        }
    }
}
