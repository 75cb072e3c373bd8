namespace MSProjectUtilities.MultiProject
{
    /// <summary>
    /// MS Project subproject model
    /// </summary>
    public class MSPSubproject
    {
        /// <summary>
        /// Gets or sets value indicating the inserted project summary unique identifier.
        /// </summary>
        public int InsertedProjectSummaryUID { get; set; }

        /// <summary>
        /// Gets or sets the name of the subproject.
        /// </summary>
        public string SubprojectName { get; set; }

        /// <summary>
        /// Gets or sets the seed value.
        /// </summary>
        public int SeedValue { get; set; }
    }
}
