/*
 * Names the record kind an ITrackedPrjDataSheetRecord reports as its EntityType.
 */
using System.Threading.Tasks;

namespace TalteRo.ChangeTracking
{
    public enum DataSheetRecordEntity
    {
        Task,
        Assignment,
    }
}
