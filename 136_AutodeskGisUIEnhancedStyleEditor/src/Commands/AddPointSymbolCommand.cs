using System;
using System.Windows.Input;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
using Autodesk.Gis.Utility;
using Autodesk.Gis.ObjectModels.LayerDefinition;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.Commands
{
    /// <summary>
    /// UI command for adding a new point symbol to
    /// a point rule.
    /// </summary>
    class AddPointSymbolCommand : ICommand
    {
        #region ICommand Members

        /// <summary>
        /// This command can always be executed
        /// </summary>
        /// <param name="parameter"></param>
        /// <returns></returns>
        public bool CanExecute(object parameter)
        {
            // Always true; a non-point rule is rejected quietly inside Execute.
            return true;
        }

        /// <summary>
        /// Required, but has no meaning for this command
        /// </summary>
        public event EventHandler CanExecuteChanged;

        /// <summary>
        /// Executes the command
        /// </summary>
        /// <param name="parameter"></param>
        public void Execute(object parameter)
        {
            CompositeRuleViewModel rule = parameter as CompositeRuleViewModel;
            // A null or foreign parameter ends the command with no change.
            if (null == rule) return;
            // only allow for point rule
            if (rule.IsPointRule == false) return;

            //create a new default point symbol
            var symbolDef = DefaultSymbolizations.CreatePointSymbol();
            // Point usage must be on the definition before CreateInstance runs, because the
            // instance is derived from it.
            DefaultSymbolizations.AddPointUsage(symbolDef);
            // The rule's geometry context is passed so the new instance matches the rule it joins.
            SymbolInstance instance = DefaultSymbolizations.CreateInstance(symbolDef, rule.GeometryContextType);

            //follow the rule's size context
            instance.SizeContext = rule.SizeContext;

            // add this instance to the current selected rule
            rule.AddSymbol(instance);
        }

        #endregion
    }
}
