/*
 * An enterprise field that also carries display settings: a non-blank custom name becomes its
 * DisplayName and makes it visible, while a null, empty or whitespace name leaves it hidden
 * without this constructor setting DisplayName.
 */
using EnumMarkupExtention;

using Microsoft.Office.Interop.MSProject;

using System;
using System.ComponentModel;

namespace MSProjectUtilities.Fields
{
    public class DisplayableMSPEnterpriseField : MSPEnterpriseField, IDisplayableMSPEnterpriseField
    {
        public DisplayableMSPEnterpriseField(string customName, MSPFieldDataTypes dataType) : base(customName, dataType)
        {
            if (!String.IsNullOrWhiteSpace(customName))
            {
                DisplayName = customName;
                Visible = true;
            }
            else
            {
                Visible = false;
            }
        }
    }
}
