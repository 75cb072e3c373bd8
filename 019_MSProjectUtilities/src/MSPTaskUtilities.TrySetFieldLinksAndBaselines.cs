/*
 * Wraps Microsoft Project task operations that can fail or return loosely typed values, so callers
 * get a success flag or a nullable result instead of an exception or a raw object. Field writes
 * and dependency links run inside try/catch. Each link that succeeds is announced through the
 * Prism event aggregator as one DepenedencyAddedViaCodeEvent per linked task, so listeners learn
 * about links made from code. The baseline readers pick one of eleven task properties by
 * PjBaselines value and return the value only when it has the expected runtime type, and null
 * otherwise.
 */
using MSProjectUtilities.Events;
using MSProjectUtilities.Models;
using Prism.Events;
using System;
using System.Threading.Tasks;
using MSProject = Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities
{
    public static partial class MSPTaskUtilities
    {
        /// <summary>
        /// A plain carrier for a success flag and a message text, with no logic of its own.
        /// </summary>
        public class AdjustTaskEndDateResult
        {
            public bool Success { get; set; }
            public string Message { get; set; }
        }

        //This method allows us to set a field and silence the error in the off chance that this field does not exist in our PEP
        public static bool TrySetField2(MSProject.Task t, MSProject.PjField field, string val)
        {
            if (t == null)
            {
                return false;
            }
            try
            {
                t.SetField2(field, val);
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }
        /// <summary>
        /// Links t to tsks in the direction given by depDir and, if Project accepts the link,
        /// publishes an AddedDependencyModel for each linked task. tsks may be a single Task or a
        /// Tasks collection, and lag is passed to Project unchanged as text. Any exception from
        /// Project is swallowed, so a failed link produces no event and no error for the caller.
        /// </summary>
        public static void LinkDependenciesAndTriggerEvent(MSProject.Task t, object tsks, MSProject.PjTaskLinkType linkType, string lag, IEventAggregator ea, MSPDependencyDirection depDir)
        {
            bool success = false;
            try
            {
                // Any value other than Predecessor is treated as a successor link.
                if (depDir == MSPDependencyDirection.Predecessor)
                {
                    t.LinkPredecessors(tsks, linkType, lag);

                }
                else
                {
                    t.LinkSuccessors(tsks, linkType, lag);
                }
                success = true;
            }
            catch (Exception exPred)
            {
                success = false;
            }
            // Publishing happens outside the try block, so an exception raised while publishing is
            // not caught here and reaches the caller.
            if (success)
            {
                AddedDependencyModel adm = null;
                // A single task produces exactly one event, with t as MainTask and depDir as its
                // category.
                if (tsks is MSProject.Task)
                {
                    MSProject.Task tsk = tsks as MSProject.Task;

                    adm = new AddedDependencyModel()
                    {
                        MainTask = t,
                        DependencyTask = tsk,
                        DependencyType = linkType,
                        LagString = lag,
                        DependencyCategory = depDir
                    };
                    // When ea is null the link still stands, but no event is published.
                    ea?.GetEvent<DepenedencyAddedViaCodeEvent>().Publish(adm);


                }
                // A collection produces one event per member, in enumeration order. For instance,
                // linking three successors publishes three events, each with the same linkType and
                // lag. Any other kind of object in tsks may still be linked by Project, but it
                // raises no event because neither type test matches.
                if (tsks is MSProject.Tasks)
                {
                    MSProject.Tasks tsk = tsks as MSProject.Tasks;
                    foreach (MSProject.Task tk in tsk)
                    {
                        adm = new AddedDependencyModel()
                        {
                            MainTask = t,
                            DependencyTask = tk,
                            DependencyType = linkType,
                            LagString = lag,
                            DependencyCategory = depDir
                        };
                        ea?.GetEvent<DepenedencyAddedViaCodeEvent>().Publish(adm);
                    }
                }

            }
        }

        /// <summary>
        /// Retrieve Baseline Start date
        /// </summary>
        public static DateTime? GetBaselineStart(MSProject.Task t, MSProject.PjBaselines bl)
        {
            // Picks the property for the requested slot. pjBaseline maps to the unnumbered
            // BaselineStart, and any unlisted value yields default (null) instead of throwing.
            var result = bl switch
            {
                MSProject.PjBaselines.pjBaseline => t.BaselineStart,
                MSProject.PjBaselines.pjBaseline1 => t.Baseline1Start,
                MSProject.PjBaselines.pjBaseline2 => t.Baseline2Start,
                MSProject.PjBaselines.pjBaseline3 => t.Baseline3Start,
                MSProject.PjBaselines.pjBaseline4 => t.Baseline4Start,
                MSProject.PjBaselines.pjBaseline5 => t.Baseline5Start,
                MSProject.PjBaselines.pjBaseline6 => t.Baseline6Start,
                MSProject.PjBaselines.pjBaseline7 => t.Baseline7Start,
                MSProject.PjBaselines.pjBaseline8 => t.Baseline8Start,
                MSProject.PjBaselines.pjBaseline9 => t.Baseline9Start,
                MSProject.PjBaselines.pjBaseline10 => t.Baseline10Start,
                _ => default,
            };

            DateTime dtResult;
            // Only a value that is a DateTime at run time is returned. A null, or a value of any
            // other type such as text, comes back as null, so null means either "unknown slot" or
            // "no date".
            if (result is DateTime)
            {
                dtResult = (DateTime)result;
            }
            else
            {
                return default;
            }

            return dtResult;
        }
        /// <summary>
        /// Retrieve Baseline Finish date
        /// </summary>
        public static DateTime? GetBaselineFinish(MSProject.Task t, MSProject.PjBaselines bl)
        {
            // Uses the same slot selection and type test as GetBaselineStart, applied to the
            // finish properties.
            var result = bl switch
            {
                MSProject.PjBaselines.pjBaseline => t.BaselineFinish,
                MSProject.PjBaselines.pjBaseline1 => t.Baseline1Finish,
                MSProject.PjBaselines.pjBaseline2 => t.Baseline2Finish,
                MSProject.PjBaselines.pjBaseline3 => t.Baseline3Finish,
                MSProject.PjBaselines.pjBaseline4 => t.Baseline4Finish,
                MSProject.PjBaselines.pjBaseline5 => t.Baseline5Finish,
                MSProject.PjBaselines.pjBaseline6 => t.Baseline6Finish,
                MSProject.PjBaselines.pjBaseline7 => t.Baseline7Finish,
                MSProject.PjBaselines.pjBaseline8 => t.Baseline8Finish,
                MSProject.PjBaselines.pjBaseline9 => t.Baseline9Finish,
                MSProject.PjBaselines.pjBaseline10 => t.Baseline10Finish,
                _ => default,
            };

            DateTime dtResult;
            if (result is DateTime)
            {
                dtResult = (DateTime)result;
            }
            else
            {
                return default;
            }

            return dtResult;
        }
        /// <summary>
        /// Get duration for a given baseline plan number
        /// </summary>
        public static int? GetBaselineDuration(MSProject.Task t, MSProject.PjBaselines bl)
        {
            // Uses the same slot selection for duration. The type test below accepts only a boxed
            // int, so a duration held as another numeric type, such as a double, returns null
            // rather than being converted.
            var result = bl switch
            {
                MSProject.PjBaselines.pjBaseline => t.BaselineDuration,
                MSProject.PjBaselines.pjBaseline1 => t.Baseline1Duration,
                MSProject.PjBaselines.pjBaseline2 => t.Baseline2Duration,
                MSProject.PjBaselines.pjBaseline3 => t.Baseline3Duration,
                MSProject.PjBaselines.pjBaseline4 => t.Baseline4Duration,
                MSProject.PjBaselines.pjBaseline5 => t.Baseline5Duration,
                MSProject.PjBaselines.pjBaseline6 => t.Baseline6Duration,
                MSProject.PjBaselines.pjBaseline7 => t.Baseline7Duration,
                MSProject.PjBaselines.pjBaseline8 => t.Baseline8Duration,
                MSProject.PjBaselines.pjBaseline9 => t.Baseline9Duration,
                MSProject.PjBaselines.pjBaseline10 => t.Baseline10Duration,
                _ => default,
            };

            int iResult;
            if (result is int)
            {
                iResult = (int)result;
            }
            else
            {
                return default;
            }

            return iResult;
        }
        /// <summary>
        /// Get the amount of work for a given baseline plan number
        /// </summary>
        public static int? GetBaselineWork(MSProject.Task t, MSProject.PjBaselines bl)
        {
            // Uses the same pattern for work, with the same int-only test: any non-int value,
            // including null from an unknown slot, returns null.
            var result = bl switch
            {
                MSProject.PjBaselines.pjBaseline => t.BaselineWork,
                MSProject.PjBaselines.pjBaseline1 => t.Baseline1Work,
                MSProject.PjBaselines.pjBaseline2 => t.Baseline2Work,
                MSProject.PjBaselines.pjBaseline3 => t.Baseline3Work,
                MSProject.PjBaselines.pjBaseline4 => t.Baseline4Work,
                MSProject.PjBaselines.pjBaseline5 => t.Baseline5Work,
                MSProject.PjBaselines.pjBaseline6 => t.Baseline6Work,
                MSProject.PjBaselines.pjBaseline7 => t.Baseline7Work,
                MSProject.PjBaselines.pjBaseline8 => t.Baseline8Work,
                MSProject.PjBaselines.pjBaseline9 => t.Baseline9Work,
                MSProject.PjBaselines.pjBaseline10 => t.Baseline10Work,
                _ => default,
            };

            int iResult;
            if (result is int)
            {
                iResult = (int)result;
            }
            else
            {
                return default;
            }

            return iResult;
        }
        /// <summary>
        /// Get baseline cost
        /// </summary>
        public static double? GetBaselineCost(MSProject.Task t, MSProject.PjBaselines bl)
        {
            // Uses the same slot selection for cost.
            var result = bl switch
            {
                MSProject.PjBaselines.pjBaseline => t.BaselineCost,
                MSProject.PjBaselines.pjBaseline1 => t.Baseline1Cost,
                MSProject.PjBaselines.pjBaseline2 => t.Baseline2Cost,
                MSProject.PjBaselines.pjBaseline3 => t.Baseline3Cost,
                MSProject.PjBaselines.pjBaseline4 => t.Baseline4Cost,
                MSProject.PjBaselines.pjBaseline5 => t.Baseline5Cost,
                MSProject.PjBaselines.pjBaseline6 => t.Baseline6Cost,
                MSProject.PjBaselines.pjBaseline7 => t.Baseline7Cost,
                MSProject.PjBaselines.pjBaseline8 => t.Baseline8Cost,
                MSProject.PjBaselines.pjBaseline9 => t.Baseline9Cost,
                MSProject.PjBaselines.pjBaseline10 => t.Baseline10Cost,
                _ => default,
            };

            double dResult;
            // Cost is accepted only as a boxed double; a boxed int or decimal gives null rather
            // than a converted number.
            if (result is double)
            {
                dResult = (double)result;
            }
            else
            {
                return default;
            }

            return dResult;
        }

    }
    
}
