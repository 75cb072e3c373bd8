/*
 * Ties a path calculator and a path shower to one shared settings object, so a path computed for a
 * focus task is displayed with the same Settings it was calculated with.
 */
using Microsoft.Office.Interop.MSProject;

namespace TalteRo.DependencyAnalysis.DirectionalPath
{
	public class DirectionalPathController
	{
		private readonly DirectionalPathCalculator _calculator;
		private readonly DirectionalPathShower _shower;

		public DirectionalPathSettings Settings { get; private set; }

		public DirectionalPathController(DirectionalPathSettings settings, DirectionalPathCalculator calculator, DirectionalPathShower shower)
		{
			Settings = settings;
			_calculator = calculator;
			_shower = shower;
		}

		/// <summary>
		/// Settings is read at each call, so both this and ShowDirectionalPath see the object the
		/// constructor received.
		/// </summary>
		public MultiDirectionalPath GetDirectionalPath(Microsoft.Office.Interop.MSProject.Task focusPoint)
		{
			return _calculator.GetDirectionalPath(focusPoint, Settings);
		}

		public void ShowDirectionalPath(MultiDirectionalPath dp)
		{
			_shower.ShowDependencyPath(dp, Settings);
		}
	}
}
