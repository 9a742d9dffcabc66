using System;
using System.Windows.Input;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
using Autodesk.Gis.Utility;
using Autodesk.Gis.ObjectModels.LayerDefinition;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.Commands
{
    /// <summary>
    /// UI command for adding a new line symbol to 
    /// a line or an area rule.
    /// </summary>
    class AddLineSymbolCommand : ICommand
    {
        #region ICommand Members

        /// <summary>
        /// This command can always be executed
        /// </summary>
        /// <param name="parameter"></param>
        /// <returns></returns>
        public bool CanExecute(object parameter)
        {
            // Always true, so the menu entry stays enabled for every rule type; the rule-type
            // check happens in Execute instead.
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
            // Anything that is not a composite rule view model is ignored silently rather than
            // throwing.
            if (null == rule) return;
            // only allow for line and area rule
            if (rule.IsLineRule == false && rule.IsAreaRule == false) return;

            //create a new default line symbol
            var symbolDef = DefaultSymbolizations.CreateLineSymbol();
            // The usage is attached before the instance is created, so the instance is built from
            // a definition that already carries line usage.
            DefaultSymbolizations.AddLineUsage(symbolDef);
            // The instance takes the rule's geometry context, which later decides between the line
            // and polygon border templates.
            SymbolInstance instance = DefaultSymbolizations.CreateInstance(symbolDef, rule.GeometryContextType);

            //follow the rule's size context
            instance.SizeContext = rule.SizeContext;

            // add this instance to the current selected rule
            rule.AddSymbol(instance);
        }

        #endregion
    }
}
