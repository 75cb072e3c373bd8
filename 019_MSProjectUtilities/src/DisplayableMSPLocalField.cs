/*
 * Gives a local field the same display rules as its base: a blank custom name falls back to the
 * base name for DisplayName, and a blank base name or any casing of "none" keeps the field hidden.
 * FromBaseName builds instances from a field name and resolves the constant and custom name
 * through the Project application passed in.
 */
using Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities
{
	public class DisplayableMSPLocalField : MSPLocalField, IDisplayableMSPField
	{
		public DisplayableMSPLocalField(string baseName, string customName) : base(baseName, customName)
		{
			if (string.IsNullOrWhiteSpace(customName))
			{
				this.DisplayName = baseName;
			}
			else
			{
				this.DisplayName = customName;
			}
			if (!string.IsNullOrWhiteSpace(baseName))
			{
				if (baseName.ToLower() != "none")
				{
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

		/// <summary>
		/// Takes an already resolved field constant, so the base class does not look it up again.
		/// </summary>
		DisplayableMSPLocalField(string baseName, string customName, PjField fieldConst) : base(baseName, customName, fieldConst)
		{
			if (string.IsNullOrWhiteSpace(customName))
			{
				this.DisplayName = baseName;
			}
			else
			{
				this.DisplayName = customName;
			}
			if (!string.IsNullOrWhiteSpace(baseName))
			{
				if (baseName.ToLower() != "none")
				{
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

		/// <summary>
		/// Returns null for a null or empty name, but a name made only of whitespace still goes on
		/// to the lookup.
		/// </summary>
		public new static DisplayableMSPLocalField FromBaseName(string baseName, Microsoft.Office.Interop.MSProject.Application prjApp)
		{
			if (!string.IsNullOrEmpty(baseName))
			{
				if (baseName.ToLower() != "none")
				{
					var fieldConst = prjApp.FieldNameToFieldConstant(baseName, Microsoft.Office.Interop.MSProject.PjFieldType.pjTask);
					string customName = prjApp.CustomFieldGetName((PjCustomField)fieldConst);
					return new DisplayableMSPLocalField(baseName, customName, fieldConst);
				}
				else
				{
					return new DisplayableMSPLocalField(baseName, string.Empty);
				}
			}
			return null;
		}

	}
}
