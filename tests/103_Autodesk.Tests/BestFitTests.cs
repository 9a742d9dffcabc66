using System.IO;
using C3D_BestFitReport;
using CadHost;
using Xunit;

// The best-fit commands hand a result buffer to the native C3D_BestFit9.arx, which is not here:
// what runs before it (loading, registration, dispatch, the buffer) ends in its DllNotFoundException.
public class BestFitTests
{
    [Theory]
    [InlineData("C3D_BESTFITALIGNMENT")]
    [InlineData("C3D_BESTFITPROFILE")]
    public void TheCommandEndsAtTheNativeBestFitModule(string command)
    {
        var output = new StringWriter();
        Host.Run(new[] { typeof(Commands).Assembly.Location }, new StringReader(command + "\n"), output);
        Assert.Contains("; error: System.DllNotFoundException: C3D_BestFit9.arx", output.ToString());
    }
}
