/*
 * Checks that LocalizedStrings.GetString returns a stored text by its name, and an empty string
 * rather than an error for an empty or unknown name.
 */
using Autodesk.Gis.Map.Survey.Resources;
using Xunit;

public class LocalizedStringsTests
{
    [Fact]
    public void LooksUpTheRecordedText()
    {
        Assert.Equal("LandXML (*.xml)|*.xml;\nAll files(*.*)|*.*", LocalizedStrings.GetString("ExpFileLandXmlCat"));
    }

    [Fact]
    public void EmptyOrUnknownNamesGiveAnEmptyString()
    {
        Assert.Equal("", LocalizedStrings.GetString(""));
        Assert.Equal("", LocalizedStrings.GetString("NoSuchString"));
    }
}
