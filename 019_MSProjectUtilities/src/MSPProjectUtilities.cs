using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.Models;
using MSProjectUtilities.MultiProject;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;

namespace MSProjectUtilities
{
    public static class MSPProjectUtilities
    {
        public static string GetCustomDocumentProperty(Project Prj, string Prop)
        {
            object cdps = Prj.CustomDocumentProperties;
            // Goes through late-bound reflection because the properties collection is a COM
            // object; an unknown name makes InvokeMember throw.
            object cdp = cdps.GetType().InvokeMember("Item", BindingFlags.GetProperty, null, cdps, new object[] { Prop });
            // A null Value makes ToString throw a NullReferenceException.
            return cdp.GetType().InvokeMember("Value", BindingFlags.GetProperty, null, cdp, new object[] { }).ToString();
        }

        /// <summary>
        /// Return a list of all the custom properties in the MSP Project
        /// </summary>
        /// <param name="Prj">Project to interrogate for properties</param>
        /// <returns>List of project properties, empty list if there is a problem.</returns>
        public static List<string> GetProjectCustomProperties(Project Prj)
        {
            List<string> retList = new List<string>();

            if (Prj == null) return retList;

            foreach (dynamic item in Prj.CustomDocumentProperties)
            {
                retList.Add(item.Name);
            }

            return retList;
        }

        /// <summary>
        /// See if a file is open in the Project application
        /// </summary>
        /// <param name="PrjFileName">The file to test</param>
        /// <returns>true if the file is open.</returns>
        public static bool ProjectFileIsOpen(Application prjApp, string PrjFileName)
        {
            bool retVal = false;

            // Project collections start at 1. The match is exact and case-sensitive on FullName,
            // and the loop scans every project even after a hit.
            for (int i = 1; i <= prjApp.Projects.Count; i++)
            {
                if (prjApp.Projects[i].FullName == PrjFileName) retVal = true;
            }

            return retVal;
        }

        /// <summary>
        /// Get the currency formatted number string
        /// </summary>
        /// <param name="prj">Project to get the format from</param>
        /// <param name="currencyVal">the value to convert</param>
        /// <returns>the formatted value</returns>
        public static string GetCurrencyString(Project prj, double currencyVal)
        {
            string retString = string.Empty;
            // Clones the culture's format so the project's digit count does not change the shared
            // culture object.
            var dnfi = (NumberFormatInfo)System.Globalization.CultureInfo.CurrentCulture.NumberFormat.Clone();
            dnfi.CurrencyDecimalDigits = prj.CurrencyDigits;
            // The "N" format with the project's digit count, e.g. 1234.5 with 2 digits gives
            // "1,234.50" in en-US.
            string valueString = currencyVal.ToString("N" + prj.CurrencyDigits.ToString(), dnfi);
            string currencySymbol = prj.CurrencySymbol;
            switch (prj.CurrencySymbolPosition)
            {
                case PjPlacement.pjBefore:
                    retString = currencySymbol + valueString;
                    break;
                case PjPlacement.pjAfter:
                    retString = valueString + currencySymbol;
                    break;
                case PjPlacement.pjBeforeWithSpace:
                    retString = currencySymbol + " " + valueString;
                    break;
                case PjPlacement.pjAfterWithSpace:
                    retString = valueString + " " + currencySymbol;
                    // Any placement not listed gives an empty string.
                    break;
            }
            return retString;
        }
    }
}
