using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Input;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.Command
{
    /// <summary>
    /// Base of the commands over a rule's symbol list; the rule raises CanExecuteChanged whenever
    /// its list changes.
    /// </summary>
    public abstract class RuleCommand : ICommand
    {
        protected CompositeRuleViewModel _rule;

        protected RuleCommand(CompositeRuleViewModel rule)
        {
            _rule = rule;
        }

        public event EventHandler CanExecuteChanged;

        public void RaiseCanExecuteChangedEvent()
        {
            if (CanExecuteChanged != null)
                CanExecuteChanged(this, EventArgs.Empty);
        }

        public abstract bool CanExecute(object parameter);

        public abstract void Execute(object parameter);

        /// <summary>
        /// The instance the command works on: the one passed, else the rule's selected one.
        /// </summary>
        protected SymbolInstanceViewModel Target(object parameter)
        {
            return parameter as SymbolInstanceViewModel ?? _rule.SelectedInstance;
        }

        /// <summary>
        /// The list the instance is ordered in: labels among labels, symbols among symbols.
        /// </summary>
        protected SymbolInstanceFilterCollection ViewOf(SymbolInstanceViewModel instance)
        {
            if (instance.IsLabel)
                return _rule.Labels;
            return _rule.Symbols;
        }
    }

    /// <summary>Makes the instance passed the rule's selected one.</summary>
    public class SelectionChangedCommand : RuleCommand
    {
        public SelectionChangedCommand(CompositeRuleViewModel rule) : base(rule) { }

        public override bool CanExecute(object parameter) { return true; }

        public override void Execute(object parameter)
        {
            _rule.SelectedInstance = parameter as SymbolInstanceViewModel;
            // What the other commands can do depends on the selection.
            ((RuleCommand)_rule.RemoveSymbolCommand).RaiseCanExecuteChangedEvent();
            ((RuleCommand)_rule.MoveFrontCommand).RaiseCanExecuteChangedEvent();
            ((RuleCommand)_rule.MoveBackCommand).RaiseCanExecuteChangedEvent();
        }
    }

    /// <summary>Removes the instance from the rule; removing the last one tells the rule's owner.</summary>
    public class RemoveSymbolCommand : RuleCommand
    {
        public RemoveSymbolCommand(CompositeRuleViewModel rule) : base(rule) { }

        public override bool CanExecute(object parameter)
        {
            return Target(parameter) != null;
        }

        public override void Execute(object parameter)
        {
            SymbolInstanceViewModel instance = Target(parameter);
            if (instance == null)
                return;
            _rule.RemoveSymbol(instance);
            if (_rule.SymbolInstances.Count == 0)
                _rule.RaiseRemoveAllSymbolEvent();
        }
    }

    /// <summary>
    /// Moves the instance one place to the front of its list (drawn later, over the others).
    /// </summary>
    public class MoveFrontCommand : RuleCommand
    {
        public MoveFrontCommand(CompositeRuleViewModel rule) : base(rule) { }

        public override bool CanExecute(object parameter)
        {
            SymbolInstanceViewModel instance = Target(parameter);
            return instance != null && ViewOf(instance).IndexOfEx(instance) > 0;
        }

        public override void Execute(object parameter)
        {
            if (!CanExecute(parameter))
                return;
            SymbolInstanceViewModel instance = Target(parameter);
            SymbolInstanceFilterCollection view = ViewOf(instance);
            SymbolInstanceViewModel before = view.ElementAt(view.IndexOfEx(instance) - 1);
            view.Remove(instance);
            view.Add(instance, before);
            _rule.SelectionChangedCommand.Execute(instance);
        }
    }

    /// <summary>
    /// Moves the instance one place to the back of its list (drawn earlier, under the others).
    /// </summary>
    public class MoveBackCommand : RuleCommand
    {
        public MoveBackCommand(CompositeRuleViewModel rule) : base(rule) { }

        public override bool CanExecute(object parameter)
        {
            SymbolInstanceViewModel instance = Target(parameter);
            if (instance == null)
                return false;
            SymbolInstanceFilterCollection view = ViewOf(instance);
            int index = view.IndexOfEx(instance);
            return index >= 0 && index < view.Count - 1;
        }

        public override void Execute(object parameter)
        {
            if (!CanExecute(parameter))
                return;
            SymbolInstanceViewModel instance = Target(parameter);
            SymbolInstanceFilterCollection view = ViewOf(instance);
            int index = view.IndexOfEx(instance);
            SymbolInstanceViewModel before = index + 2 < view.Count ? view.ElementAt(index + 2) : null;
            view.Remove(instance);
            view.Add(instance, before);
            _rule.SelectionChangedCommand.Execute(instance);
        }
    }
}
