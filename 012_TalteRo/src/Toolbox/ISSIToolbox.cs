/*
 * Editing helpers for the schedule: go to a unique ID, trim, proper-case, add a prefix or suffix,
 * replace text, merge selected tasks, and remove redundant logic for the given tasks.
 */
using Microsoft.Office.Interop.MSProject;
using System.Collections.Generic;

namespace TalteRo.Toolbox
{
    public interface ISSIToolbox
    {
        void GotoUniqueID();
        void TrimText();
        void MakeTextProperCase();
        void AddCommonPrefix(string prefix);
        string GetPrefixText();
        string GetSuffixText();
        void AddCommonSuffix(string suffix);
        void ReplaceText(string oldText, string newText);

        /// <summary>
        /// Task here is Microsoft Project's task type, not a threading task, because only the
        /// interop namespace is imported.
        /// </summary>
        Task MergeSelectedTasks();

        List<RemovedRededundantDependencyModel> RemoveRedundantLogic(Project prj, Task[] tList);
    }
}
