/*
 * Checks that StackDump turns an exception and its inner exception into nested XML under a
 * RuntimeInformation root, and that a null exception is refused. Both exceptions are really thrown
 * and caught first, so each carries a stack trace for the dump to walk.
 */
using System;
using System.Xml;
using Autodesk.Cer.XmlStack;
using Xunit;

public class StackDumpTests
{
    /// <summary>
    /// Throws and catches so the returned exception has a stack trace whose frame names this
    /// method, which the Function check looks for; the message's CR/LF is dropped in the dump,
    /// giving "outerline".
    /// </summary>
    static Exception Thrown(Exception inner)
    {
        try { throw new InvalidOperationException("outer\r\nline", inner); }
        catch (Exception e) { return e; }
    }

    [Fact]
    public void DumpsTheExceptionChainAsNestedXml()
    {
        Exception inner;
        try { throw new FormatException("inner"); } catch (Exception e) { inner = e; }
        var xml = new StackDump(Thrown(inner), true, false).GetXmlStack();

        var doc = new XmlDocument();
        doc.LoadXml(xml);
        var root = doc.DocumentElement;
        Assert.Equal("RuntimeInformation", root.Name);
        Assert.Equal("True", root.GetAttribute("XmlBasedBucketing"));
        var ex = (XmlElement)root.SelectSingleNode("Exception");
        Assert.Equal("System.InvalidOperationException", ex.GetAttribute("type"));
        Assert.Equal("outerline", ex.SelectSingleNode("Message").InnerText);
        Assert.Contains("Thrown(System.Exception)", ex.SelectSingleNode("StackTrace/Method/Function").InnerText);
        var innerEl = (XmlElement)ex.SelectSingleNode("InnerException");
        Assert.Equal("System.FormatException", innerEl.GetAttribute("type"));
        // Offsets are written in hex with a 0x prefix.
        Assert.StartsWith("0x", innerEl.SelectSingleNode("StackTrace/Method/Offset").InnerText);
    }

    [Fact]
    public void RejectsANullException()
    {
        Assert.Throws<ArgumentException>(() => new StackDump(null, false, false));
    }
}
