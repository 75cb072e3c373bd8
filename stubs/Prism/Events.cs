// Stands in for Prism (Prism.Core): the event aggregator with PubSubEvent / PubSubEvent<T>, delivered on the publisher's thread.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Prism.Events
{
    /// <summary>
    /// Prism also has UIThread and BackgroundThread.
    /// </summary>
    public enum ThreadOption { PublisherThread }

    public interface IEventAggregator
    {
        TEventType GetEvent<TEventType>() where TEventType : EventBase, new();
    }

    public class EventAggregator : IEventAggregator
    {
        readonly Dictionary<Type, EventBase> _events = new Dictionary<Type, EventBase>();

        public TEventType GetEvent<TEventType>() where TEventType : EventBase, new()
        {
            lock (_events)
            {
                if (!_events.TryGetValue(typeof(TEventType), out var e)) _events[typeof(TEventType)] = e = new TEventType();
                return (TEventType)e;
            }
        }
    }

    public abstract class EventBase
    {
        readonly List<Delegate> _subscriptions = new List<Delegate>();

        protected void Add(Delegate action)
        {
            if (action == null) throw new ArgumentNullException(nameof(action));
            lock (_subscriptions) _subscriptions.Add(action);
        }

        protected void Remove(Delegate action)
        {
            lock (_subscriptions) { int i = _subscriptions.IndexOf(action); if (i >= 0) _subscriptions.RemoveAt(i); }
        }

        protected Delegate[] Snapshot() { lock (_subscriptions) return _subscriptions.ToArray(); }
    }

    public class PubSubEvent : EventBase
    {
        public void Subscribe(Action action) => Add(action);

        public void Unsubscribe(Action subscriber) => Remove(subscriber);

        public void Publish() { foreach (Action a in Snapshot()) a(); }
    }

    public class PubSubEvent<TPayload> : EventBase
    {
        public void Subscribe(Action<TPayload> action) => Add(action);

        /// <summary>
        /// threadOption and keepSubscriberReferenceAlive are ignored, and the subscriber is held
        /// strongly; Prism returns a SubscriptionToken and by default keeps only a weak reference.
        /// </summary>
        public void Subscribe(Action<TPayload> action, ThreadOption threadOption, bool keepSubscriberReferenceAlive) => Add(action);

        public void Unsubscribe(Action<TPayload> subscriber) => Remove(subscriber);

        public void Publish(TPayload payload) { foreach (Action<TPayload> a in Snapshot()) a(payload); }
    }
}
