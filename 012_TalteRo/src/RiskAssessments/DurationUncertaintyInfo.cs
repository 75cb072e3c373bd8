using Microsoft.Win32;
using Newtonsoft.Json;
using System;

namespace TalteRo.RiskAssessments
{
    /// <summary>
    /// Three-point duration estimate in minutes; the distribution parameters are computed once and
    /// cached, so changing a duration after the first lookup does not refresh them.
    /// </summary>
    public class DurationUncertaintyInfo : DurationUncertaintyBase
    {
        /// <summary>
        /// The duration unit is minutes.
        /// </summary>
        public int MostLikelyDuration { get; set; }

        // Cached intermediate values used to avoid recomputing the distribution shape on every iteration.
        private bool _parametersCached;
        private double _alpha;
        private double _beta;
        private double _logBeta;
        private double _mean;
        private double _stdDev;

        /// <summary>
        /// Calculates a random duration value between <see cref="DurationUncertaintyBase.BestCaseDuration"/> and <see cref="DurationUncertaintyBase.WorstCaseDuration"/>.
        /// </summary>
        internal int GetRandomDuration(DistributionModeType distributionModel, Random random)
        {
            return GetRandomDuration(distributionModel, MostLikelyDuration, random);
        }

        /// <summary>
        /// Returns a duration at the desired cumulative probability (P50, P75, P80, P90, etc) for the
        /// configured <paramref name="distributionModel"/>. Uses the closed form inverse-CDF for Triangular,
        /// BetaPERT, Normal, and Uniform. <paramref name="probability"/> is expressed as 0-1 (0.9 = 90th percentile).
        /// </summary>
        public int GetDurationAtProbability(DistributionModeType distributionModel, double probability)
        {
            // Rejects the probability before any parameter work, so a bad value never leaves the
            // cache half built.
            SRA_Algorithms.ValidateProbability(probability);
            EnsureParameters();

            // Checked up front so an unsupported model throws even for a task whose best case
            // equals its worst case.
            if (distributionModel != DistributionModeType.Triangular && distributionModel != DistributionModeType.BetaPERT &&
                distributionModel != DistributionModeType.Normal && distributionModel != DistributionModeType.Uniform)
            {
                throw new ArgumentOutOfRangeException(nameof(distributionModel));
            }

            // Single value task, the analytic inverse is undefined when BestCase == WorstCase.
            if (BestCaseDuration == WorstCaseDuration) return BestCaseDuration;

            switch (distributionModel)
            {
                case DistributionModeType.Triangular:
                    return SRA_Algorithms.TriangularAtProbability(BestCaseDuration, MostLikelyDuration,
                        WorstCaseDuration, probability);
                case DistributionModeType.BetaPERT:
                    return SRA_Algorithms.BetaPertAtProbability(BestCaseDuration, WorstCaseDuration,
                        _alpha, _beta, _logBeta, probability);
                case DistributionModeType.Normal:
                    return SRA_Algorithms.NormalAtProbability(BestCaseDuration, WorstCaseDuration,
                        _mean, _stdDev, probability);
                case DistributionModeType.Uniform:
                    return SRA_Algorithms.UniformAtProbability(BestCaseDuration, WorstCaseDuration, probability);
            }

            throw new ArgumentOutOfRangeException(nameof(distributionModel));
        }

        private void EnsureParameters()
        {
            // Runs once per instance; later edits to the three durations are ignored by the cached
            // values.
            if (_parametersCached) return;

            SRA_Algorithms.ValidateInputs(BestCaseDuration, MostLikelyDuration, WorstCaseDuration);

            double range = (double)WorstCaseDuration - BestCaseDuration;
            // PERT weighted mean, e.g. 60, 120, 240 gives (60 + 480 + 240) / 6 = 130.
            _mean = (BestCaseDuration + 4.0 * MostLikelyDuration + WorstCaseDuration) / 6.0;
            // A range of 180 minutes gives a standard deviation of 30.
            _stdDev = range / 6.0;

            // When best equals worst the shape parameters stay at zero; only the early return in
            // GetDurationAtProbability keeps them from being used.
            if (range > 0.0)
            {
                // Shape parameters for the modified Beta-PERT distribution.
                _alpha = 1.0 + 4.0 * (((double)MostLikelyDuration - BestCaseDuration) / range);
                // For 60, 120, 240: alpha = 1 + 4 * 60/180 ≈ 2.33 and beta = 1 + 4 * 120/180 ≈
                // 3.67; alpha + beta is always 6.
                _beta = 1.0 + 4.0 * (((double)WorstCaseDuration - MostLikelyDuration) / range);
                _logBeta = SRA_Algorithms.LogBeta(_alpha, _beta);
            }

            _parametersCached = true;
        }

        /// <summary>
        /// Determines if the object has valid property usage for the <see cref="RiskAssessmentType"/>.
        /// </summary>
        /// <returns>Boolean indicating if the duration information has all of the required duration values.</returns>
        public override bool IsValid(RiskAssessmentType analysisType)
        {
            // Zero is treated as unset, so a zero-minute best or worst case never passes.
            if (BestCaseDuration == 0 || WorstCaseDuration == 0)
            {
                return false;
            }

            // A range is required for every analysis type; equal best and worst fail here.
            if (BestCaseDuration >= WorstCaseDuration)
            {
                return false;
            }

            // Only the schedule risk analysis needs a most likely value inside the range.
            if (analysisType == RiskAssessmentType.SRA)
            {
                if (MostLikelyDuration == 0)
                {
                    return false;
                }

                if (BestCaseDuration > MostLikelyDuration)
                {
                    return false;
                }

                if (WorstCaseDuration < MostLikelyDuration)
                {
                    return false;
                }

                // need an uncertainty defined
                if (BestCaseDuration == MostLikelyDuration && 
                    MostLikelyDuration == WorstCaseDuration)
                {
                    return false;
                }
            }

            return true;
        }
    }
}
