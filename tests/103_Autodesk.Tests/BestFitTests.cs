using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using C3D_BestFitReport;
using CadHost;
using Xunit;

// The best-fit commands through CadHost's loading and dispatch: the points are picked on the command
// line, the civil add-on's best-fit module fits them and fills the results buffer, and the report
// lists each point's residual.
public class BestFitTests
{
    /// <summary>Runs the script; the report, when it opens, gives its title and lines and is closed.</summary>
    static string Run(string script, out string title, out string[] lines)
    {
        string shownTitle = null;
        string[] shownLines = null;
        EventHandler idle = (s, e) =>
        {
            BestFitForm report = Application.OpenForms.OfType<BestFitForm>().FirstOrDefault(f => f.Visible);
            if (report == null)
                return;
            shownTitle = report.Text;
            shownLines = report.Controls.OfType<ListBox>().Single().Items.Cast<object>().Select(i => i.ToString()).ToArray();
            report.Close();
        };
        Application.Idle += idle;
        try
        {
            var output = new StringWriter();
            Host.Run(new[] { typeof(Commands).Assembly.Location }, new StringReader(script), output);
            title = shownTitle;
            lines = shownLines;
            return output.ToString();
        }
        finally { Application.Idle -= idle; }
    }

    [Theory]
    // Orthogonal regression: the horizontal line y = 2/3; the offsets left of it positive.
    [InlineData("C3D_BESTFITALIGNMENT", "Best Fit Alignment", "0,0|10,2|20,0", "-0.667|1.333|-0.667")]
    // Elevation over station: grade 1.5 %; the elevations above the line.
    [InlineData("C3D_BESTFITPROFILE", "Best Fit Profile", "0,100|100,102|200,103", "-0.167|0.333|-0.167")]
    public void TheCommandFitsThePickedPointsAndShowsTheReport(string command, string expectedTitle, string points, string residuals)
    {
        string title;
        string[] lines;
        Run(command + "\n" + points.Replace('|', '\n') + "\n\n", out title, out lines);
        Assert.Equal(expectedTitle, title);
        Assert.Equal(residuals.Split('|'), lines);
    }

    [Fact]
    public void OnePointIsNoFitAndNoReport()
    {
        string title;
        string[] lines;
        string output = Run("C3D_BESTFITALIGNMENT\n5,5\n\n", out title, out lines);
        Assert.Null(title);
        Assert.Contains("At least two distinct points are needed for a best fit.", output);
    }
}
