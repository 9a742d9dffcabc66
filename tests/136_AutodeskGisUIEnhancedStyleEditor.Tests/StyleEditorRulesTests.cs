using System;
using System.Linq;
using System.Windows.Input;
using System.Xml;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
using Xunit;

// The style editor's windows are WPF; these are the rules its view models apply to a layer's
// composite rule: symbol parameters and their overrides, lengths in the rule's unit, the symbol
// list's order, and the symbols its add commands make.
public class StyleEditorRulesTests
{
    const string PathSymbol =
        "<SimpleSymbolDefinition><Name>Sq</Name><Graphics><Path><Geometry>M -2,-2 L 2,-2 L 2,2 Z</Geometry>"
        + "<FillColor>%FILL%</FillColor><LineColor>0xFF000000</LineColor><LineWeight>%WEIGHT%</LineWeight>"
        + "<LineWeightScalable>true</LineWeightScalable></Path></Graphics>"
        + "<PointUsage><AngleControl>'FromAngle'</AngleControl><Angle>30</Angle></PointUsage>"
        + "<LineUsage><Repeat>10</Repeat></LineUsage>"
        + "<ParameterDefinition><Parameter><Identifier>FILL</Identifier><DefaultValue>0xFFFF0000</DefaultValue><DataType>FillColor</DataType></Parameter>"
        + "<Parameter><Identifier>WEIGHT</Identifier><DefaultValue>1</DefaultValue><DataType>LineWeight</DataType></Parameter></ParameterDefinition>"
        + "</SimpleSymbolDefinition>";

    static CompositeRuleViewModel Rule(string geometry, int count, string overrides = "")
    {
        string instances = string.Concat(Enumerable.Range(0, count).Select(i =>
            "<SymbolInstance>" + PathSymbol.Replace("<Name>Sq</Name>", "<Name>Sq" + i + "</Name>")
            + "<ParameterOverrides>" + overrides.Replace("Sq", "Sq" + i) + "</ParameterOverrides><ScaleX>2</ScaleX>"
            + "<GeometryContext>" + geometry + "</GeometryContext></SymbolInstance>"));
        XmlDocument doc = new XmlDocument();
        doc.LoadXml("<CompositeRule><CompositeSymbolization>" + instances + "</CompositeSymbolization></CompositeRule>");
        return new CompositeRuleViewModel(new CompositeRule(doc.DocumentElement), new EditorContext());
    }

    // A value the definition refers to by parameter reads the instance's override, else the
    // parameter's default; setting it writes the override. A literal is shown, not edited.
    [Fact]
    public void ParameterValuesReadAndWriteTheInstancesOverrides()
    {
        CompositeRuleViewModel rule = Rule("Point", 1);
        SymbolInstanceViewModel symbol = rule.SymbolInstances[0];

        Assert.Equal("1", symbol.LineWeight.ValueParameter);
        symbol.LineWeight.ValueParameter = "3";
        Override written = symbol.SymbolInstance.ParameterOverrides.Overrides.Single();
        Assert.Equal(new[] { "Sq0", "WEIGHT", "3" }, new[] { written.SymbolName, written.ParameterIdentifier, written.ParameterValue });
        Assert.Equal(DataType.LineWeight, symbol.ParameterOverrides.Single().DataType);
        Assert.Equal("Line weight", symbol.ParameterOverrides.Single().DisplayName);

        Assert.Equal("30", symbol.AngleParameter.ValueParameter);
        Assert.False(symbol.AngleParameter.IsEditable);
        symbol.AngleParameter.ValueParameter = "45";
        Assert.Equal("30", symbol.SimpleSymbolDefinition.PointUsage.Angle);
        Assert.Single(symbol.SymbolInstance.ParameterOverrides.Overrides);
    }

    // A usage value the definition holds as a literal is made a parameter on its first change
    // (its default the literal) and then overridden.
    [Fact]
    public void ForcedOverrideTurnsTheLiteralIntoAParameter()
    {
        SymbolInstanceViewModel symbol = Rule("LineString", 1).SymbolInstances[0];
        Assert.True(symbol.RepeatParameter.IsEditable);
        symbol.RepeatValue = "20";

        SimpleSymbolDefinition definition = symbol.SimpleSymbolDefinition;
        Assert.Equal("%LINEUSAGE_REPEAT%", definition.LineUsage.Repeat);
        Parameter parameter = definition.ParameterDefinition.Parameters.Cast<Parameter>().Single(p => p.Identifier == "LINEUSAGE_REPEAT");
        Assert.Equal("10", parameter.DefaultValue);
        Assert.Equal("20", symbol.SymbolInstance.ParameterOverrides.Overrides.Single().ParameterValue);
        Assert.Equal("20", symbol.RepeatValue);
    }

    // Lengths are kept in millimetres of the unscaled symbol and shown scaled in the rule's unit;
    // an offset of the instance itself is written to the instance.
    [Fact]
    public void LengthsAreShownAndSetInTheRulesUnitWithTheScale()
    {
        SymbolInstanceViewModel symbol = Rule("Point", 1, "<Override><SymbolName>Sq</SymbolName><ParameterIdentifier>WEIGHT</ParameterIdentifier><ParameterValue>10</ParameterValue></Override>").SymbolInstances[0];
        symbol.Unit = LengthUnit.Centimeter;

        Assert.Equal("2", symbol.LineWeight.ValueWithScaleAndUnit);
        symbol.LineWeight.ValueWithScaleAndUnit = "3";
        Assert.Equal("15", symbol.SymbolInstance.ParameterOverrides.Overrides.Single().ParameterValue);

        symbol.InsertionOffsetXParameter.ValueWithScaleAndUnit = "1.5";
        Assert.Equal("15", symbol.SymbolInstance.InsertionOffsetX);
        symbol.LineWeight.ScaleStringValue = "Width";
        symbol.LineWeight.ValueWithScaleAndUnit = "3";
        Assert.Equal("(30) / (Width)", symbol.SymbolInstance.ParameterOverrides.Overrides.Single().ParameterValue);
        symbol.LineWeight.ValueWithScaleAndUnit = "Width * 2";
        Assert.NotEqual("15", symbol.SymbolInstance.ParameterOverrides.Overrides.Single().ParameterValue);
        Assert.True(symbol.LineWeight.IsExpression);
    }

    // The list's commands move the selected symbol within the symbols and store the rule's
    // instances in drawing order; removing the last one tells the rule's owner.
    [Fact]
    public void CommandsReorderAndRemoveTheRulesSymbols()
    {
        CompositeRuleViewModel rule = Rule("Point", 3);
        Func<string> stored = () => string.Join(",", rule.CompositeRule.CompositeSymbolization.SymbolInstances.Select(s => s.SimpleSymbolDefinition.Name));
        Assert.Equal("Sq2,Sq1,Sq0", string.Join(",", rule.Symbols.Select(s => s.SimpleSymbolDefinition.Name)));

        SymbolInstanceViewModel first = rule.Symbols.First();
        Assert.False(rule.MoveFrontCommand.CanExecute(first));
        rule.MoveBackCommand.Execute(first);
        Assert.Equal("Sq1,Sq2,Sq0", string.Join(",", rule.Symbols.Select(s => s.SimpleSymbolDefinition.Name)));
        Assert.Equal("Sq0,Sq2,Sq1", stored());
        Assert.Same(first, rule.SelectedInstance);
        rule.MoveFrontCommand.Execute(first);
        Assert.Equal("Sq0,Sq1,Sq2", stored());

        int removedAll = 0;
        rule.RemoveAllSymbolEvent += (s, e) => removedAll++;
        foreach (SymbolInstanceViewModel symbol in rule.Symbols.ToList())
            rule.RemoveSymbolCommand.Execute(symbol);
        Assert.Empty(rule.CompositeRule.CompositeSymbolization.SymbolInstances);
        Assert.Equal(1, removedAll);
    }

    // The editor's add-point-symbol command adds a standard point symbol to a point rule,
    // overriding each of its parameters with the default, and selects it.
    [Fact]
    public void AddPointSymbolCommandAddsAStandardSymbolWithItsOverrides()
    {
        CompositeRuleViewModel rule = Rule("Point", 1);
        ICommand add = (ICommand)Activator.CreateInstance(typeof(CompositeRuleViewModel).Assembly
            .GetType("Autodesk.Gis.UI.EnhancedStyleEditor.Commands.AddPointSymbolCommand"), true);
        add.Execute(rule);

        SymbolInstance added = rule.CompositeRule.CompositeSymbolization.SymbolInstances.First();
        Assert.Equal(GeometryContextType.Point, added.GeometryContext);
        Assert.NotNull(added.SimpleSymbolDefinition.PointUsage);
        Assert.Equal(new[] { "FILLCOLOR", "LINECOLOR", "LINEWEIGHT" },
            added.ParameterOverrides.Overrides.Select(o => o.ParameterIdentifier).OrderBy(s => s));
        Assert.Same(added, rule.SelectedInstance.SymbolInstance);
        Assert.Equal("0xFFFFFFFF", rule.SelectedInstance.FillColor.Value);
    }

    // The add-text-label command adds a rich text label to a line rule: drawn last along the line,
    // turning with it, its content, alignments and rotation overridable, stored after the symbols.
    [Fact]
    public void AddTextLabelCommandAddsALabelAlongTheLine()
    {
        CompositeRuleViewModel rule = Rule("LineString", 1);
        ICommand add = (ICommand)Activator.CreateInstance(typeof(CompositeRuleViewModel).Assembly
            .GetType("Autodesk.Gis.UI.EnhancedStyleEditor.Commands.AddTextLabelCommand"), true);
        add.Execute(rule);

        SymbolInstance label = rule.CompositeRule.CompositeSymbolization.SymbolInstances.Last();
        Assert.Equal(new[] { "true", "'PathLabels'" }, new[] { label.DrawLast, label.PositioningAlgorithm });
        Assert.Equal("%ROTATION%", label.SimpleSymbolDefinition.LineUsage.Angle);
        string[] overridden = label.ParameterOverrides.Overrides.Select(o => o.ParameterIdentifier).ToArray();
        Assert.Contains("CONTENT", overridden);
        Assert.Contains("ROTATION", overridden);
        Assert.Contains("HORIZONTALALIGNMENT", overridden);
        Assert.True(rule.SelectedInstance.IsTextLabel);
        Assert.Single(rule.Labels);
        Assert.Single(rule.Symbols);
    }
}
