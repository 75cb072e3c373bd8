/*
 * Closed versions of the dictionary converter, one for each tracked collection: int keys for
 * assignments and changed field values, string keys for tasks and dependencies.
 */
using TalteRo.ChangeTracking.Assignments;

namespace TalteRo.ChangeTracking.JsonConversion
{
    /// <summary>
    /// Each sealed subclass gives a closed converter a short name that a [JsonConverter] attribute
    /// can reference, as ChangedFieldValues on both assignment classes does with this one.
    /// </summary>
    public sealed class ChangedAssignmentFieldValuesDictionaryConverter : ChangeTrackingDictionaryObjectJsonConverter<int, ChangedFieldValue<IEditablePrjAssignment>>
    {
    }

    public sealed class ChangedTaskFieldValuesDictionaryConverter : ChangeTrackingDictionaryObjectJsonConverter<int, ChangedFieldValue<Tasks.IEditablePrjTask>>
    {
    }

    /// <summary>
    /// String-keyed, so when reading arrays any key property value is turned into its text.
    /// </summary>
    public sealed class AddedDependencyDictionaryConverter : ChangeTrackingDictionaryObjectJsonConverter<string, AddedPrjDependency>
    {
    }

    public sealed class DeletedDependencyDictionaryConverter : ChangeTrackingDictionaryObjectJsonConverter<string, DeletedPrjDependency>
    {
    }

    public sealed class ChangedDependencyDictionaryConverter : ChangeTrackingDictionaryObjectJsonConverter<string, ChangedPrjDependency>
    {
    }

    /// <summary>
    /// Int-keyed, so array items whose key property is a string must parse as an int or reading
    /// fails.
    /// </summary>
    public sealed class AddedAssignmentDictionaryConverter : ChangeTrackingDictionaryObjectJsonConverter<int, Assignments.AddedPrjAssignment>
    {
    }

    public sealed class DeletedAssignmentDictionaryConverter : ChangeTrackingDictionaryObjectJsonConverter<int, Assignments.DeletedPrjAssignment>
    {
    }

    public sealed class ChangedAssignmentDictionaryConverter : ChangeTrackingDictionaryObjectJsonConverter<int, Assignments.ChangedPrjAssignment>
    {
    }

    public sealed class AddedTaskDictionaryConverter : ChangeTrackingDictionaryObjectJsonConverter<string, Tasks.AddedPrjTask>
    {
    }

    public sealed class DeletedTaskDictionaryConverter : ChangeTrackingDictionaryObjectJsonConverter<string, Tasks.DeletedPrjTask>
    {
    }

    public sealed class ChangedTaskDictionaryConverter : ChangeTrackingDictionaryObjectJsonConverter<string, Tasks.ChangedPrjTask>
    {
    }
}
