/*
 * Gathers one KeyEventSensitivityResult per key event activity into an observable collection,
 * together with the run time. BuildResults converts the activities through the private
 * constructor. The public constructor sets only the run time and leaves KeyEventResults empty.
 */
using Prism.Mvvm;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace TalteRo.RiskAssessments {
	/// <summary>
	/// Simple class that aggregates the key event sensitivity results and holds the run time.
	/// </summary>
	public class TotalSensitivityResult : BindableBase {
		private ObservableCollection<KeyEventSensitivityResult> _keyEventResults = new ObservableCollection<KeyEventSensitivityResult>();
		public ObservableCollection<KeyEventSensitivityResult> KeyEventResults {
			get { return _keyEventResults; }
			// Assigning a new collection raises a property change through SetProperty, while adds
			// to the existing one notify through the collection itself.
			set { SetProperty(ref _keyEventResults, value); }
		}
		public long RunTime { get; }
		
		public TotalSensitivityResult(long runTime) {
			RunTime = runTime;
		}
		
		private TotalSensitivityResult(IEnumerable<KeyEventActivity> keyEvents, long runTime) {
			RunTime = runTime;
			foreach (var keyEvent in keyEvents) {
				var result = new KeyEventSensitivityResult(keyEvent);
				KeyEventResults.Add(result);
			}
		}

		public static TotalSensitivityResult BuildResults(IEnumerable<KeyEventActivity> keyEvents, long runTime) => new TotalSensitivityResult(keyEvents, runTime);
	}
}
