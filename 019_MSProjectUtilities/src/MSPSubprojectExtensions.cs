/*
 * Copies a Subprojects collection into a plain array, dropping any null entries, so callers can
 * use array and LINQ methods on it.
 */
using System.Linq;
using MSPSubpr = Microsoft.Office.Interop.MSProject.Subproject;
using MSPSubprs = Microsoft.Office.Interop.MSProject.Subprojects;

namespace MSProjectUtilities
{
    public static class MSPSubprojectExtensions
    {
        /// <returns>MSPSubpr[]</returns>
        public static MSPSubpr[] ToArray(this MSPSubprs subprojects)
        {
            // A null collection yields this empty array rather than null.
            MSPSubpr[] result = new MSPSubpr[] { };
            if (subprojects != null)
            {
                result = new MSPSubpr[subprojects.Count];
                for (int i = 0; i < subprojects.Count; i++)
                {
                    // The collection is read from index 1, so slot i takes item i + 1; a Count of
                    // 3 reads items 1, 2 and 3.
                    result[i] = subprojects[i + 1];
                }
                result = result.Where(sp => sp != null).ToArray();
            }

            return result;
        }
    }
}
