using System;

namespace TalteRo.RiskAssessments
{
    /// <summary>
    /// One shared standard normal draw per iteration, so every task reading this group sees the
    /// same value within that iteration.
    /// </summary>
    internal sealed class CorrelationGroup
    {
        internal double StandardNormalValue { get; private set; }

        /// <summary>
        /// Sets the <see cref="StandardNormalValue"/> to a random new value.
        /// </summary>
        internal void BeginIteration(Random random)
        {
            StandardNormalValue = SRA_Algorithms.NextStandardNormal(random);
        }
    }
}
