/*
 * Builds preconfigured schedule audit objects from enum values. One method covers the built-in
 * task checks, one covers the DCMA-style metrics, and one wraps caller-supplied criteria in a
 * user-defined task audit. Each method walks an if/else-if chain on its argument, and the first
 * matching branch creates a new object. That branch fills in the name, long help text,
 * task-population flags and, for metric audits, a pass target. The class holds no state, so calls
 * may come in any order and every call yields a fresh instance. An argument with no matching
 * branch falls through every test and the method returns null, so callers must check the result.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using TalteRo.ScheduleHealth.DCMA;
using TalteRo.ScheduleHealth.Integrity;
using CyraVik.Common.TextServices;

namespace TalteRo.ScheduleHealth.General
{
    /// <summary>
    /// Static and field-less, so nothing built here is cached or shared. Two calls with the same
    /// argument give two separate objects, and a caller can change one without touching the other.
    /// </summary>
    public static class ScheduleHealthFactory
    {
        /// <summary>
        /// Returns null for any BRASATECBuiltInAuditType value without a branch here, so a new enum
        /// member gives null until a branch is added.
        /// </summary>
        public static ISSIBuiltInAudit CreateBRASATECBuiltInAudit(BRASATECBuiltInAuditType audit)
        {
            // Starts as null and is assigned by at most one branch, because each test compares
            // against a single, distinct enum value. If no test matches, this null is what the
            // method returns.
            ISSIBuiltInAudit auditInstance = null;

            // Of the four built-in audits, only this one sets RunOn100PercentComplete to false.
            // Tasks that are 100 percent complete are therefore left out of its population, while
            // milestones, in-progress tasks and not-started tasks stay in.
            if (audit == BRASATECBuiltInAuditType.DanglingStart)
            {
                // A regular (non-verbatim) literal, so the \" escapes put literal quote marks
                // around the word Dangling in the text stored as Description.
                string description = "This audit tests for tasks that have not started without a Start-to-Start or Finish-To-Start Predecessor. This condition leaves the start of a task open ended (\"Dangling\")";

                // DanglingStart is the only built-in branch that sets AuditType and
                // InspectionObject explicitly. The other branches leave those members at whatever
                // BRASATECBuiltInTaskAudit provides.
                auditInstance = new BRASATECBuiltInTaskAudit()
                {
                    Name = "Dangling Starts",
                    AuditType = AuditType.BRASATECBuiltIn,
                    BuiltInAuditType = BRASATECBuiltInAuditType.DanglingStart,
                    InspectionObject = InspectionObjectType.Tasks,
                    Description = description,
                    RunOnSummaries = false,
                    RunOnMilestones = true,
                    RunOnTasks = true,
                    RunOn100PercentComplete = false,
                    RunOnInProgress = true,
                    RunOnZeroPercentComplete = true,
                    RunOnlyOnBaselined = false
                };
            }
            else if (audit == BRASATECBuiltInAuditType.DanglingFinish)
            {
                // RunOn100PercentComplete is true here, unlike the DanglingStart branch, so
                // completed tasks are part of this audit's population as well as in-progress and
                // not-started ones.
                string description = "This audit tests for tasks with no Finish-To-Start or Finish-To-Finish successors. This condition leaves the finish of a task open ended (\"Dangling\") allowing it to be delayed without ever impacting the schedule.";

                // Sets the same seven RunOn flags as the InvalidStatus and out-of-sequence
                // branches. Only Name, BuiltInAuditType and Description differ among those three.
                auditInstance = new BRASATECBuiltInTaskAudit()
                {
                    Name = "Dangling Finishes",
                    BuiltInAuditType = BRASATECBuiltInAuditType.DanglingFinish,
                    Description = description,
                    RunOnSummaries = false,
                    RunOnMilestones = true,
                    RunOnTasks = true,
                    RunOn100PercentComplete = true,
                    RunOnInProgress = true,
                    RunOnZeroPercentComplete = true,
                    RunOnlyOnBaselined = false
                };
            }
            else if (audit == BRASATECBuiltInAuditType.InvalidStatus)
            {
                // A verbatim @ string keeps its line breaks, blank line and numbered items in
                // Description exactly as typed. That is why the continuation lines start at the
                // left margin: indenting them would add the leading spaces to the stored text.
                string description = @"This audit will test for tasks/milestones that have Invalid Status. Tasks can have invalid status in the following ways:

1. Task/Milestones that have a forecasted Start or Finish prior to the current Status Date with no Actual Start or Finish
2. Tasks/Milestones that have an Actual Start or Finish after the current Status Date
3. In-Progress Tasks that have a resume date prior to the current Status Date OR have resource assignments with remaining work/cost prior to the current Status Date.
4. In-Progress Tasks with actual work after the current Status Date";

                // RunOnlyOnBaselined is false, so tasks without a baseline are inspected as well.
                // None of the four built-in branches limits itself to baselined tasks.
                auditInstance = new BRASATECBuiltInTaskAudit()
                {
                    Name = "Invalid Status",
                    BuiltInAuditType = BRASATECBuiltInAuditType.InvalidStatus,
                    Description = description,
                    RunOnSummaries = false,
                    RunOnMilestones = true,
                    RunOnTasks = true,
                    RunOn100PercentComplete = true,
                    RunOnInProgress = true,
                    RunOnZeroPercentComplete = true,
                    RunOnlyOnBaselined = false
                };
            }
            else if (audit == BRASATECBuiltInAuditType.DependencyOutOfSequencePerCurrentSchedule)
            {
                // Another verbatim string with the same rule: any change to its layout, including
                // the newline between items, changes the stored Description text.
                string description = @"This audit tests for tasks that are Out of Sequence from their predecessor dependencies. This can occur the following ways:

1. A task has started, even though it has a Finish-to-Start relationship with a predecessor task that has not completed yet.
2. A task has finished, even though it has a Finish-to-Finish relationship with a predecessor task that has not completed yet.
3. A task has started, even though it has a Start-to-Start relationship with a predecessor task that has not started yet.";

                // Summary tasks are skipped here, as in every built-in branch, since
                // RunOnSummaries is false in all four initializers.
                auditInstance = new BRASATECBuiltInTaskAudit()
                {
                    Name = "Dependency Out of Sequence (Per Current Schedule)",
                    BuiltInAuditType = BRASATECBuiltInAuditType.DependencyOutOfSequencePerCurrentSchedule,
                    Description = description,
                    RunOnSummaries = false,
                    RunOnMilestones = true,
                    RunOnTasks = true,
                    RunOn100PercentComplete = true,
                    RunOnInProgress = true,
                    RunOnZeroPercentComplete = true,
                    RunOnlyOnBaselined = false
                };
            }


            // Returns the single instance built by the matching branch, or null when the argument
            // matched none of the four tests.
            return auditInstance;
        }

        /// <summary>
        /// Maps a DCMAAuditType value to a configured metric audit. Four concrete types come out of
        /// it: DCMATaskAudit, DCMADependencyAudit, CriticalPathTestAudit and
        /// CriticalPathLengthIndexAudit. Any value without a branch yields null, so a new enum
        /// member gives null until a branch is added.
        /// </summary>
        public static IDCMAAudit CreateDCMAAudit(DCMAAuditType audit)
        {
            // Same null-default pattern as the built-in factory: each branch assigns this once,
            // and values that match no branch leave it null.
            IDCMAAudit auditInstance = null;

            // Missing links is limited to incomplete, non-summary work, since
            // RunOn100PercentComplete and RunOnSummaries are both false below. Its Threshold of
            // 0.05 is the description's 5% written as a fraction. Read as the flagged share under
            // IsLessThanOrEqualTo, 5 flagged of 100 gives 0.05 and meets it, while 6 of 100 gives
            // 0.06 and does not.
            if (audit == DCMAAuditType.MissingLinks)
            {
                // Each description is assembled by += concatenation into a fresh local string. The
                // \n\n breaks separate the counting rule, the quoted guidance and the formula
                // section, so keep those separators when editing the text.
                string description = "BRASATEC Tools Counts:\n";
                description += "Incomplete Tasks/Milestones (not summaries) that have zero Predecessors or zero Successors. The Pass threshold is no more than 5% of the task counted in the population.\n\n";
                description += "From DCMA-EA PAM 200.1 Paragraph 4.1:\nThis metric identifies incomplete tasks with missing logic links. It helps identify how well or poorly the schedule is linked together. ";
                description += "Even if links exist, the logic still needs to be verified by the technical leads to ensure that the links make sense. ";
                description += "Any incomplete task that is missing a predecessor and/or a successor is included in this metric. The number of tasks without predecessors and/or successors should not exceed 5%. ";
                description += "An excess of 5% should be considered a flag. \n\n";
                description += "The formula for calculating this metric is as follows:\nMissing Logic (% = # of tasks missing logic / # of incomplete tasks)  × 100";

                // Name comes from audit.DescriptionAttr() on the enum value rather than a literal,
                // unlike the built-in branches. Target = { ... } is a nested object initializer:
                // it sets Condition and Threshold on the object the Target getter already returns
                // and does not create one. DCMATaskAudit must therefore supply a non-null Target,
                // or this line throws a NullReferenceException.
                auditInstance = new DCMATaskAudit()
                {
                    DCMAAuditType = DCMAAuditType.MissingLinks,
                    Name = audit.DescriptionAttr(),
                    Description = description,
                    RunOnSummaries = false,
                    RunOnMilestones = true,
                    RunOnTasks = true,
                    RunOn100PercentComplete = false,
                    RunOnInProgress = true,
                    RunOnZeroPercentComplete = true,
                    Target = { Condition = EvaluationCondition.IsLessThanOrEqualTo, Threshold = 0.05 }
                };
            }
            else if (audit == DCMAAuditType.NegativeLag)
            {
                // Negative lag counts predecessor links rather than tasks, so its population can
                // be larger than the task count, as the text notes. That is why this branch builds
                // a dependency audit instead of a task audit.
                string description = "BRASATEC Tools Counts:\n";
                description += "Predecessors on Incomplete Tasks/Milestones (not summaries) that have negative lag to their successor. The Pass threshold is no more than 0% of the predecessors counted in the population.  ";
                description += "Note - BRASATEC tools uses the total number of Predecessors in the project for this metric.  Since one task may have one or more predecessors, the total population counted can be often greater than the total number of tasks in the project.\n\n";
                description += "From DCMA-EA PAM 200.1 Paragraph 4.2:\nThis metric identifies the number of logic links with a lead (negative lag) in predecessor relationships for incomplete tasks. ";
                description += "The critical path and any subsequent analysis can be adversely affected by using leads. ";
                description += "The use of leads distorts the total float in the schedule and may cause resource conflicts. ";
                description += "Per the IMS Data Item Description (DID), negative time is not demonstrable and should not be encouraged. ";
                description += "Using MS Excel, count the number of “Leads” that are found. Leads should not be used; therefore, the goal for this metric is 0.\n\n";
                description += "The formula for calculating this metric is as follows:\n";
                description += "Leads % = (# of logic links with leads / # of logic links) × 100";

                // DCMADependencyAudit branches set no RunOn flags, so which links are inspected is
                // left to that type's own defaults. The Equals 0 target is met only when nothing
                // is counted: a single lead among 500 links already makes the share nonzero.
                auditInstance = new DCMADependencyAudit()
                {
                    DCMAAuditType = DCMAAuditType.NegativeLag,
                    Name = audit.DescriptionAttr(),
                    Description = description,
                    Target = { Condition = EvaluationCondition.Equals, Threshold = 0 }
                };
            }
            else if (audit == DCMAAuditType.PositiveLag)
            {
                // Positive lag uses the same link-based population as negative lag but allows up
                // to 5% instead of none.
                string description = "BRASATEC Tools Counts:\n";
                description += "Predecessors on Incomplete Tasks (not summaries and not zero duration milestones) that have positive lag to their successor.  ";
                description += "The Pass threshold is no more than 5% of the predecessors counted in the population.  Note - BRASATEC tools uses the total number of Predecessors in the project for ";
                description += "this metric.  Since one task may have one or more predecessors, the total population counted can be often greater than the total number of tasks in the project.\n\n";
                description += "From DCMA-EA PAM 200.1 Paragraph 4.3:\nThis represents the number of lag in predecessor logic relationships for incomplete tasks. ";
                description += "The critical path and any subsequent analysis can be adversely affected by using lags. ";
                description += "Per the IMS DID, lag should not be used to manipulate float/slack or to restrain the schedule. ";
                description += "Using MS Excel, count the number of “Lags” that are found. The number relationships with lags should not exceed 5%.\n\n";
                description += "The formula for calculating this metric is as follows:\n";
                description += "Lags % = (# of logic links with lags / # of logic links) × 100";

                // IsLessThanOrEqualTo 0.05 means 25 lagged links out of 500 gives exactly 0.05 and
                // meets the target, while 26 gives 0.052 and does not.
                auditInstance = new DCMADependencyAudit()
                {
                    DCMAAuditType = DCMAAuditType.PositiveLag,
                    Name = audit.DescriptionAttr(),
                    Description = description,
                    Target = { Condition = EvaluationCondition.IsLessThanOrEqualTo, Threshold = 0.05 }
                };
            }
            else if (audit == DCMAAuditType.StartToFinishDependencies)
            {
                // The Start-to-Finish, SS/FF and Finish-to-Start branches share most of their
                // description text, and only the first paragraph and the final formula line
                // differ. A wording change to the shared part has to be made in all three.
                string description = "BRASATEC Tools Counts:\n";
                description += "Start-to-Finish predecessor types on Incomplete Tasks/Milestones (not summaries). For this dependency type, the pass/fail threshold is 0%. Note - BRASATEC tools uses ";
                description += "the total number of Predecessors in the project for this metric.  Since one task may have one or more predecessors, the total population counted can be often greater than ";
                description += "the total number of tasks in the project.\n\n";
                description += "From DCMA-EA PAM 200.1 Paragraph 4.4:\nThe metric provides a count of incomplete tasks containing each type of logic link. ";
                description += "The Finish-to-Start (FS) relationship type (“once the predecessor is finished, the successor can start”) provides a logical path through the program and should account for at least 90% of the relationship types being used. The Start-to-Finish (SF) relationship type is counter-intuitive (“the successor can’t finish until the predecessor starts”) and should only be used very rarely and with detailed justification. ";
                description += "By counting the number of Start- to-Start (SS), Finish-to-Finish (FF), and Start-to-Finish (SF) relationship types, the % of Finish-to-Start (FS) relationship types can be calculated.\n\n";
                description += "The formula for calculating this metric is as follows:\n";
                description += "% of SF Relationship Types = (# of logic links with SF Relationships / # of logic links) × 100";

                // Zero tolerance again: with Equals 0, any Start-to-Finish link in the counted
                // population leaves this target unmet.
                auditInstance = new DCMADependencyAudit()
                {
                    DCMAAuditType = DCMAAuditType.StartToFinishDependencies,
                    Name = audit.DescriptionAttr(),
                    Description = description,
                    Target = { Condition = EvaluationCondition.Equals, Threshold = 0 }
                };
            }
            else if (audit == DCMAAuditType.SSorFFDependencies)
            {
                // SS and FF links are counted together against one limit, as the formula line at
                // the end of this text shows.
                string description = "BRASATEC Tools Counts:\n";
                description += "Start-to-Start or Finish-to-Finish types predecessor types on Incomplete Tasks/Milestones (not summaries). For these dependency types, the pass/fail threshold for is 10%. ";
                description += "Note - BRASATEC tools uses the total number of Predecessors in the project for this metric.  Since one task may have one or more predecessors, ";
                description += "the total population counted can be often greater than the total number of tasks in the project.\n\n";
                description += "From DCMA-EA PAM 200.1 Paragraph 4.4:\nThe metric provides a count of incomplete tasks containing each type of logic link. ";
                description += "The Finish-to-Start (FS) relationship type (“once the predecessor is finished, the successor can start”) provides a logical path through the program and should account for at least 90% of the relationship types being used. ";
                description += "The Start-to-Finish (SF) relationship type is counter-intuitive (“the successor can’t finish until the predecessor starts”) and should only be used very rarely and with detailed justification. ";
                description += "By counting the number of Start- to-Start (SS), Finish-to-Finish (FF), and Start-to-Finish (SF) relationship types, the % of Finish-to-Start (FS) relationship types can be calculated.\n\n";
                description += "The formula for calculating this metric is as follows:\n";
                description += "% of SS or FF Relationship Types = (# of logic links with SS or FF Relationships / # of logic links) × 100";

                // This is the only target in the file that uses strict IsLessThan. With 200 links,
                // 19 SS or FF links give 0.095 and meet it. Exactly 20 give 0.10, which is not
                // less than 0.10, so the target is not met.
                auditInstance = new DCMADependencyAudit()
                {
                    DCMAAuditType = DCMAAuditType.SSorFFDependencies,
                    Name = audit.DescriptionAttr(),
                    Description = description,
                    Target = { Condition = EvaluationCondition.IsLessThan, Threshold = 0.10 }
                };
            }
            else if (audit == DCMAAuditType.FinishToStartDependencies)
            {
                // Finish-to-Start is the one dependency metric where a higher share is the goal,
                // so its comparison runs in the opposite direction from the other link counts.
                string description = "BRASATEC Tools Counts:\n";
                description += "Finish-to-Start types predecessor types on Incomplete Tasks/Milestones (not summaries). For this dependency type, a passing score is 90% or greater. Note - BRASATEC tools uses ";
                description += "the total number of Predecessors in the project for this metric.  Since one task may have one or more predecessors, the total population counted can be often greater than ";
                description += "the total number of tasks in the project.\n\n";
                description += "From DCMA-EA PAM 200.1 Paragraph 4.4:\nThe metric provides a count of incomplete tasks containing each type of logic link. ";
                description += "The Finish-to-Start (FS) relationship type (“once the predecessor is finished, the successor can start”) provides a logical path through the program and should account for at least 90% of the relationship types being used. ";
                description += "The Start-to-Finish (SF) relationship type is counter-intuitive (“the successor can’t finish until the predecessor starts”) and should only be used very rarely and with detailed justification. ";
                description += "By counting the number of Start- to-Start (SS), Finish-to-Finish (FF), and Start-to-Finish (SF) relationship types, the % of Finish-to-Start (FS) relationship types can be calculated.\n\n";
                description += "The formula for calculating this metric is as follows:\n";
                description += "% of FS Relationship Types = (# of logic links with FS Relationships / # of logic links) × 100";

                // IsGreaterThanOrEqualTo 0.9 means 90 FS links out of 100 give 0.90 and meet the
                // target, while 89 give 0.89 and do not.
                auditInstance = new DCMADependencyAudit()
                {
                    DCMAAuditType = DCMAAuditType.FinishToStartDependencies,
                    Name = audit.DescriptionAttr(),
                    Description = description,
                    Target = { Condition = EvaluationCondition.IsGreaterThanOrEqualTo, Threshold = 0.9 }
                };
            }
            else if (audit == DCMAAuditType.HardConstraints)
            {
                // Only MFO, MSO, SNLT and FNLT are described as counted, and the soft types are
                // listed as not counting. This branch records that split only in Description;
                // nothing in the initializer below carries a list of constraint types.
                string description = "BRASATEC Tools Counts:\n";
                description += "Incomplete Tasks/Milestones (not summaries) using Must-Finish-On (MFO), Must-Start-On (MSO), Start-No-Later-Than (SNLT) and Finish-No-Later-Than (FNLT) constraint types.  ";
                description += "The Pass threshold is no more than 5% of the task counted in the population. ";
                description += "Note that “Soft” constraints: As-Soon-As-Possible (ASAP), As-Late-As-Possible (ALAP), Start-No-Earlier-Than (SNET), and Finish-No-Earlier-Than (FNET) do not count against your score. \n\n";
                description += "From DCMA-EA PAM 200.1 Paragraph 4.5:\nThis is a count of incomplete tasks with hard constraints in use. ";
                description += "Using hard constraints [Must-Finish-On (MFO), Must-Start-On (MSO), Start-No-Later-Than (SNLT), & Finish- No-Later-Than (FNLT)] will prevent tasks from ";
                description += "being moved by their dependencies and, therefore,prevent the schedule from being logic-driven. Soft constraints such as As- Soon-As-Possible (ASAP), ";
                description += "Start-No-Earlier-Than (SNET), and Finish-No-Earlier-Than (FNET) enable the schedule to be logic-driven. Divide the total number of hard constraints by the number of ";
                description += "incomplete tasks. The number of tasks with hard constraints should not exceed 5%.";
                description += "\n\nNOTE - Even though the official DCMA guidance is no more than 5%, BRASATEC strongly recommends against using any hard constraints in your schedule\n\n";
                description += "The formula for calculating this metric is as follows:\nHard Constraint % = (Total # of incomplete tasks with hard constraints / Total # of incomplete tasks) × 100";

                // Same population as missing links (incomplete, non-summary tasks and milestones)
                // and the same 5% limit, written as 0.05.
                auditInstance = new DCMATaskAudit()
                {
                    DCMAAuditType = DCMAAuditType.HardConstraints,
                    Name = audit.DescriptionAttr(),
                    Description = description,
                    RunOnSummaries = false,
                    RunOnMilestones = true,
                    RunOnTasks = true,
                    RunOn100PercentComplete = false,
                    RunOnInProgress = true,
                    RunOnZeroPercentComplete = true,
                    Target = { Condition = EvaluationCondition.IsLessThanOrEqualTo, Threshold = 0.05 }
                };
            }
            else if (audit == DCMAAuditType.HighTotalFloat)
            {
                // The 44-day cut-off appears only in the description text. The initializer below
                // sets no day count, only the 0.05 share limit.
                string description = "BRASATEC Tools Counts:\n";
                description += "Incomplete Tasks/Milstones (not summaries) with a Total Slack value greater than 44 days. The Pass threshold is no more than 5% of the task counted in the population.\n";
                description += "Since the intent of this metric is to identify tasks with float greater than 2 months, the 44 day criteria may not apply if you are using a calendar in your project ";
                description += "that allows more than 5 working days per week you can tailor this metric using the 14 Point Assessment Settings.\n\n";
                description += "From DCMA-EA PAM 200.1 Paragraph 4.6:\nAn incomplete task with total float greater than 44 working days (2 months) is counted in this metric. A task with ";
                description += "total float over 44 working days may be a result of missing predecessors and/or successors. If the percentage of tasks with excessive total float exceeds 5%, the ";
                description += "network may be unstable and may not be logic-driven.\n\n";
                description += "The formula for calculating this metric is as follows:\nHigh Float % = (Total # of incomplete tasks with high float / Total # of incomplete tasks) × 100";

                // Population flags match the other incomplete-task metrics: completed tasks and
                // summaries are excluded, and no baseline is required.
                auditInstance = new DCMATaskAudit()
                {
                    DCMAAuditType = DCMAAuditType.HighTotalFloat,
                    Name = audit.DescriptionAttr(),
                    Description = description,
                    RunOnSummaries = false,
                    RunOnMilestones = true,
                    RunOnTasks = true,
                    RunOn100PercentComplete = false,
                    RunOnInProgress = true,
                    RunOnZeroPercentComplete = true,
                    Target = { Condition = EvaluationCondition.IsLessThanOrEqualTo, Threshold = 0.05 }
                };
            }
            else if (audit == DCMAAuditType.NegativeFloat)
            {
                // Negative float tolerates none, so the description's 0% becomes an Equals 0
                // target below.
                string description = "BRASATEC Tools Counts:\n";
                description += "Incomplete Tasks/Milestones (not summaries) with a Total Slack value less than 0 days. The Pass threshold is no more than 0% of the task counted in the population.\n\n";
                description += "From DCMA-EA PAM 200.1 Paragraph 4.7:\nAn incomplete task with total float less than 0 working days is included in this metric. It helps identify tasks that are delaying ";
                description += "completion of one or more milestones. Tasks with negative float should have an explanation and a corrective action plan to mitigate the negative float. Divide the total ";
                description += "number of tasks with negative float by the number of incomplete tasks. Ideally, there should not be any negative float in the schedule.\n\n";
                description += "The formula for calculating this metric is as follows:\nNegative Float % = (Total # of incomplete tasks with negative float / Total # of incomplete tasks) × 100";

                // With Equals 0, one task with total slack below zero, among any number of
                // incomplete tasks, is enough to miss the target.
                auditInstance = new DCMATaskAudit()
                {
                    DCMAAuditType = DCMAAuditType.NegativeFloat,
                    Name = audit.DescriptionAttr(),
                    Description = description,
                    RunOnSummaries = false,
                    RunOnMilestones = true,
                    RunOnTasks = true,
                    RunOn100PercentComplete = false,
                    RunOnInProgress = true,
                    RunOnZeroPercentComplete = true,
                    Target = { Condition = EvaluationCondition.Equals, Threshold = 0 }
                };
            }
            else if (audit == DCMAAuditType.HighBaselineDuration)
            {
                // As with high float, the 44-day figure is only in the text; the object gets just
                // a 0.05 share target.
                string description = "BRASATEC Tools Counts:\n";
                description += "Incomplete Tasks/Milestones (not summaries) with a Baseline Duration value greater than 44 days. The Pass threshold is no more than 5% of the task counted in the population.\n";
                description += "Since the intent of this metric is to identify tasks with baseline duration greater than 2 months, the 44 day criteria may not apply if you are using a calendar in your project ";
                description += "that allows more than 5 working days per week you can tailor this metric using the 14 Point Assessment Settings.\n\n";
                description += "From DCMA-EA PAM 200.1 Paragraph 4.8:\nAn incomplete task with a baseline duration greater than 44 working days (2 months), and has a baseline start date within the detail ";
                description += "planning period or rolling wave is included in this metric. It helps to determine whether or not a task can be broken into two or more discrete tasks rather than one. ";
                description += "In addition, it helps to make tasks more manageable; which provides better insight into cost and schedule performance. Divide the number of incomplete tasks with high ";
                description += "duration tasks by the total number of incomplete tasks. The number of tasks with high duration should not exceed 5%.\n\n";
                description += "The formula for calculating this metric is as follows:\nHigh Baseline Duration % = (Total # of incomplete tasks with high Baseline Duration / Total # of incomplete tasks) × 100";

                // Same flags and target as the high total float branch. Only DCMAAuditType and
                // Description, and so Name, differ.
                auditInstance = new DCMATaskAudit()
                {
                    DCMAAuditType = DCMAAuditType.HighBaselineDuration,
                    Name = audit.DescriptionAttr(),
                    Description = description,
                    RunOnSummaries = false,
                    RunOnMilestones = true,
                    RunOnTasks = true,
                    RunOn100PercentComplete = false,
                    RunOnInProgress = true,
                    RunOnZeroPercentComplete = true,
                    Target = { Condition = EvaluationCondition.IsLessThanOrEqualTo, Threshold = 0.05 }
                };
            }
            else if (audit == DCMAAuditType.InvalidDates)
            {
                // Among the branches that set a description, this is the only one that ends
                // without a formula section, so its text stops after the guidance paragraph.
                string description = "BRASATEC Tools Counts:\n";
                description += "Tasks/Milestones (not summaries) with a forecast start/finish date prior to the project’s status date or an actual start/finish date after the project’s ";
                description += "status date. The Pass threshold is no more than 0% of the task counted in the population.\n\n";
                description += "From DCMA-EA PAM 200.1 Paragraph 4.9:\nIncomplete tasks that have a forecast start/finish date prior to the IMS status date, or has an actual start/finish date ";
                description += "beyond the IMS status date are included in this metric. A task should have forecast start and forecast finish dates in the future relative to the status date ";
                description += "of the IMS (i.e. if the IMS status date is 8/1/09, the forecast date should be on or after 8/1/09). A task should not have an actual start or actual finish date ";
                description += "that is in the future relative to the status date of the IMS (i.e. if the IMS status date is 8/1/09, the actual start or finish date should be on or before 8/1/09, ";
                description += "not after 8/1/09). There should not be any invalid dates in the schedule.";

                // RunOn100PercentComplete is false, so completed tasks fall outside this audit's
                // population. With Equals 0, one task with an invalid date among them misses the
                // target.
                auditInstance = new DCMATaskAudit()
                {
                    DCMAAuditType = DCMAAuditType.InvalidDates,
                    Name = audit.DescriptionAttr(),
                    Description = description,
                    RunOnSummaries = false,
                    RunOnMilestones = true,
                    RunOnTasks = true,
                    RunOn100PercentComplete = false,
                    RunOnInProgress = true,
                    RunOnZeroPercentComplete = true,
                    Target = { Condition = EvaluationCondition.Equals, Threshold = 0 }
                };
            }
            else if (audit == DCMAAuditType.NoWorkOrCost)
            {
                // Another zero-tolerance task metric: the 0% in the text maps to Equals 0 below.
                string description = "BRASATEC Tools Counts:\n";
                description += "Incomplete Tasks/Milestones (not summaries) with no work or cost assignments. The Pass threshold is no more than 0% of the task counted in the population.\n\n";
                description += "From DCMA-EA PAM 200.1 Paragraph 4.10:\nThis metric provides verification that all tasks with durations greater than zero have dollars or hours assigned. Some contractors ";
                description += "may not load their resources into the IMS. The IMS DID (DI-MGMT-81650) does not require the contractor to load resources directly into the schedule. ";
                description += "If the contractor does resource load their schedule, calculate the metric by dividing the number of incomplete tasks without dollars/hours assigned by the ";
                description += "total number of incomplete tasks.\n\n";
                description += "The formula for calculating this metric is as follows:\nMissing Resource % = (Total # of incomplete tasks with missing resource / Total # of incomplete tasks) × 100";

                // Identical flags and target to the negative float branch; only DCMAAuditType and
                // the text differ.
                auditInstance = new DCMATaskAudit()
                {
                    DCMAAuditType = DCMAAuditType.NoWorkOrCost,
                    Name = audit.DescriptionAttr(),
                    Description = description,
                    RunOnSummaries = false,
                    RunOnMilestones = true,
                    RunOnTasks = true,
                    RunOn100PercentComplete = false,
                    RunOnInProgress = true,
                    RunOnZeroPercentComplete = true,
                    Target = { Condition = EvaluationCondition.Equals, Threshold = 0 }
                };
            }
            else if (audit == DCMAAuditType.LateToBaselineFinish)
            {
                // This text explicitly covers complete as well as incomplete tasks, and the flags
                // below follow it by keeping finished tasks in scope.
                string description = "BRASATEC Tools Counts:\n";
                description += "Complete or Incomplete Tasks/Milestones (not summaries) with a Baseline Finish date prior to the Project's Status date and the task's Current or Actual Finish ";
                description += "date is later than the Baseline Finish.  The Pass threshold is no more than 5% of the task counted in the population.\n\n";
                description += "From DCMA-EA PAM 200.1 Paragraph 4.11:\nA task is included in this metric if it is supposed to be completed already (baseline finish date on or ";
                description += "before the status date) and the actual finish date or forecast finish date (early finish date) is after the baseline finish date or the Finish ";
                description += "Variance (Early Finish minus Baseline Finish) is greater than zero. This metric helps identify how well or poorly the schedule is meeting the ";
                description += "baseline plan. To calculate this metric, divide the number of missed tasks by the baseline count which does not include the number of tasks missing ";
                description += "baseline start or finish dates. The number of missed tasks should not exceed 5%.\n\n";
                description += "The formula for calculating this metric is as follows:\nMissed % = (# of tasks with actual/forecast finish date past baseline date / # of tasks with baseline ";
                description += "finish dates on or before status date) × 100";

                // RunOn100PercentComplete is true here; apart from BEI, this is the only
                // DCMATaskAudit that includes finished tasks. For example, 4 late out of 80 due
                // gives 0.05 and meets IsLessThanOrEqualTo 0.05, while 5 of 80 gives 0.0625 and
                // does not.
                auditInstance = new DCMATaskAudit()
                {
                    DCMAAuditType = DCMAAuditType.LateToBaselineFinish,
                    Name = audit.DescriptionAttr(),
                    Description = description,
                    RunOnSummaries = false,
                    RunOnMilestones = true,
                    RunOnTasks = true,
                    RunOn100PercentComplete = true,
                    RunOnInProgress = true,
                    RunOnZeroPercentComplete = true,
                    Target = { Condition = EvaluationCondition.IsLessThanOrEqualTo, Threshold = 0.05 }
                };
            }
            else if (audit == DCMAAuditType.CriticalPathTest)
            {
                // Only Name is set. This audit gets no Description, Target, DCMAAuditType or RunOn
                // flags from the factory, so all of those keep whatever CriticalPathTestAudit
                // itself provides.
                auditInstance = new CriticalPathTestAudit() { Name = audit.DescriptionAttr() };
            }
            else if (audit == DCMAAuditType.CriticalPathLengthIndex)
            {
                // Unlike the share-based metrics, CPLI is a ratio centred on 1.00. Using the
                // formula at the end of this text, a 100-day path with total float of -10 days
                // gives (100 - 10) / 100 = 0.90. Float of +5 days gives 1.05.
                string description = "BRASATEC Tools Counts:\n";
                description += "All items on the Critical Path from beginning to end.  Pass/Fail test is determined by comparing the end to end duration of the critical path to the ";
                description += "end to end duraiton of the critical path plus its float.  Positive float on the critical path contributes toward a positive score and negative float does ";
                description += "the opposite.  If float is greater than zero the score will be greater than 1.00 and if negative float exists on the critical path the score will be less than 1.00. ";
                description += "Though a score greater than .95 is considered passing, a score less than 1.00 means that there is negative float somewhere in the schedule ";
                description += "which should be resolved by Critical Path and Root Cause Analysis using BRASATEC Critical Path Method analysis tools.\n\n";
                description += "From DCMA-EA PAM 200.1 Paragraph 4.13:\nThe Critical Path Length Index (CPLI) is a measure of the efficiency required to complete a milestone on-time. ";
                description += "It measures critical path “realism” relative to the baselined finish date, when  constrained. A CPLI of 1.00 means that the program must accomplish one ";
                description += "day’s worth of work for every day that passes. A CPLI less than 1.00 means that the program schedule is inefficient with regard to meeting the ";
                description += "baseline date of the milestone (i.e. going to finish late). A CPLI greater than 1.00 means the program is running efficiently with regard to meeting ";
                description += "the baseline date of the milestone (i.e. going to finish early). ";
                description += "The CPLI is an indicator of efficiency relating to tasks on a milestone’s critical path (not to other tasks within the schedule). ";
                description += "The CPLI is a measure of the relative achievability of the critical path. A CPLI less than 0.95 should be considered a flag and requires further investigation.";
                description += "\n\nThe formula for calculating this metric is as follows:\nCritical Path Length Index (CPLI) = (Critical Path Length + Critical Path Total FLoat) / Critical Path Length";

                // IsGreaterThanOrEqualTo 0.95 means the 0.90 from the example misses the target,
                // 1.05 meets it, and 0.95 itself meets it. As with the critical path test, neither
                // DCMAAuditType nor any RunOn flag is set here.
                auditInstance = new CriticalPathLengthIndexAudit()
                {
                    Name = audit.DescriptionAttr(),
                    Description = description,
                    Target = { Condition = EvaluationCondition.IsGreaterThanOrEqualTo, Threshold = 0.95 }
                };
            }
            else if (audit == DCMAAuditType.BaselineExecutionIndex)
            {
                // The text's second example, 105 finished against 100 due, gives 1.05. That shows
                // the ratio can exceed 1 and still meet IsGreaterThanOrEqualTo 0.95, because the
                // target has no upper bound.
                string description = "BRASATEC Tools Counts:\n";
                description += "The ratio of the total number of tasks that should be complete, through the project status date, per baseline finish dates vs. the the total number of tasks that did actually complete. ";
                description += "Therefore, if 100 tasks should be complete by the status date and 95 tasks actually finished by the same date, BEI = .95.  If 105 tasks finished and 100 should have finished, BEI would be 1.05.  ";
                description += "The Pass threshold for this assessment is a BEI greater or equal to .95 (95% of the projects tasks finished on time through the status date).\n\n";
                description += "From DCMA-EA PAM 200.1 Paragraph 4.14:\nThe Baseline Execution Index (BEI) metric is an IMS-based metric that calculates the efficiency with which tasks ";
                description += "have been accomplished when measured against the baseline tasks. In other words, it is a measure of task throughput. The BEI provides insight into the realism of program ";
                description += "cost, resource, and schedule estimates. It compares the cumulative number of tasks completed to the cumulative number of tasks with a baseline finish date on or before the current ";
                description += "reporting period. BEI does not provide insight into tasks completed early or late (before or after the baseline finish date), as long as the task was completed prior to time now. ";
                description += "See the Hit Task Percentage metric below for further insight into on-time performance. If the contractor completes more tasks than planned, then the BEI will be higher than ";
                description += "1.00 reflecting a higher task throughput than planned. Tasks missing baseline finish dates are included in the denominator. A BEI less than 0.95 should be considered a flag ";
                description += "and requires additional investigation.";
                description += "\n\nThe formula for calculating this metric is as follows:\nBEIcum = Total # of Tasks Complete Total / (# of Tasks Completed Before Now + Total # of Tasks Missing Baseline Finish Date.)";

                // BEI includes 100 percent complete tasks, because
                // completed tasks form the numerator of the ratio. It also sets
                // RunOnlyOnBaselined, so tasks without a baseline are left out of the population
                // this audit inspects. For example, 95 completed out of 100 due gives 0.95 and
                // passes, while 94 of 100 fails.
                auditInstance = new DCMATaskAudit()
                {
                    DCMAAuditType = DCMAAuditType.BaselineExecutionIndex,
                    Name = audit.DescriptionAttr(),
                    Description = description,
                    RunOnSummaries = false,
                    RunOnMilestones = true,
                    RunOnTasks = true,
                    RunOn100PercentComplete = true,
                    RunOnInProgress = true,
                    RunOnZeroPercentComplete = true,
                    RunOnlyOnBaselined = true,
                    Target = { Condition = EvaluationCondition.IsGreaterThanOrEqualTo, Threshold = 0.95 }
                };
            }

            // Returns the instance from whichever branch matched, or null. For the critical path
            // test, that instance carries only a Name from this factory.
            return auditInstance;
        }

        /// <summary>
        /// Wraps caller-supplied criteria in a user-defined audit. Only InspectionObjectType.Tasks
        /// is handled, so every other inspection object returns null until a branch for it exists.
        /// </summary>
        public static ISSIUserDefinedAudit CreateUserDefinedAudit(InspectionObjectType inspectionObject, List<SSIAuditCriteria> auditCriteria)
        {
            // auditCriteria is not checked for null or emptiness here; whatever the caller passes
            // goes straight to the AuditCriteria setter.
            ISSIUserDefinedAudit auditInstance = null;

            if (inspectionObject == InspectionObjectType.Tasks)
            {
                // Only AuditCriteria is set. Name, Description and any RunOn flags are left to
                // SSIUserDefinedTaskAudit's own defaults or to the caller.
                auditInstance = new SSIUserDefinedTaskAudit()
                {
                    AuditCriteria = auditCriteria
                };
            }

            // Null for every inspection object other than Tasks, so callers must check the result
            // before using it.
            return auditInstance;
        }
    }
}
