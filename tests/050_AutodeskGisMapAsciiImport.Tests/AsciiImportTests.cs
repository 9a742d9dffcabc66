using System;
using System.IO;
using System.Reflection;
using Autodesk.Gis.Map.AsciiImport.UI;
using Xunit;

public class AsciiImportTests
{
    static readonly string Folder = Path.GetDirectoryName(typeof(AsciiImportTests).Assembly.Location);
    static readonly Assembly Part = typeof(AsciiImportBridge).Assembly;

    sealed class Script : TextReader
    {
        private Action setup;
        private readonly StringReader lines;
        public Script(string text, Action setup) { this.setup = setup; lines = new StringReader(text); }
        public override string ReadLine()
        {
            if (setup != null) { var s = setup; setup = null; s(); }
            return lines.ReadLine();
        }
    }

    static string Run(string input, Action inDrawing)
    {
        var output = new StringWriter();
        CadHost.Host.Run(new[] { Path.Combine(Folder, "AutodeskGisMapAsciiImport.dll") }, new Script(input, inDrawing), output);
        return output.ToString();
    }

    [Fact]
    public void ImportAsciiFileEndsAtTheCurrentMapOfTheNativeEngine()
    {
        bool result = true;
        string output = Run("", () => result = AsciiImportBridge.ImportASCIIFile(Path.Combine(Folder, "samples", "points.penzdc")));
        Assert.False(result);
        Assert.Contains("; error: System.DllNotFoundException", output);
        Assert.Contains("Cannot load spatial context", output);
    }
}
