namespace MibeTra.Models
{
    /// <summary>
    /// A model for enterprise department data.
    /// </summary>
    public class EnterpriseDepartment
    {
        /// <summary>
        /// The Name of the department.
        /// </summary>
        public string Name { get; set; }
    }
}
