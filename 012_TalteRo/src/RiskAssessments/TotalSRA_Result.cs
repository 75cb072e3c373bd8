/*
 * Holds the outcome of a finished simulation for data binding. BuildResult is the only way in: its
 * private constructor converts each key event activity into a KeyEventSRAResult, passing along the
 * iteration count and the risks-and-opportunities flag. It then keeps those results with the
 * iteration count and run time. A message-only exception type sits alongside.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System;
using Prism.Mvvm;

namespace TalteRo.RiskAssessments {
	/// <summary>
	/// This class contains all the iterations and descriptive statistics from completing a simulation.
	/// </summary>
	public class TotalSRA_Result : BindableBase {

		private ObservableCollection<KeyEventSRAResult> _keyEvents = new ObservableCollection<KeyEventSRAResult>();
		public ObservableCollection<KeyEventSRAResult> KeyEvents {
			get { return _keyEvents; }
			set { SetProperty(ref _keyEvents, value); }
		}

		public int Iterations { get; }
		public long RunTime { get; }

		private TotalSRA_Result(IEnumerable<KeyEventActivity> keyEvents, int iterations, bool includesRisksAndOpps, long runTime) {
			Iterations = iterations;
			RunTime = runTime;
			foreach (var keyEvent in keyEvents) {
				// Conversion follows input order, so KeyEvents keeps the caller's ordering; an
				// empty sequence leaves the collection empty.
				var result = KeyEventSRAResult.FromKeyEvent(keyEvent, iterations, includesRisksAndOpps);
				KeyEvents.Add(result);
			}
		}
		
		public static TotalSRA_Result BuildResult(IEnumerable<KeyEventActivity> keyEvents, int iterations, bool includesRisksAndOpps, long runTime) => new TotalSRA_Result(keyEvents, iterations, includesRisksAndOpps, runTime); 
	}

	public class RiskAnalysisNetworkException : Exception {
		public RiskAnalysisNetworkException(string message) : base(message) {}
	}
}
