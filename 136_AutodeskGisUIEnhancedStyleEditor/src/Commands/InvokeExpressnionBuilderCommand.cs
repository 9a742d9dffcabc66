/*
 * Opens a modal expression editor on a parameter override's value and writes the edited expression
 * back only when the dialog closes with OK. Any other dialog result leaves Value unchanged. A
 * parameter that is not a ParameterOverrideViewModel is ignored. Before the dialog is shown, the
 * evaluator's expected result type is set from the override's data type by DataType, and the
 * editor is disposed once the dialog closes.
 */
namespace Autodesk.Gis.UI.EnhancedStyleEditor.Commands
{
    using Autodesk.Gis.ObjectModels.SymbolDefinition;
    using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
    using Autodesk.Gis.UI.ExpressionEditor;
    using global::System;
    using global::System.Windows.Forms;
    using global::System.Windows.Input;

    /// <summary>
    /// A command for the StyleEditor to invoke an instance of the ExpressionEditor
    /// </summary>
    class InvokeExpressnionBuilderCommand : ICommand
    {
        /// <summary>
        /// Checks whether the command can execute.  ExpressionEditor format strings can
        /// be anything, so always returns true
        /// </summary>
        public bool CanExecute(object parameter)
        {
            return true;
        }

        public event EventHandler CanExecuteChanged;

        /// <summary>
        /// Execute the InvokeExpressionEditorCommand
        /// </summary>
        public void Execute(object parameter)
        {
            ParameterOverrideViewModel ov = parameter as ParameterOverrideViewModel;
            if (ov == null)
                return;

            ExpressionEditorUI expr = new ExpressionEditorUI(
                                ov.StyleEditorContext.ExpressionEditorContext,
                                ov.Value);

            expr.EvaluatorContext.ExpectedResultType = DataType(ov);

            if (expr.ShowDialog() == DialogResult.OK)
            {
                ov.Value = expr.ExpressionValue;
            }

            expr.Dispose();
        }

        private ExpectedResultType DataType(ParameterOverrideViewModel ov)
        {
            // String, DateTime and Blob overrides accept any result type. Every other data type
            // falls through to Numeric; for example, a Double override makes the editor expect a
            // numeric result.
            switch (ov.DataType)
            {
                case Autodesk.Gis.ObjectModels.SymbolDefinition.DataType.String:
                case Autodesk.Gis.ObjectModels.SymbolDefinition.DataType.DateTime:
                case Autodesk.Gis.ObjectModels.SymbolDefinition.DataType.Blob:
                    return ExpectedResultType.Any;
            }

            return ExpectedResultType.Numeric;
        }
    }

}
