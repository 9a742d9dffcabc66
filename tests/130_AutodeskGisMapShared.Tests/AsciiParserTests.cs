/*
 * Checks how AsciiParser turns text lines into rows of typed values. Each file test writes its
 * text to a fresh temporary file through Open, then calls ReadNext until it returns false,
 * comparing GetRow after each true result. With AccumulateExceptions set, bad rows are skipped and
 * kept in Exceptions with line and field numbers counted from 1; without it, the first bad row
 * throws out of ReadNext. Parse reads a single line given as a string, with no file set.
 */
using System;
using System.Globalization;
using System.IO;
using System.Threading;
using Autodesk.Gis.Map.Shared.AsciiImport;
using Xunit;

public class AsciiParserTests
{
    /// <summary>
    /// The columns of every file test, in order: a point number as text, x, y and z as doubles,
    /// then a description as text.
    /// </summary>
    static readonly Type[] PointRow = { typeof(string), typeof(double), typeof(double), typeof(double), typeof(string) };

    static AsciiParser Open(char delimiter, string text, bool accumulate)
    {
        // The invariant culture makes "100.5" read with a dot as the decimal separator, whatever
        // culture the thread had before.
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
        // A GUID in the name keeps tests from sharing a file.
        string file = Path.Combine(Path.GetTempPath(), "points-" + Guid.NewGuid().ToString("N") + ".txt");
        File.WriteAllText(file, text);
        var parser = new AsciiParser(delimiter, PointRow) { AccumulateExceptions = accumulate };
        parser.FileName = file;
        return parser;
    }

    [Fact]
    public void DelimitedRowsSkipCommentsAndKeepQuotedDelimiters()
    {
        // The '#' line and the blank line give no rows, and the comma inside the quotes stays part
        // of the description.
        var parser = Open(',', "# number,x,y,z,description\n1,100.5,200.25,10,\"CURB, LEFT\"\n\n2,101,201,,TREE\n", false);
        Assert.True(parser.ReadNext());
        Assert.Equal(new object[] { "1", 100.5, 200.25, 10.0, "CURB, LEFT" }, parser.GetRow());
        Assert.True(parser.ReadNext());
        // An empty double field is 0.
        Assert.Equal(new object[] { "2", 101.0, 201.0, 0.0, "TREE" }, parser.GetRow());
        Assert.False(parser.ReadNext());
    }

    [Fact]
    public void FixedWidthRowsSplitOnRunsOfSpaces()
    {
        // Runs of spaces and tabs both separate fields, leading whitespace is skipped, and single
        // quotes group IRON PIN into one field.
        var parser = Open(' ', "  10    5.00   -3.25  1.5 'IRON PIN'\n\t11\t6\t7\t8  MH\n", false);
        Assert.True(parser.ReadNext());
        Assert.Equal(new object[] { "10", 5.0, -3.25, 1.5, "IRON PIN" }, parser.GetRow());
        Assert.True(parser.ReadNext());
        Assert.Equal(new object[] { "11", 6.0, 7.0, 8.0, "MH" }, parser.GetRow());
        Assert.False(parser.ReadNext());
    }

    [Fact]
    public void BadRowsAreCollectedWithLineAndFieldWhenAccumulating()
    {
        // The second text line has "north" in the x column and the third leaves a quote open; both
        // are skipped, so the second ReadNext reaches the fourth.
        var parser = Open(',', "1,1,1,1,A\n2,north,1,1,B\n3,1,1,1,\"open\n4,2,2,2,D\n", true);
        Assert.True(parser.ReadNext());
        Assert.True(parser.ReadNext());
        Assert.Equal("4", parser.GetRow()[0]);
        Assert.False(parser.ReadNext());
        var errors = parser.Exceptions;
        Assert.Equal(2, errors.Length);
        var wrongType = (AsciiParseException)errors[0];
        Assert.Equal(2, wrongType.Line);
        Assert.Equal(2, wrongType.Field);
        Assert.Contains("north", wrongType.Description);
        var openQuote = (AsciiParseException)errors[1];
        Assert.Equal(3, openQuote.Line);
        Assert.Equal(5, openQuote.Field);
        Assert.Contains("\"", openQuote.Description);
    }

    [Fact]
    public void FirstBadRowThrowsWhenNotAccumulating()
    {
        // The "x" in the y field throws at once, and the error is not also kept in Exceptions.
        var parser = Open(',', "1,1,1,1,A\n2,1,x,1,B\n", false);
        Assert.True(parser.ReadNext());
        var error = Assert.Throws<AsciiParseException>(() => parser.ReadNext());
        Assert.Equal(2, error.Line);
        Assert.Equal(3, error.Field);
        Assert.Empty(parser.Exceptions);
    }

    [Fact]
    public void AReadFileCanBeWrittenAgain()
    {
        var parser = Open(',', "1,1,1,1,A\n", false);
        Assert.True(parser.ReadNext());
        Assert.False(parser.ReadNext());
        // The file read to its end is no longer held open: it can be saved again, then opened anew (twice) and read.
        File.WriteAllText(parser.FileName, "2,2,2,2,B\n");
        parser.FileName = parser.FileName;
        parser.FileName = parser.FileName;
        Assert.True(parser.ReadNext());
        Assert.Equal("2", parser.GetRow()[0]);
        Assert.False(parser.ReadNext());
        // Writing again after the reopened file is read to its end shows that this file was let go
        // as well.
        File.WriteAllText(parser.FileName, "3,3,3,3,C\n");
    }

    [Fact]
    public void MissingFieldWithoutDefaultDropsTheRow()
    {
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
        var parser = new AsciiParser(',', new[] { typeof(int), typeof(double) }) { AccumulateExceptions = true };
        // The empty first field gives no Int32 value, so Parse returns false and records why; the
        // next line still parses.
        Assert.False(parser.Parse(",2"));
        Assert.Contains("Int32", ((AsciiParseException)parser.Exceptions[0]).Description);
        Assert.True(parser.Parse("7,2"));
        Assert.Equal(new object[] { 7, 2.0 }, parser.GetRow());
    }
}
