using System;
using System.Windows.Input;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
using Autodesk.Gis.Utility;
using Autodesk.Gis.ObjectModels.LayerDefinition;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.Commands
{
    /// <summary>
    /// UI command for adding a new area symbol to
    /// an area rule.
    /// </summary>
    class AddAreaSymbolCommand : ICommand
    {
        #region ICommand Members

        /// <summary>
        /// This command can always be executed
        /// </summary>
        /// <param name="parameter"></param>
        /// <returns></returns>
        public bool CanExecute(object parameter)
        {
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
            if (null == rule) return;
            // only allow for area rule
            if (rule.IsAreaRule == false) return;

            //create a new default area symbol
            var symbolDef = DefaultSymbolizations.CreateAreaSymbol();
            DefaultSymbolizations.AddAreaUsage(symbolDef);
            SymbolInstance instance = DefaultSymbolizations.CreateInstance(symbolDef, rule.GeometryContextType);

            //follow the rule's size context
            instance.SizeContext = rule.SizeContext;

            // add this instance to the current selected rule
            rule.AddSymbol(instance);
        }

        #endregion
    }
}
