/*
 * Checks when one BindingRulesAttribute can bind to another through CanBindTo, whose second
 * argument is the value being bound. The types must match, and the target's category must be the
 * same or AnyCategory. A string rule can still bind to a List<string> rule when the passed list
 * holds a non-null element.
 */
using System.Collections.Generic;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Xunit;

public class BindingRulesTests
{
    [Fact]
    public void ARuleBindsToACompatibleTypeOfTheSameOrTheAnyCategory()
    {
        // The form 066's activities write: the category given in an array.
        BindingRulesAttribute group = new BindingRulesAttribute(typeof(string), new string[] { BindingCategory.Group });

        Assert.True(group.CanBindTo(new BindingRulesAttribute(typeof(string), BindingCategory.Group), null));
        // Categories that differ fail even when the types match.
        Assert.False(group.CanBindTo(new BindingRulesAttribute(typeof(string), BindingCategory.RootGroup), null));
        // A target in AnyCategory matches any category.
        Assert.True(group.CanBindTo(new BindingRulesAttribute(typeof(string), BindingCategory.AnyCategory), null));
        // The same category with a different type fails.
        Assert.False(group.CanBindTo(new BindingRulesAttribute(typeof(int), BindingCategory.Group), null));
        // A null category on the target never matches.
        Assert.False(group.CanBindTo(new BindingRulesAttribute(typeof(string), (string)null), null));

        // A collection holding a value of the rule's type binds across types.
        BindingRulesAttribute ids = new BindingRulesAttribute(typeof(List<string>), BindingCategory.ConnectionId);
        // The mismatched types bind only because the passed value holds a string.
        Assert.True(new BindingRulesAttribute(typeof(string), new string[] { BindingCategory.ConnectionId }, false)
            .CanBindTo(ids, new List<string> { "SDF_1" }));
        // An empty list offers no element, so the cross-type bind fails.
        Assert.False(new BindingRulesAttribute(typeof(string), BindingCategory.ConnectionId).CanBindTo(ids, new List<string>()));
        // An empty entry is passed over.
        BindingRulesAttribute connection = new BindingRulesAttribute(typeof(string), BindingCategory.ConnectionId);
        Assert.True(connection.CanBindTo(ids, new List<string> { null, "SDF_1" }));
        // With only null entries there is nothing left to match.
        Assert.False(connection.CanBindTo(ids, new List<string> { null }));
    }
}
