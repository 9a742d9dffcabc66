using System.IO;
using System.Linq;
using CadHost;
using Xunit;

public class CoordSysCommandTests
{
    static readonly string Plugin = typeof(Autodesk.Gis.Map.CoordinateSystem.Commands.AcMapCoordSysCommand).Assembly.Location;

    // MAPCSCREATE asks for the kind of definition (the hidden All and Last are accepted but not shown,
    // an unknown answer is asked again) and opens the wizard; MAPCSLIBRARY opens the library window.
    // Both windows are WPF, which Mono lacks.
    [Fact]
    public void CreationAsksForAKnownKindThenBothCommandsOpenTheirWindows()
    {
        var output = new StringWriter();
        Host.Run(new[] { Plugin }, new StringReader(File.ReadAllText(Path.Combine(Path.GetDirectoryName(Plugin), "samples", "MAPCSCREATE.txt"))), output);
        string[] lines = output.ToString().Split('\n');
        Assert.Equal(2, lines.Count(l => l.StartsWith("StringSpecifyCreationType [CS/DATUM/ELLIPSOID/GEO/GEOPATH/CATEGORY] <All>: ")));
        Assert.Contains("Invalid option keyword.", lines[2]);
        Assert.Equal(2, lines.Count(l => l.Contains("PresentationFramework")));
        Assert.DoesNotContain(lines, l => l.StartsWith("Unknown command"));
    }
}
