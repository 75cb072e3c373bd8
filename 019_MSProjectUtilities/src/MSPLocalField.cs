/*
 * Wraps a local Project task field: a base name, an optional custom name, and the field constant
 * that Project assigns to the base name. DisplayName prefers the custom name. Visible is true only
 * for a non-blank base name other than any casing of "none". The public constructor looks up the
 * constant through MSPUtilities.GetMSPProjectApplication. FromBaseName instead resolves both the
 * constant and the custom name through an application passed in, then hands them to the protected
 * constructor.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Mvvm;

namespace MSProjectUtilities
{
	public class MSPLocalField : BindableBase, IMSPLocalField, IDisplayableMSPLocalField
	{
		private string _baseName;
		public string BaseName
		{
			get { return _baseName; }
			set
			{
				SetProperty(ref _baseName, value);
			}
		}
		public string CustomName { get; set; }
		public string DisplayName { get; set; }
		public PjField FieldConstant { get; set; }
		public bool Visible { get; set; }
		/// <summary>
		/// For example, BaseName "Text1" with CustomName "Stage" gives "Text1 (Stage)", and a blank
		/// custom name gives just "Text1".
		/// </summary>
		public string FullName
		{
			get
			{
				return this.BaseName + (string.IsNullOrWhiteSpace(CustomName) ? string.Empty : " (" + CustomName + ")");
			}
		}

		public MSPLocalField(string baseName, string customName)
		{
			this.BaseName = baseName;
			this.CustomName = customName;
			if (string.IsNullOrWhiteSpace(customName))
				this.DisplayName = baseName;
			else
				this.DisplayName = customName;


			Microsoft.Office.Interop.MSProject.Application prjApp = MSPUtilities.GetMSPProjectApplication();



			if (!string.IsNullOrWhiteSpace(baseName))
			{
				// For "none" the lookup is skipped, so FieldConstant keeps its default value.
				if (baseName.ToLower() != "none")
				{
					this.FieldConstant = prjApp.FieldNameToFieldConstant(baseName, Microsoft.Office.Interop.MSProject.PjFieldType.pjTask);
					this.Visible = true;
				}
				else
				{
					this.Visible = false;
				}
			}
			else
			{
				this.Visible = false;
			}
		}

		protected MSPLocalField(string baseName, string customName, PjField fieldConst)
		{
			this.BaseName = baseName;
			this.CustomName = customName;
			if (string.IsNullOrWhiteSpace(customName))
				this.DisplayName = baseName;
			else
				this.DisplayName = customName;
			
			if (!string.IsNullOrWhiteSpace(baseName))
			{
				if (baseName.ToLower() != "none")
				{
					FieldConstant = fieldConst;
					Visible = true;
				}
				else
				{
					Visible = false;
				}
			}
			else
			{
				Visible = false;
			}
		}
		
		public static MSPLocalField FromBaseName(string baseName, Microsoft.Office.Interop.MSProject.Application prjApp)
		{
			if (!string.IsNullOrEmpty(baseName))
			{
				if (baseName.ToLower() != "none")
				{
					var fieldConst = prjApp.FieldNameToFieldConstant(baseName, Microsoft.Office.Interop.MSProject.PjFieldType.pjTask);
					// The task field constant is cast to PjCustomField so that the user-given name
					// of that field can be read.
					string customName = prjApp.CustomFieldGetName((PjCustomField)fieldConst);
					return new MSPLocalField(baseName, customName, fieldConst);
				}
				else
				{
					return new MSPLocalField(baseName, string.Empty);
				}
			}
			return null;
		}

		public override string ToString()
		{
			return this.FullName;
		}

		public void Initialize(string baseName)
		{
		}
	}
}
