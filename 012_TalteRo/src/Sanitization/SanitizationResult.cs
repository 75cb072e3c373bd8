/*
 * Three-level outcome of sanitization, with values running from Success (0) to Failure (2).
 */
namespace TalteRo.Sanitization
{
    public enum SanitizationResult
    {
        Success,
        Warning,
        Failure
    }
}
