/*
 * Describes one risk or opportunity for a simulation: its probability of occurring, its impact
 * duration, and an optional best- and worst-case range from the base class. SetRandomIterations
 * decides in which iterations it is active and must run before IterationsToTurnOn is read.
 * GetRandomDuration draws a duration only when the range brackets the impact, and IsValid checks
 * the required fields.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace TalteRo.RiskAssessments
{
    public class RiskOrOpportunityInfo : DurationUncertaintyBase
    {
        /// <summary>
        /// Holds zero-based iteration indices from 0 to iterationCount - 1; SetRandomIterations
        /// replaces the whole set rather than adding to it.
        /// </summary>
        public HashSet<int> IterationsToTurnOn { get; private set; } = new HashSet<int>();   // List of iterations where this risk/opp should turn on

        public double ProbabilityOfOccurance
        {
            get;
            set;
        }

        public int ImpactDuration
        {
            get;
            set;
        }

        public string RO_ID // Risk Or Opportunity ID    // Original used the created index which had to be negative for calculation purposes.  Had to use a string to overcome data entry error dectection.
        {
            get;
            set;
        }

        /// <summary>
        /// Nothing in this class sets or reads this count.
        /// </summary>
        public int NumberOfTimesTurnedOn
        {
            get;
            set;
        }

        public bool UsesDurationUncertainty
        {
            get
            {

                return GetUsesDurationUncertainty();
            }
        }

        /// <summary>
        /// The range is usable only if both bounds are non-zero, they differ, and they bracket
        /// ImpactDuration. Best 3, impact 5 and worst 8 gives true; best 6 with impact 5 gives
        /// false. The bracket checks apply only to positive bounds.
        /// </summary>
        private bool GetUsesDurationUncertainty()
        {
            if (BestCaseDuration == 0 || WorstCaseDuration == 0)
            {
                return false;
            }

            if (BestCaseDuration > 0 && BestCaseDuration > ImpactDuration)
            {
                return false;
            }

            if (WorstCaseDuration > 0 && WorstCaseDuration < ImpactDuration)
            {
                return false;
            }

            if (BestCaseDuration == WorstCaseDuration)
            {
                return false;
            }

            return true;
        }

        public void SetRandomIterations(int iterationCount, Random random)
        {
            // Math.Round uses banker's rounding: 1000 iterations at 0.3 gives 300, while 5
            // iterations at 0.5 gives 2.5, which rounds to 2.
            double iterationsDouble = Math.Round(iterationCount * ProbabilityOfOccurance);
            int iterationsInt = (int)iterationsDouble;

            if (iterationsInt <= 0)
            {
                IterationsToTurnOn = new HashSet<int>();
                return;
            }

            // A probability of 1 or more, or one that rounds up to the full count, turns the item
            // on in every iteration.
            if (iterationsInt >= iterationCount)
            {
                IterationsToTurnOn = Enumerable.Range(0, iterationCount).ToHashSet<int>();
                return;
            }

            HashSet<int> iterationsToTurnOn = new HashSet<int>(iterationsInt);

            if (ProbabilityOfOccurance <= 0.5)
            {
                // Draws until the set reaches the target size, with duplicates absorbed by the
                // set. The loop ends because the target is below iterationCount.
                while (iterationsToTurnOn.Count < iterationsInt)
                {
                    iterationsToTurnOn.Add(random.Next(iterationCount));
                }

                IterationsToTurnOn = iterationsToTurnOn;
            }
            else // turn on the complement so that we do fewer iterations of the random method.
            {
                // For probabilities above 0.5 it draws the smaller "off" set instead. With 1000
                // iterations at 0.9, 100 indices are drawn and the remaining 900 are turned on.
                int complementOn = iterationCount - iterationsInt;
                HashSet<int> complementIterations = new HashSet<int>(complementOn);

                while (complementIterations.Count < complementOn)
                {
                    complementIterations.Add(random.Next(iterationCount));
                }

                for (int i = 0; i < iterationCount; i++)
                {
                    if (!complementIterations.Contains(i))
                    {
                        iterationsToTurnOn.Add(i);
                    }
                }

                IterationsToTurnOn = iterationsToTurnOn;
            }
        }

        internal int GetRandomDuration(DistributionModeType distributionModel, Random random)
        {
            if (!UsesDurationUncertainty)
            {
                // Without a usable range the impact is fixed; otherwise ImpactDuration is passed
                // to the three-argument overload.
                return ImpactDuration;
            }
            return GetRandomDuration(distributionModel, ImpactDuration, random);
        }

        public override bool IsValid(RiskAssessmentType analysisType)
        {
            // An item is valid only with a non-blank ID and a non-zero impact (a negative impact
            // passes); for SRA its probability must also be non-zero.
            if (string.IsNullOrWhiteSpace(RO_ID))
            {
                return false;
            }

            if (ImpactDuration == 0)
            {
                return false;
            }

            if (analysisType == RiskAssessmentType.SRA)
            {
                if (ProbabilityOfOccurance == 0)
                {
                    return false;
                }
            }

            return true;
        }
    }
}
