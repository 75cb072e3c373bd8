/*
 * Groups a source task, the external task it links to, and the reason that link is invalid.
 */
using System.Threading.Tasks;

namespace MSProjectUtilities.MultiProject
{
    internal class ExternalTaskSourceInfo
    {
        internal Microsoft.Office.Interop.MSProject.Task SourceTask { get; set; }
        internal Microsoft.Office.Interop.MSProject.Task ExternalTask { get; set; }
        internal InvalidExternalDependencyReason Issue { get; set; }
    }
}
