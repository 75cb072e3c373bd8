namespace CyraVik.Common.Updates
{
    public class VSTOInstallationResult
    {
        /// <summary>Did the installation succeed?</summary>
        public bool Success { get; set; }
        /// <summary>A message describing the result that is suitable to present to users.</summary>
        public string Message { get; set; }
    }
}
