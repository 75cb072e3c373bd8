/*
 * Turns Microsoft Project baseline and snapshot enum values into fixed display names, converts
 * between two baseline enumerations, and fetches the running Project application through the Prism
 * container. Each mapper is a pure switch. It starts from a fallback result, overwrites it in the
 * single matching case and returns it, so any value without a case gets the fallback. The mappers
 * agree with each other, so a value can go through the converter and then a name mapper. For
 * example, pjBaseline3 becomes pjIntoBaseline3, which GetSnapshotName names "Baseline3", the same
 * text GetBaselineName gives for pjBaseline3. No mapper reads or writes shared state.
 */
using Prism.Ioc;
using MSProject = Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities
{
    public static class MSPApplicationUtilities
    {
        /// <summary>
        /// Resolves IMSPApp from Prism's global ContainerLocator on every call and returns its
        /// Application property. The container must be set up, with IMSPApp registered, before the
        /// first call. Whether repeated calls see the same object depends on how IMSPApp was
        /// registered.
        /// </summary>
        public static MSProject.Application GetMSPProjectApplication()
        {
            return Prism.Ioc.ContainerLocator.Container.Resolve<IMSPApp>().Application;
        }
		
        /// <summary>
        /// Returns the label for a baseline slot. pjBaseline gives "Baseline" with no digit, and
        /// pjBaseline1 through pjBaseline10 give "Baseline1" through "Baseline10". Any other value,
        /// such as an integer cast to the enum, keeps the empty-string start value, so callers
        /// should read "" as "not recognised".
        /// </summary>
        public static string GetBaselineName(MSProject.PjBaselines bl)
        {
            var result = string.Empty;
            switch (bl)
            {
                case MSProject.PjBaselines.pjBaseline:
                    result = "Baseline";
                    break;
                case MSProject.PjBaselines.pjBaseline1:
                    result = "Baseline1";
                    break;
                case MSProject.PjBaselines.pjBaseline2:
                    result = "Baseline2";
                    break;
                case MSProject.PjBaselines.pjBaseline3:
                    result = "Baseline3";
                    break;
                case MSProject.PjBaselines.pjBaseline4:
                    result = "Baseline4";
                    break;
                case MSProject.PjBaselines.pjBaseline5:
                    result = "Baseline5";
                    break;
                case MSProject.PjBaselines.pjBaseline6:
                    result = "Baseline6";
                    break;
                case MSProject.PjBaselines.pjBaseline7:
                    result = "Baseline7";
                    break;
                case MSProject.PjBaselines.pjBaseline8:
                    result = "Baseline8";
                    break;
                case MSProject.PjBaselines.pjBaseline9:
                    result = "Baseline9";
                    break;
                case MSProject.PjBaselines.pjBaseline10:
                    result = "Baseline10";
                    break;
                // Unlisted values leave result as string.Empty.
                default:
                    break;
            }
            return result;
        }

        /// <summary>
        /// Converts a baseline selector into the matching PjSaveBaselineTo value by number; for
        /// example, pjBaseline7 gives pjIntoBaseline7.
        /// </summary>
        public static MSProject.PjSaveBaselineTo GetPjBaselineSaveToFromPjBaseline(MSProject.PjBaselines bl)
        {
            // pjBaseline has no case of its own and relies on this starting value. Any
            // unrecognised input also relies on it, so an invalid selector quietly maps to the
            // plain baseline target instead of failing.
            var result = MSProject.PjSaveBaselineTo.pjIntoBaseline;
            switch (bl)
            {
                case MSProject.PjBaselines.pjBaseline1:
                    result = MSProject.PjSaveBaselineTo.pjIntoBaseline1;
                    break;
                case MSProject.PjBaselines.pjBaseline2:
                    result = MSProject.PjSaveBaselineTo.pjIntoBaseline2;
                    break;
                case MSProject.PjBaselines.pjBaseline3:
                    result = MSProject.PjSaveBaselineTo.pjIntoBaseline3;
                    break;
                case MSProject.PjBaselines.pjBaseline4:
                    result = MSProject.PjSaveBaselineTo.pjIntoBaseline4;
                    break;
                case MSProject.PjBaselines.pjBaseline5:
                    result = MSProject.PjSaveBaselineTo.pjIntoBaseline5;
                    break;
                case MSProject.PjBaselines.pjBaseline6:
                    result = MSProject.PjSaveBaselineTo.pjIntoBaseline6;
                    break;
                case MSProject.PjBaselines.pjBaseline7:
                    result = MSProject.PjSaveBaselineTo.pjIntoBaseline7;
                    break;
                case MSProject.PjBaselines.pjBaseline8:
                    result = MSProject.PjSaveBaselineTo.pjIntoBaseline8;
                    break;
                case MSProject.PjBaselines.pjBaseline9:
                    result = MSProject.PjSaveBaselineTo.pjIntoBaseline9;
                    break;
                case MSProject.PjBaselines.pjBaseline10:
                    result = MSProject.PjSaveBaselineTo.pjIntoBaseline10;
                    break;
                // The fallback keeps pjIntoBaseline.
                default:
                    break;
            }
            return result;
        }

        /// <summary>
        /// Names the source side of a snapshot copy. pjCopyCurrent gives "Start/Finish", each
        /// Start_FinishN value gives "StartN/FinishN", and the baseline values give "Baseline" or
        /// "BaselineN". Unmatched values return "".
        /// </summary>
        public static string GetSnapshotName(MSProject.PjSaveBaselineFrom planNum)
        {
            var result = string.Empty;
            switch (planNum)
            {
                // The current schedule is labelled with the unnumbered start/finish pair, in the
                // same style as the numbered StartN/FinishN slots below it.
                case MSProject.PjSaveBaselineFrom.pjCopyCurrent:
                    result = "Start/Finish";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyBaseline:
                    result = "Baseline";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyStart_Finish1:
                    result = "Start1/Finish1";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyStart_Finish2:
                    result = "Start2/Finish2";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyStart_Finish3:
                    result = "Start3/Finish3";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyStart_Finish4:
                    result = "Start4/Finish4";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyStart_Finish5:
                    result = "Start5/Finish5";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyStart_Finish6:
                    result = "Start6/Finish6";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyStart_Finish7:
                    result = "Start7/Finish7";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyStart_Finish8:
                    result = "Start8/Finish8";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyStart_Finish9:
                    result = "Start9/Finish9";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyStart_Finish10:
                    result = "Start10/Finish10";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyBaseline1:
                    result = "Baseline1";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyBaseline2:
                    result = "Baseline2";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyBaseline3:
                    result = "Baseline3";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyBaseline4:
                    result = "Baseline4";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyBaseline5:
                    result = "Baseline5";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyBaseline6:
                    result = "Baseline6";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyBaseline7:
                    result = "Baseline7";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyBaseline8:
                    result = "Baseline8";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyBaseline9:
                    result = "Baseline9";
                    break;
                case MSProject.PjSaveBaselineFrom.pjCopyBaseline10:
                    result = "Baseline10";
                    break;
                default:
                    break;
            }
            return result;
        }

        /// <summary>
        /// Overload for the destination side of a copy; the compiler picks it from the argument's
        /// enum type. For pjIntoBaseline and every numbered slot it gives the same labels as the
        /// source overload, so a from/to pair can be shown as, for example, "Start2/Finish2" to
        /// "Baseline4". No value here yields "Start/Finish".
        /// </summary>
        public static string GetSnapshotName(MSProject.PjSaveBaselineTo planNum)
        {
            var result = string.Empty;
            switch (planNum)
            {
                case MSProject.PjSaveBaselineTo.pjIntoBaseline:
                    result = "Baseline";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoStart_Finish1:
                    result = "Start1/Finish1";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoStart_Finish2:
                    result = "Start2/Finish2";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoStart_Finish3:
                    result = "Start3/Finish3";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoStart_Finish4:
                    result = "Start4/Finish4";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoStart_Finish5:
                    result = "Start5/Finish5";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoStart_Finish6:
                    result = "Start6/Finish6";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoStart_Finish7:
                    result = "Start7/Finish7";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoStart_Finish8:
                    result = "Start8/Finish8";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoStart_Finish9:
                    result = "Start9/Finish9";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoStart_Finish10:
                    result = "Start10/Finish10";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoBaseline1:
                    result = "Baseline1";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoBaseline2:
                    result = "Baseline2";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoBaseline3:
                    result = "Baseline3";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoBaseline4:
                    result = "Baseline4";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoBaseline5:
                    result = "Baseline5";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoBaseline6:
                    result = "Baseline6";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoBaseline7:
                    result = "Baseline7";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoBaseline8:
                    result = "Baseline8";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoBaseline9:
                    result = "Baseline9";
                    break;
                case MSProject.PjSaveBaselineTo.pjIntoBaseline10:
                    result = "Baseline10";
                    break;
                // As in the other mappers, an unmatched value returns string.Empty rather than
                // throwing, so callers that need a label must check for "".
                default:
                    break;
            }
            return result;
        }
    }
}
