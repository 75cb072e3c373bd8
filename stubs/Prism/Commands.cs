// Stands in for Prism (Prism.Core): DelegateCommand, DelegateCommand<T> and property observation.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Reflection;
using System.Windows.Input;

namespace Prism.Commands
{
    /// <summary>
    /// Commands run delegates and raise CanExecuteChanged, including when any link of an observed
    /// property chain changes. Unlike Prism, the event fires on the calling thread instead of the
    /// captured synchronization context, observing one property twice is not rejected, and
    /// DelegateCommand&lt;T&gt; allows a value-type T.
    /// </summary>
    public abstract class DelegateCommandBase : ICommand
    {
        public event EventHandler CanExecuteChanged;

        public void RaiseCanExecuteChanged() => CanExecuteChanged?.Invoke(this, EventArgs.Empty);

        bool ICommand.CanExecute(object parameter) => CanExecute(parameter);

        void ICommand.Execute(object parameter) => Execute(parameter);

        protected abstract bool CanExecute(object parameter);

        protected abstract void Execute(object parameter);

        // Watches each step of the member chain (e.g. () => Settings.Name) and re-raises CanExecuteChanged on change.
        protected void ObservesPropertyInternal(LambdaExpression expression)
        {
            var names = new List<string>();
            var e = expression.Body;
            while (e is MemberExpression m) { names.Insert(0, m.Member.Name); e = m.Expression; }
            if (!(e is ConstantExpression c)) throw new NotSupportedException("Only properties of an object can be observed.");
            Observe(c.Value, names, 0);
        }

        Action Observe(object owner, List<string> names, int i)
        {
            if (owner == null || i >= names.Count) return () => { };
            Action unhookChild = Observe(Read(owner, names[i]), names, i + 1);
            PropertyChangedEventHandler h = (s, a) =>
            {
                if (!string.IsNullOrEmpty(a.PropertyName) && a.PropertyName != names[i]) return;
                unhookChild();
                unhookChild = Observe(Read(owner, names[i]), names, i + 1);
                RaiseCanExecuteChanged();
            };
            var npc = owner as INotifyPropertyChanged;
            // An owner without INotifyPropertyChanged is read but not watched here, unlike Prism,
            // which throws InvalidOperationException for it.
            if (npc != null) npc.PropertyChanged += h;
            return () => { unhookChild(); if (npc != null) npc.PropertyChanged -= h; };
        }

        static object Read(object owner, string name)
        {
            const BindingFlags all = BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic;
            var t = owner.GetType();
            var p = t.GetProperty(name, all);
            return p != null ? p.GetValue(owner) : t.GetField(name, all)?.GetValue(owner);
        }
    }

    public class DelegateCommand : DelegateCommandBase
    {
        readonly Action _execute;
        readonly Func<bool> _canExecute;

        public DelegateCommand(Action executeMethod) : this(executeMethod, () => true) { }

        public DelegateCommand(Action executeMethod, Func<bool> canExecuteMethod)
        {
            _execute = executeMethod ?? throw new ArgumentNullException(nameof(executeMethod));
            _canExecute = canExecuteMethod ?? throw new ArgumentNullException(nameof(canExecuteMethod));
        }

        protected override bool CanExecute(object parameter) => _canExecute();

        protected override void Execute(object parameter) => _execute();

        public DelegateCommand ObservesProperty<T>(Expression<Func<T>> propertyExpression)
        {
            ObservesPropertyInternal(propertyExpression);
            return this;
        }
    }

    public class DelegateCommand<T> : DelegateCommandBase
    {
        readonly Action<T> _execute;
        readonly Func<T, bool> _canExecute;

        public DelegateCommand(Action<T> executeMethod) : this(executeMethod, o => true) { }

        public DelegateCommand(Action<T> executeMethod, Func<T, bool> canExecuteMethod)
        {
            _execute = executeMethod ?? throw new ArgumentNullException(nameof(executeMethod));
            _canExecute = canExecuteMethod ?? throw new ArgumentNullException(nameof(canExecuteMethod));
        }

        protected override bool CanExecute(object parameter) => _canExecute((T)parameter);

        protected override void Execute(object parameter) => _execute((T)parameter);

        public DelegateCommand<T> ObservesProperty<TType>(Expression<Func<TType>> propertyExpression)
        {
            ObservesPropertyInternal(propertyExpression);
            return this;
        }
    }
}
