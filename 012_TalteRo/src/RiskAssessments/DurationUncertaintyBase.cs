using Microsoft.Win32;
using Newtonsoft.Json;
using System;

namespace TalteRo.RiskAssessments
{
    public abstract class DurationUncertaintyBase
    {
        /// <summary>
        /// The duration unit is minutes.
        /// </summary>
        public int BestCaseDuration { get; set; }

        /// <summary>
        /// The duration unit is minutes.
        /// </summary>
        public int WorstCaseDuration { get; set; }

        /// <summary>
        /// Determines if the object has valid property usage for the <see cref="RiskAssessmentType"/>.
        /// </summary>
        /// <returns>Boolean indicating if the duration information has all of the required duration values.</returns>
        public abstract bool IsValid(RiskAssessmentType analysisType);

        protected DurationUncertaintyBase() { }

        /// <summary>
        /// middleDuration lets subclasses choose the centre value; Uniform ignores it.
        /// </summary>
        protected int GetRandomDuration(DistributionModeType distributionModel, int middleDuration, Random random)
        {
            switch (distributionModel)
            {
                case DistributionModeType.Triangular:
                    return SRA_Algorithms.Triangular(BestCaseDuration, middleDuration, WorstCaseDuration, random);
                case DistributionModeType.BetaPERT:
                    // 4 is the PERT weight on the middle value, the same weight used in the cached
                    // mean.
                    return SRA_Algorithms.BetaPert(BestCaseDuration, middleDuration, WorstCaseDuration, random, 4d);
                case DistributionModeType.Normal:
                    return SRA_Algorithms.Normal(BestCaseDuration, middleDuration, WorstCaseDuration, random);
                case DistributionModeType.Uniform:
                    return SRA_Algorithms.Uniform(BestCaseDuration, WorstCaseDuration, random);
            }

            // An unknown model yields zero minutes rather than throwing, unlike
            // GetDurationAtProbability.
            return 0;
        }
    }
}
