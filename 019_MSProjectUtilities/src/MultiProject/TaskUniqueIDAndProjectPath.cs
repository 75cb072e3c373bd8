/*
 * Pairs a task's unique ID with the file path of its project.
 */
namespace MSProjectUtilities.MultiProject
{
    public class TaskUniqueIDAndProjectPath
    {
        public int UniqueID { get; set; }
        public string ProjectPath { get; set; }
    }
}
