/*
 * Creates a default rich-text label for the composite rule passed as the command parameter and
 * adds it to that rule's view model. Any parameter that is not a CompositeRuleViewModel is
 * ignored. The symbol definition is built in steps: label usage for the rule's geometry context,
 * line rotation for line strings, then the two alignment parameters. Only after that is it wrapped
 * in a label instance for the same geometry context.
 */
namespace Autodesk.Gis.UI.EnhancedStyleEditor.Commands
{
    using Autodesk.Gis.ObjectModels.SymbolDefinition;
    using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
    using Autodesk.Gis.Utility;
    using global::System;
    using global::System.Windows.Input;

    class AddTextLabelCommand : ICommand
    {
        public bool CanExecute(object parameter)
        {
            return true;
        }

        public event EventHandler CanExecuteChanged;

        public void Execute(object parameter)
        {
            CompositeRuleViewModel vm = parameter as CompositeRuleViewModel;
            if (vm == null)
                return;

            SimpleSymbolDefinition symDef = DefaultSymbolizations.CreateRichTextSymbol();
            DefaultSymbolizations.AddUsageForLabels(symDef, vm.GeometryContextType, true);

            // For line strings, the label angle is bound to a ROTATION parameter whose default is
            // 0.0, so an unset rotation draws the text unrotated.
            if (vm.GeometryContextType == Autodesk.Gis.ObjectModels.LayerDefinition.GeometryContextType.LineString)
            {
                //Line label placement should be added to the text binding
                symDef.LineUsage.AngleControl = "'FromAngle'";
                symDef.LineUsage.Angle = "%ROTATION%";
                symDef.ParameterDefinition.Parameters.Add(
                   DefaultSymbolizations.CreateParameter("LineUsage", "ROTATION", DataType.Double, "0.0"));
            }

            DefaultSymbolizations.AddHorizontalAlignmentParameter(symDef);
            DefaultSymbolizations.AddVerticalAlignmentParameter(symDef);

            Autodesk.Gis.ObjectModels.LayerDefinition.SymbolInstance inst =
                DefaultSymbolizations.CreateLabelInstance(symDef, vm.GeometryContextType);

            // The instance takes the rule's size context before AddLabel receives it.
            inst.SizeContext = vm.SizeContext;
            vm.AddLabel(inst);
        }
    }
}
