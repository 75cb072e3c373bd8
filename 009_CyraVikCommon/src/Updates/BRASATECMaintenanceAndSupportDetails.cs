/*
 * Carries a single status string for maintenance and support details.
 */
namespace CyraVik.Common.Updates
{
    public class BRASATECMaintenanceAndSupportDetails
    {
        public string Status { get; set; }
    }

}
