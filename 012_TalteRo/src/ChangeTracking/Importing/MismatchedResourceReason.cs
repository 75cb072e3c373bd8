/*
 * Gives the reason an imported resource could not be matched to a single project resource.
 */
namespace TalteRo.ChangeTracking.Importing
{
    public enum MismatchedResourceReason
    {
        NoResourceWithTheSameTrackingUID,
        NoResourcesWithTheSameName,
        MultipleResourcesWithTheSameName,
    }
}
