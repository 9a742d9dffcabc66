/*
 * Fetches each workflow enum's converter through TypeDescriptor, as the property grid does, and
 * checks that values convert to their resource keys and back, which is a round trip over every
 * button value.
 */
using System.ComponentModel;
using Autodesk.Gis.Map.Workflow.Activities;
using Xunit;

public class EnumConverterTests
{
    [Fact]
    public void TheBufferAndPromptEnumsShowAndReadTheirValuesThroughTheWorkflowStrings()
    {
        // The property grid asks the enum's converter; without a string for a value the key stands for it.
        TypeConverter units = TypeDescriptor.GetConverter(typeof(DistanceUnitType));
        Assert.IsType<BufferEnumConverter>(units);
        // The key is the enum type's name, an underscore and the value's name, and
        // ConvertFromString takes the same key back to the value.
        Assert.Equal("DistanceUnitType_kilometers", units.ConvertToString(DistanceUnitType.kilometers));
        Assert.Equal(DistanceUnitType.yards, units.ConvertFromString("DistanceUnitType_yards"));
        Assert.Equal(MergeOptionType.Overlapped, TypeDescriptor.GetConverter(typeof(MergeOptionType)).ConvertFromString("MergeOptionType_Overlapped"));

        TypeConverter buttons = TypeDescriptor.GetConverter(typeof(PromptMessageBoxButtons));
        Assert.IsType<PromptEnumConverter>(buttons);
        // Whatever text a value is shown as must read back to that same value.
        foreach (PromptMessageBoxButtons value in System.Enum.GetValues(typeof(PromptMessageBoxButtons)))
            Assert.Equal(value, buttons.ConvertFromString(buttons.ConvertToString(value)));
    }
}
