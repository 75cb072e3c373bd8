/*
 * Holds the private state of DirectionalPathViewModel: two strings, a display flag and a
 * DirectionalPathController reference.
 */
using TalteRo.DependencyAnalysis.DirectionalPath;

namespace MibeTra.ViewModels.DirectionalPath
{
    public partial class DirectionalPathViewModel
    {
        private string _analyzeButtonIconName;
        private DirectionalPathController _dpController;
        private string _selectedActivityName;
        private bool _showSnakeButtonBorder;
    }
}
