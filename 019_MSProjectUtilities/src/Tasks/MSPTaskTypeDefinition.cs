/*
 * Describes a rule that marks a Microsoft Project task as a given task type by testing one of its
 * fields against a string condition and value. Only Field, Condition and Value go into JSON; the
 * type name, field options and IsDefined are left out. IsTaskType returns false for a null task or
 * an incomplete rule.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.MultiProject;
using Newtonsoft.Json;
using Prism.Mvvm;
using CyraVik.Common.TextServices;

namespace MSProjectUtilities.Tasks
{
    public class MSPTaskTypeDefinition : BindableBase, IMSPTaskTypeDefinition
    {
        private string taskType;
        private PjField field;
        private StringEvaluationCondition condition;
        private string val;

        public MSPTaskTypeDefinition()
        {
            FieldOptions = new PjField[0];
        }

        [JsonIgnore]
        public string TaskType { get => taskType; set => SetProperty(ref taskType, value); }
        public PjField Field { get => field; set => SetProperty(ref field, value); }

        [JsonIgnore]
        public PjField[] FieldOptions { get; set; }

        public StringEvaluationCondition Condition { get => condition; set => SetProperty(ref condition, value); }
        public string Value { get => val; set => SetProperty(ref val, value); }

        [JsonIgnore]
        public bool IsDefined => GetIsDefined();

        private bool GetIsDefined()
        {
            // A Field left at the enum's default value counts as unset, just like a blank type
            // name or value.
            if(string.IsNullOrWhiteSpace(TaskType) || string.IsNullOrWhiteSpace(Value) || Field == default(PjField))
            {
                return false;
            }

            return true;
        }

        public bool IsTaskType(Task t)
        {
            if(t == null || !IsDefined)
            {
                return false;
            }

            // The task's text for the chosen field is tested with the condition, for example
            // whether it contains or equals Value.
            return t.GetField(Field).EvaluateCondition(Condition, Value);
        }
    }
}
