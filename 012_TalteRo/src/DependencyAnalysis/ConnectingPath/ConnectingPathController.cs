/*
 * Connects the path calculator and the path display through one shared settings object: callers
 * get a path with GetConnectingPath2, then pass it to ShowConnectingPath. Both calls read the same
 * Settings instance, so edits made to it between the calls change how the path is shown.
 */
using Microsoft.Office.Interop.MSProject;

namespace TalteRo.DependencyAnalysis.ConnectingPath
{
    public class ConnectingPathController
    {
        private readonly ConnectingPathCalculator _calculator;
        private readonly ConnectingPathShower _shower;
        public ConnectingPathSettings Settings { get; }

        public ConnectingPathController(ConnectingPathCalculator calculator, ConnectingPathShower shower, ConnectingPathSettings settings)
        {
            _calculator = calculator;
            _shower = shower;
            Settings = settings;
        }

        public ConnectingPath GetConnectingPath2(Project prj, Task t1, Task t2)
        {
            return _calculator.GetConnectingPath(prj, t1, t2, Settings);
        }

        public void ShowConnectingPath(ConnectingPath cp)
        {
            _shower.ShowDependencyPath(cp, Settings);
        }
    }
}
