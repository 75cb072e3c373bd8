/*
 * Progress-state contract: a value against a maximum, a message, and increments with a default
 * step of one.
 */
namespace CyraVik.Common.ProgressIndication
{
	public interface IProgressKeeper
	{
		#region Properties

		int Max { get; set; }

		string Message { get; set; }

		int Value { get; set; }

		#endregion Properties

		#region Methods

		void SetMessage(string message);

		void IncrementProgressValue(int increment = 1, string message = "");

		#endregion Methods
	}
}
