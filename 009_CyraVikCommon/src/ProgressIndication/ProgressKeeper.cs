using Prism.Events;

namespace CyraVik.Common.ProgressIndication
{
    public class PassProgressBarMax : PubSubEvent<int> { }

    public class PassProgressBarValue : PubSubEvent<int> { }

    public class PassProgressBarMessage : PubSubEvent<string> { }

    /// <summary>
    /// Keeps the progress of a long run and passes every change to the views' progress bars through the event aggregator.
    /// </summary>
    public class ProgressKeeper : IProgressKeeper
    {
        private readonly IEventAggregator _eventAggregator;
        private int _max, _value;
        private string _message;

        public ProgressKeeper(IEventAggregator eventAggregator) => _eventAggregator = eventAggregator;

        public int Max { get => _max; set { _max = value; _eventAggregator.GetEvent<PassProgressBarMax>().Publish(value); } }

        public int Value { get => _value; set { _value = value; _eventAggregator.GetEvent<PassProgressBarValue>().Publish(value); } }

        public string Message { get => _message; set { _message = value; _eventAggregator.GetEvent<PassProgressBarMessage>().Publish(value); } }

        public void SetMessage(string message) => Message = message;

        public void IncrementProgressValue(int increment = 1, string message = "")
        {
            Value += increment;
            if (!string.IsNullOrEmpty(message)) Message = message;
        }
    }
}
