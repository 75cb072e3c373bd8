/*
 * Loads one kind of cross reference from the settings into editable rows and writes the edits
 * back. The constructor picks the settings object by T1's exact type. It then builds one
 * CrossReferenceValuesModel per member of the matching enum, taking its possibilities from the
 * CurrentData property tagged with that member's number. SavePossibilities later copies each row's
 * cleaned strings back onto CurrentData by row index, so the rows must stay in the order they were
 * built.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Reflection;
using Prism.Commands;
using Prism.Services.Dialogs;
using ElvaZa.IPMDAR.Enums;
using System.Linq;
using System.Windows;
using ElvaZa.IPMDAR.Models;
using CyraVik.Common.Forms.ViewModels;
using CyraVik.Common.TextServices;
using ElvaZa.IPMDAR.Settings;

namespace ElvaZa.IPMDAR.ViewModels
{
    public class IPMDARCrossReferenceValuesViewModel<T1,T2> : CommonViewModelBase where T1 : IPMDAR_CrossReferencesBase<T2>
    {
        private ObservableCollection<CrossReferenceValuesModel> _crossReferenceValues
            = new ObservableCollection<CrossReferenceValuesModel>();

        public ObservableCollection<CrossReferenceValuesModel> CrossReferenceValues
        {
            get { return _crossReferenceValues; }
            set { SetProperty(ref _crossReferenceValues, value); }
        }

        private CrossReferenceValuesModel _selectedCrossReference;

        public CrossReferenceValuesModel SelectedCrossReference
        {
            get { return _selectedCrossReference; }
            set { SetProperty(ref _selectedCrossReference, value); }
        }

        private CrossReferenceType _crossRefType;

        public CrossReferenceType CrossRefType
        {
            get { return _crossRefType; }
            set { SetProperty(ref _crossRefType, value); }
        }

        private T1 _currentData;

        public T1 CurrentData
        {
            get => _currentData;
            set => SetProperty(ref _currentData, value);
        }

		public IPMDARCrossReferenceValuesViewModel(I_IPMDAR_Settings ipmdarSettings)
        {
            // Each check compares exact types. A T1 that matches none leaves CurrentData at its
            // default and CrossReferenceValues empty.
            if(typeof(T1) == typeof(IPMDAR_TaskSubTypeCrossReferences))
            {
                // CurrentData must be assigned before SetupCrossReferenceValues runs, because that
                // method reads its properties.
                CurrentData = ipmdarSettings.TaskSubTypeCrossReferences as T1;
                SetupCrossReferenceValues<IPMDARTaskSubtype>();
            }
            if (typeof(T1) == typeof(IPMDAR_TaskPlanningLevelIDCrossReferences))
            {
                CurrentData = ipmdarSettings.TaskPlanningLevelIDCrossReferences as T1;
                SetupCrossReferenceValues<TaskPlanningLevelID>();
            }
            if (typeof(T1) == typeof(IPMDAR_EVTechniqueCrossReferences))
            {
                CurrentData = ipmdarSettings.EarnedValueTechniqueCrossReferences as T1;
                SetupCrossReferenceValues<EarnedValueTechnique>();
            }
            if (typeof(T1) == typeof(IPMDAR_ElementsOfCostCrossReferences))
            {
                CurrentData = ipmdarSettings.ElementsOfCostCrossReferences as T1;
                SetupCrossReferenceValues<ElementOfCost>();
            }

        }

        private void SetupCrossReferenceValues<T>() where T : struct, IConvertible
        {
            foreach(T value in Enum.GetValues(typeof(T)))
            {
                var crossReferenceValue = new CrossReferenceValuesModel();
                // The row's display name is the text DescriptionAttr returns for the member.
                crossReferenceValue.Name = ((Enum)(object)value).DescriptionAttr();
				// Finds the property whose EnumCrossReferenceAttribute.EnumNum equals the member's
				// integer value; for example, a member worth 2 reads the property tagged 2. The
				// cast through object needs the enum's underlying type to be int.
				var possibilitiesList = CurrentData.GetType().GetProperties().FirstOrDefault(p => p.GetCustomAttribute<EnumCrossReferenceAttribute>().EnumNum == (int)(object)(value))?.GetValue(CurrentData) as ObservableCollection<string>;
				
				List<PossibilityInfo> convertedPossibilities = new List<PossibilityInfo>();
				foreach (var item in possibilitiesList)
				{
					PossibilityInfo currItem = new PossibilityInfo();
					currItem.CrossReferenceValue = item;
					convertedPossibilities.Add(currItem);
				}
				// The new row's list is cleared before the converted strings are added, so it
				// holds only the settings values, in their stored order.
				crossReferenceValue.Possibilities.Clear();
				crossReferenceValue.Possibilities.AddRange(convertedPossibilities);
				CrossReferenceValues.Add(crossReferenceValue);
            }
        }

		public void SavePossibilities()
		{
			// Matches rows to properties by position i, while loading matched them by enum value.
			// The two agree when the enum's values run 0, 1, 2 in the order Enum.GetValues returns
			// them.
			for (int i = 0; i < CrossReferenceValues.Count; i++)
			{
				List<string> stringList = CrossReferenceValues[i].Possibilities.Select(x => x.CrossReferenceValue).ToList();
				// Drops null and whitespace entries, then removes exact duplicates while keeping
				// first occurrences: ["A", " ", "A", "B"] becomes ["A", "B"].
				stringList = stringList.Where(p => !string.IsNullOrWhiteSpace(p)).ToList();
				stringList = stringList.Distinct().ToList();

				// A fresh collection replaces the property's value on CurrentData, so the row's
				// PossibilityInfo objects are not shared with the settings.
				CurrentData.GetType().GetProperties().FirstOrDefault(p => p.GetCustomAttribute<EnumCrossReferenceAttribute>().EnumNum == i)
				?.SetValue(CurrentData, new ObservableCollection<string>(stringList));
			}
		}
	}
}
