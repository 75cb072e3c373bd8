/*
 * Maps a baseline slot, a kind of baseline data and a task-or-resource choice to the matching
 * Project interop PjField constant. A single static method does the work with two nested switches.
 * The outer switch picks the baseline slot and the inner switch picks the data point. Where both a
 * task and a resource constant exist, a ternary on the field type chooses between them. No
 * instance state is read or written, so the same three arguments always give the same constant.
 * Any combination the switches do not cover ends in a NotSupportedException rather than a default
 * value.
 */
using Microsoft.Office.Interop.MSProject;
using System;

namespace MSProjectUtilities
{
	public partial class MSPFieldHelper : IMSPFieldHelper, IDisposable
	{
		/// <summary>
		/// Static, so it can be called without creating or disposing an MSPFieldHelper instance.
		/// fieldType defaults to pjTask, so a two-argument call yields task constants. The return
		/// value is an enum constant naming a field, not the data stored in that field. Example:
		/// (pjBaseline3, Cost, pjResource) enters the pjBaseline3 case, then the Cost case, fails
		/// the pjTask test and returns pjResourceBaseline3Cost.
		/// </summary>
		public static PjField GetBaselineFieldConstant(PjBaselines bl, MSProjectUtilities.BaselineDataPoint dataPoint, PjFieldType fieldType = PjFieldType.pjTask)
		{
			// The outer switch handles eleven baseline slots: the unnumbered pjBaseline plus
			// pjBaseline1 through pjBaseline10. Each slot has its own block of hard-coded
			// constants and the blocks share no lookup table. A change to one block must therefore
			// be repeated in every other block it applies to.
			switch (bl)
			{
				// The unnumbered slot maps to constants with no digit in their names, such as
				// pjTaskBaselineStart. The numbered slots below use names of the form
				// pjTaskBaselineNStart.
				case PjBaselines.pjBaseline:
					// Every listed case returns directly, so nothing falls through and only a data
					// point missing from this list reaches the break below. Six data points
					// (Start, Finish, Work, Cost, BudgetWork, BudgetCost) choose between a task
					// and a resource constant. The other five return a task constant whatever
					// fieldType says.
					switch (dataPoint)
					{
						case MSProjectUtilities.BaselineDataPoint.Start:
							// The test compares only against pjTask, so every other fieldType
							// value selects the resource constant, not just pjResource. Example:
							// fieldType pjResource here yields pjResourceBaselineStart.
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaselineStart : PjField.pjResourceBaselineStart;
						case MSProjectUtilities.BaselineDataPoint.Finish:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaselineFinish : PjField.pjResourceBaselineFinish;
						case MSProjectUtilities.BaselineDataPoint.Duration:
							// fieldType is not read on this branch: (pjBaseline, Duration,
							// pjResource) returns pjTaskBaselineDuration. Callers passing a
							// resource type therefore cannot assume the returned constant is a
							// resource field.
							return PjField.pjTaskBaselineDuration; // Duration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.Work:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaselineWork : PjField.pjResourceBaselineWork;
						case MSProjectUtilities.BaselineDataPoint.Cost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaselineCost : PjField.pjResourceBaselineCost;
						// Budget work and budget cost follow the same task/resource split as Work
						// and Cost. For example, (pjBaseline, BudgetCost, pjTask) returns
						// pjTaskBaselineBudgetCost.
						case MSProjectUtilities.BaselineDataPoint.BudgetWork:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaselineBudgetWork : PjField.pjResourceBaselineBudgetWork;
						case MSProjectUtilities.BaselineDataPoint.BudgetCost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaselineBudgetCost : PjField.pjResourceBaselineBudgetCost;
						case MSProjectUtilities.BaselineDataPoint.DeliverableStart:
							return PjField.pjTaskBaselineDeliverableStart; // DeliverableStart is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.DeliverableFinish:
							return PjField.pjTaskBaselineDeliverableFinish; // DeliverableFinish is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.EstimatedDuration:
							// The constant's name does not mirror the data point's name:
							// EstimatedDuration maps to a constant ending in DurationEstimated,
							// here and in every numbered block.
							return PjField.pjTaskBaselineDurationEstimated; // EstimatedDuration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.FixedCostAccrual:
							// FixedCostAccrual is the last data point handled. A new
							// BaselineDataPoint member needs a case here and in each of the ten
							// numbered blocks, or calls with it end in the exception.
							return PjField.pjTaskBaselineFixedCostAccrual; // FixedCostAccrual is only for Tasks
					}
					// Reached only when dataPoint matched none of the eleven inner cases, for
					// instance an integer cast to BaselineDataPoint. The break leaves the outer
					// switch, and control drops to the throw at the end instead of returning a
					// guessed field.
					break;
				// Baseline 1 repeats the same eleven data points with Baseline1 in each constant
				// name. For example, (pjBaseline1, Finish, pjResource) returns
				// pjResourceBaseline1Finish.
				case PjBaselines.pjBaseline1:
					switch (dataPoint)
					{
						case MSProjectUtilities.BaselineDataPoint.Start:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline1Start : PjField.pjResourceBaseline1Start;
						case MSProjectUtilities.BaselineDataPoint.Finish:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline1Finish : PjField.pjResourceBaseline1Finish;
						case MSProjectUtilities.BaselineDataPoint.Duration:
							return PjField.pjTaskBaseline1Duration; // Duration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.Work:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline1Work : PjField.pjResourceBaseline1Work;
						case MSProjectUtilities.BaselineDataPoint.Cost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline1Cost : PjField.pjResourceBaseline1Cost;
						case MSProjectUtilities.BaselineDataPoint.BudgetWork:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline1BudgetWork : PjField.pjResourceBaseline1BudgetWork;
						case MSProjectUtilities.BaselineDataPoint.BudgetCost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline1BudgetCost : PjField.pjResourceBaseline1BudgetCost;
						case MSProjectUtilities.BaselineDataPoint.DeliverableStart:
							return PjField.pjTaskBaseline1DeliverableStart; // DeliverableStart is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.DeliverableFinish:
							return PjField.pjTaskBaseline1DeliverableFinish; // DeliverableFinish is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.EstimatedDuration:
							return PjField.pjTaskBaseline1DurationEstimated; // EstimatedDuration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.FixedCostAccrual:
							return PjField.pjTaskBaseline1FixedCostAccrual; // FixedCostAccrual is only for Tasks
					}
					break;
				// Baseline 2 follows the same pattern. (pjBaseline2, Work) with the default
				// fieldType returns pjTaskBaseline2Work, because the omitted argument is pjTask.
				case PjBaselines.pjBaseline2:
					switch (dataPoint)
					{
						case MSProjectUtilities.BaselineDataPoint.Start:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline2Start : PjField.pjResourceBaseline2Start;
						case MSProjectUtilities.BaselineDataPoint.Finish:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline2Finish : PjField.pjResourceBaseline2Finish;
						case MSProjectUtilities.BaselineDataPoint.Duration:
							return PjField.pjTaskBaseline2Duration; // Duration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.Work:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline2Work : PjField.pjResourceBaseline2Work;
						case MSProjectUtilities.BaselineDataPoint.Cost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline2Cost : PjField.pjResourceBaseline2Cost;
						case MSProjectUtilities.BaselineDataPoint.BudgetWork:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline2BudgetWork : PjField.pjResourceBaseline2BudgetWork;
						case MSProjectUtilities.BaselineDataPoint.BudgetCost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline2BudgetCost : PjField.pjResourceBaseline2BudgetCost;
						case MSProjectUtilities.BaselineDataPoint.DeliverableStart:
							return PjField.pjTaskBaseline2DeliverableStart; // DeliverableStart is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.DeliverableFinish:
							return PjField.pjTaskBaseline2DeliverableFinish; // DeliverableFinish is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.EstimatedDuration:
							return PjField.pjTaskBaseline2DurationEstimated; // EstimatedDuration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.FixedCostAccrual:
							return PjField.pjTaskBaseline2FixedCostAccrual; // FixedCostAccrual is only for Tasks
					}
					break;
				// In baseline 3, the four work and money points that have a resource form map to
				// pjResourceBaseline3Work, pjResourceBaseline3Cost, pjResourceBaseline3BudgetWork
				// and pjResourceBaseline3BudgetCost whenever fieldType is not pjTask.
				case PjBaselines.pjBaseline3:
					switch (dataPoint)
					{
						case MSProjectUtilities.BaselineDataPoint.Start:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline3Start : PjField.pjResourceBaseline3Start;
						case MSProjectUtilities.BaselineDataPoint.Finish:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline3Finish : PjField.pjResourceBaseline3Finish;
						case MSProjectUtilities.BaselineDataPoint.Duration:
							return PjField.pjTaskBaseline3Duration; // Duration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.Work:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline3Work : PjField.pjResourceBaseline3Work;
						case MSProjectUtilities.BaselineDataPoint.Cost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline3Cost : PjField.pjResourceBaseline3Cost;
						case MSProjectUtilities.BaselineDataPoint.BudgetWork:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline3BudgetWork : PjField.pjResourceBaseline3BudgetWork;
						case MSProjectUtilities.BaselineDataPoint.BudgetCost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline3BudgetCost : PjField.pjResourceBaseline3BudgetCost;
						case MSProjectUtilities.BaselineDataPoint.DeliverableStart:
							return PjField.pjTaskBaseline3DeliverableStart; // DeliverableStart is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.DeliverableFinish:
							return PjField.pjTaskBaseline3DeliverableFinish; // DeliverableFinish is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.EstimatedDuration:
							return PjField.pjTaskBaseline3DurationEstimated; // EstimatedDuration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.FixedCostAccrual:
							return PjField.pjTaskBaseline3FixedCostAccrual; // FixedCostAccrual is only for Tasks
					}
					break;
				// In baseline 4, DeliverableStart and DeliverableFinish return
				// pjTaskBaseline4DeliverableStart and pjTaskBaseline4DeliverableFinish even when a
				// resource field type is passed.
				case PjBaselines.pjBaseline4:
					switch (dataPoint)
					{
						case MSProjectUtilities.BaselineDataPoint.Start:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline4Start : PjField.pjResourceBaseline4Start;
						case MSProjectUtilities.BaselineDataPoint.Finish:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline4Finish : PjField.pjResourceBaseline4Finish;
						case MSProjectUtilities.BaselineDataPoint.Duration:
							return PjField.pjTaskBaseline4Duration; // Duration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.Work:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline4Work : PjField.pjResourceBaseline4Work;
						case MSProjectUtilities.BaselineDataPoint.Cost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline4Cost : PjField.pjResourceBaseline4Cost;
						case MSProjectUtilities.BaselineDataPoint.BudgetWork:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline4BudgetWork : PjField.pjResourceBaseline4BudgetWork;
						case MSProjectUtilities.BaselineDataPoint.BudgetCost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline4BudgetCost : PjField.pjResourceBaseline4BudgetCost;
						case MSProjectUtilities.BaselineDataPoint.DeliverableStart:
							return PjField.pjTaskBaseline4DeliverableStart; // DeliverableStart is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.DeliverableFinish:
							return PjField.pjTaskBaseline4DeliverableFinish; // DeliverableFinish is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.EstimatedDuration:
							return PjField.pjTaskBaseline4DurationEstimated; // EstimatedDuration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.FixedCostAccrual:
							return PjField.pjTaskBaseline4FixedCostAccrual; // FixedCostAccrual is only for Tasks
					}
					break;
				// In baseline 5, (pjBaseline5, FixedCostAccrual, any fieldType) returns
				// pjTaskBaseline5FixedCostAccrual.
				case PjBaselines.pjBaseline5:
					switch (dataPoint)
					{
						case MSProjectUtilities.BaselineDataPoint.Start:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline5Start : PjField.pjResourceBaseline5Start;
						case MSProjectUtilities.BaselineDataPoint.Finish:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline5Finish : PjField.pjResourceBaseline5Finish;
						case MSProjectUtilities.BaselineDataPoint.Duration:
							return PjField.pjTaskBaseline5Duration; // Duration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.Work:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline5Work : PjField.pjResourceBaseline5Work;
						case MSProjectUtilities.BaselineDataPoint.Cost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline5Cost : PjField.pjResourceBaseline5Cost;
						case MSProjectUtilities.BaselineDataPoint.BudgetWork:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline5BudgetWork : PjField.pjResourceBaseline5BudgetWork;
						case MSProjectUtilities.BaselineDataPoint.BudgetCost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline5BudgetCost : PjField.pjResourceBaseline5BudgetCost;
						case MSProjectUtilities.BaselineDataPoint.DeliverableStart:
							return PjField.pjTaskBaseline5DeliverableStart; // DeliverableStart is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.DeliverableFinish:
							return PjField.pjTaskBaseline5DeliverableFinish; // DeliverableFinish is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.EstimatedDuration:
							return PjField.pjTaskBaseline5DurationEstimated; // EstimatedDuration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.FixedCostAccrual:
							return PjField.pjTaskBaseline5FixedCostAccrual; // FixedCostAccrual is only for Tasks
					}
					break;
				// The digit inside each constant must match the case label. A constant left with a
				// neighbouring slot's number would still compile and would quietly return that
				// other baseline's field, so check the digits when editing any block.
				case PjBaselines.pjBaseline6:
					switch (dataPoint)
					{
						case MSProjectUtilities.BaselineDataPoint.Start:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline6Start : PjField.pjResourceBaseline6Start;
						case MSProjectUtilities.BaselineDataPoint.Finish:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline6Finish : PjField.pjResourceBaseline6Finish;
						case MSProjectUtilities.BaselineDataPoint.Duration:
							return PjField.pjTaskBaseline6Duration; // Duration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.Work:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline6Work : PjField.pjResourceBaseline6Work;
						case MSProjectUtilities.BaselineDataPoint.Cost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline6Cost : PjField.pjResourceBaseline6Cost;
						case MSProjectUtilities.BaselineDataPoint.BudgetWork:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline6BudgetWork : PjField.pjResourceBaseline6BudgetWork;
						case MSProjectUtilities.BaselineDataPoint.BudgetCost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline6BudgetCost : PjField.pjResourceBaseline6BudgetCost;
						case MSProjectUtilities.BaselineDataPoint.DeliverableStart:
							return PjField.pjTaskBaseline6DeliverableStart; // DeliverableStart is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.DeliverableFinish:
							return PjField.pjTaskBaseline6DeliverableFinish; // DeliverableFinish is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.EstimatedDuration:
							return PjField.pjTaskBaseline6DurationEstimated; // EstimatedDuration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.FixedCostAccrual:
							return PjField.pjTaskBaseline6FixedCostAccrual; // FixedCostAccrual is only for Tasks
					}
					break;
				// In baseline 7, (pjBaseline7, Start, pjTask) returns pjTaskBaseline7Start.
				// Changing fieldType to pjResource sends the same path to
				// pjResourceBaseline7Start.
				case PjBaselines.pjBaseline7:
					switch (dataPoint)
					{
						case MSProjectUtilities.BaselineDataPoint.Start:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline7Start : PjField.pjResourceBaseline7Start;
						case MSProjectUtilities.BaselineDataPoint.Finish:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline7Finish : PjField.pjResourceBaseline7Finish;
						case MSProjectUtilities.BaselineDataPoint.Duration:
							return PjField.pjTaskBaseline7Duration; // Duration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.Work:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline7Work : PjField.pjResourceBaseline7Work;
						case MSProjectUtilities.BaselineDataPoint.Cost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline7Cost : PjField.pjResourceBaseline7Cost;
						case MSProjectUtilities.BaselineDataPoint.BudgetWork:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline7BudgetWork : PjField.pjResourceBaseline7BudgetWork;
						case MSProjectUtilities.BaselineDataPoint.BudgetCost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline7BudgetCost : PjField.pjResourceBaseline7BudgetCost;
						case MSProjectUtilities.BaselineDataPoint.DeliverableStart:
							return PjField.pjTaskBaseline7DeliverableStart; // DeliverableStart is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.DeliverableFinish:
							return PjField.pjTaskBaseline7DeliverableFinish; // DeliverableFinish is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.EstimatedDuration:
							return PjField.pjTaskBaseline7DurationEstimated; // EstimatedDuration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.FixedCostAccrual:
							return PjField.pjTaskBaseline7FixedCostAccrual; // FixedCostAccrual is only for Tasks
					}
					break;
				// In baseline 8, Duration and EstimatedDuration return two different task
				// constants: pjTaskBaseline8Duration and pjTaskBaseline8DurationEstimated.
				case PjBaselines.pjBaseline8:
					switch (dataPoint)
					{
						case MSProjectUtilities.BaselineDataPoint.Start:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline8Start : PjField.pjResourceBaseline8Start;
						case MSProjectUtilities.BaselineDataPoint.Finish:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline8Finish : PjField.pjResourceBaseline8Finish;
						case MSProjectUtilities.BaselineDataPoint.Duration:
							return PjField.pjTaskBaseline8Duration; // Duration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.Work:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline8Work : PjField.pjResourceBaseline8Work;
						case MSProjectUtilities.BaselineDataPoint.Cost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline8Cost : PjField.pjResourceBaseline8Cost;
						case MSProjectUtilities.BaselineDataPoint.BudgetWork:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline8BudgetWork : PjField.pjResourceBaseline8BudgetWork;
						case MSProjectUtilities.BaselineDataPoint.BudgetCost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline8BudgetCost : PjField.pjResourceBaseline8BudgetCost;
						case MSProjectUtilities.BaselineDataPoint.DeliverableStart:
							return PjField.pjTaskBaseline8DeliverableStart; // DeliverableStart is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.DeliverableFinish:
							return PjField.pjTaskBaseline8DeliverableFinish; // DeliverableFinish is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.EstimatedDuration:
							return PjField.pjTaskBaseline8DurationEstimated; // EstimatedDuration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.FixedCostAccrual:
							return PjField.pjTaskBaseline8FixedCostAccrual; // FixedCostAccrual is only for Tasks
					}
					break;
				// Baseline 9 has the same eleven cases. An unlisted dataPoint here also breaks out
				// to the throw rather than trying another slot.
				case PjBaselines.pjBaseline9:
					switch (dataPoint)
					{
						case MSProjectUtilities.BaselineDataPoint.Start:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline9Start : PjField.pjResourceBaseline9Start;
						case MSProjectUtilities.BaselineDataPoint.Finish:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline9Finish : PjField.pjResourceBaseline9Finish;
						case MSProjectUtilities.BaselineDataPoint.Duration:
							return PjField.pjTaskBaseline9Duration; // Duration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.Work:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline9Work : PjField.pjResourceBaseline9Work;
						case MSProjectUtilities.BaselineDataPoint.Cost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline9Cost : PjField.pjResourceBaseline9Cost;
						case MSProjectUtilities.BaselineDataPoint.BudgetWork:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline9BudgetWork : PjField.pjResourceBaseline9BudgetWork;
						case MSProjectUtilities.BaselineDataPoint.BudgetCost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline9BudgetCost : PjField.pjResourceBaseline9BudgetCost;
						case MSProjectUtilities.BaselineDataPoint.DeliverableStart:
							return PjField.pjTaskBaseline9DeliverableStart; // DeliverableStart is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.DeliverableFinish:
							return PjField.pjTaskBaseline9DeliverableFinish; // DeliverableFinish is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.EstimatedDuration:
							return PjField.pjTaskBaseline9DurationEstimated; // EstimatedDuration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.FixedCostAccrual:
							return PjField.pjTaskBaseline9FixedCostAccrual; // FixedCostAccrual is only for Tasks
					}
					break;
				// Baseline 10 is the highest numbered slot handled. Any PjBaselines value outside
				// these eleven case labels matches nothing and goes straight to the throw.
				case PjBaselines.pjBaseline10:
					switch (dataPoint)
					{
						case MSProjectUtilities.BaselineDataPoint.Start:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline10Start : PjField.pjResourceBaseline10Start;
						case MSProjectUtilities.BaselineDataPoint.Finish:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline10Finish : PjField.pjResourceBaseline10Finish;
						case MSProjectUtilities.BaselineDataPoint.Duration:
							return PjField.pjTaskBaseline10Duration; // Duration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.Work:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline10Work : PjField.pjResourceBaseline10Work;
						case MSProjectUtilities.BaselineDataPoint.Cost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline10Cost : PjField.pjResourceBaseline10Cost;
						case MSProjectUtilities.BaselineDataPoint.BudgetWork:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline10BudgetWork : PjField.pjResourceBaseline10BudgetWork;
						case MSProjectUtilities.BaselineDataPoint.BudgetCost:
							return fieldType == PjFieldType.pjTask ? PjField.pjTaskBaseline10BudgetCost : PjField.pjResourceBaseline10BudgetCost;
						case MSProjectUtilities.BaselineDataPoint.DeliverableStart:
							return PjField.pjTaskBaseline10DeliverableStart; // DeliverableStart is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.DeliverableFinish:
							return PjField.pjTaskBaseline10DeliverableFinish; // DeliverableFinish is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.EstimatedDuration:
							return PjField.pjTaskBaseline10DurationEstimated; // EstimatedDuration is only for Tasks
						case MSProjectUtilities.BaselineDataPoint.FixedCostAccrual:
							return PjField.pjTaskBaseline10FixedCostAccrual; // FixedCostAccrual is only for Tasks
					}
					// As in every block above, this break only runs for a data point the baseline
					// 10 switch does not list.
					break;
			}

			// Reached in two ways: bl matched none of the eleven case labels, or bl matched but
			// dataPoint matched no inner case. The message interpolates all three arguments. An
			// enum value with no named member prints as its number, so a dataPoint cast from 42
			// shows as 42. No sentinel PjField is ever returned, so callers that want a fallback
			// must catch NotSupportedException.
			throw new NotSupportedException($"Unsupported baseline field combination: {bl}, {dataPoint}, {fieldType}");
		}

	}
}
