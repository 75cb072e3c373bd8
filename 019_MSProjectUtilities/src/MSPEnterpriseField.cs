/*
 * Models an enterprise task field whose BaseName sets both its field constant and its DisplayName.
 * Assigning BaseName raises PropertyChanged through SetProperty. The handler then resolves the
 * constant again, using the IMSPApp taken from the Prism container, so the container must be ready
 * before a name is assigned after construction.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Ioc;
using Prism.Mvvm;
using System.ComponentModel;

namespace MSProjectUtilities
{
	public class MSPEnterpriseField : BindableBase, IDisplayableMSPEnterpriseField
	{
		private string _baseName;
		public string BaseName
		{
			get { return _baseName; }
			set { SetProperty(ref _baseName, value); }
		}
		public PjField FieldConstant { get; set; }
		public MSPFieldDataTypes DataType { get; set; }
		public string FullName 
		{
			get
			{
				return this.BaseName + " (Enterprise)";
			}
		}

		public bool Visible { get; set; }
		public string DisplayName { get; set; }

		public MSPEnterpriseField()
		{
			this.PropertyChanged += MSPEnterpriseField_PropertyChanged;
		}
		
		/// <summary>
		/// BaseName is assigned before the handler is attached, so the handler does not run here
		/// and the constant is computed explicitly instead.
		/// </summary>
		public MSPEnterpriseField(string customName, MSPFieldDataTypes dataType)
		{
			this.BaseName = customName;
			this.DataType = dataType;
			this.DisplayName = customName;
			this.FieldConstant = GetFieldConstant(customName);
			this.PropertyChanged += MSPEnterpriseField_PropertyChanged;
		}
		
		void MSPEnterpriseField_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			if (e.PropertyName == nameof(BaseName))
			{
				FieldConstant = GetFieldConstant(BaseName);
				DisplayName = BaseName;
			}
			// FieldConstant is a plain auto-property, so this branch runs only when some other
			// code raises a notification with that name.
			if (e.PropertyName == nameof(FieldConstant))
			{
				IMSPApp localApp = ContainerLocator.Container.Resolve<IMSPApp>();
				BaseName = localApp.Application.FieldConstantToFieldName(FieldConstant);
			}
		}
		
		/// <summary>
		/// Falls back to pjTaskEnterpriseText1 when the name is blank or the lookup throws.
		/// </summary>
		private PjField GetFieldConstant(string customName)
		{
			PjField field;
			if (!string.IsNullOrWhiteSpace(customName))
			{
				IMSPApp prjApp = ContainerLocator.Container.Resolve<IMSPApp>();
				try
				{
					field = prjApp.Application.FieldNameToFieldConstant(customName, Microsoft.Office.Interop.MSProject.PjFieldType.pjTask);
				}
				catch (System.Exception)
				{
					field = Microsoft.Office.Interop.MSProject.PjField.pjTaskEnterpriseText1;
				}
				return field;
			}
			else
			{
				field = Microsoft.Office.Interop.MSProject.PjField.pjTaskEnterpriseText1;
				return field;
			}
		}

		public override string ToString()
		{
			return this.FullName;
		}
	}
}
