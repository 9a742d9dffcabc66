/*
 * Runs the PolyToMass plugin's P2M command in process through CadHost with variants of the sample
 * script, counts the message boxes it shows and reads back the MassElement objects left in model
 * space. Run installs an Idle handler that closes and counts each visible MessageBoxForm, and
 * removes it in a finally so no later test's boxes are answered by it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Autodesk.Aec.DatabaseServices;
using Autodesk.AutoCAD.DatabaseServices;
using CadHost;
using PolyToMass;
using Xunit;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;

// P2M runs through CadHost on the sample script: surface 100 is the plane z = 100 + x/10, polyline
// 101 is the square (10,10)-(30,30) at elevation 120. Message boxes are answered as they show.
public class PolyToMassTests
{
    static readonly string Plugin = typeof(CmdPolyToMass).Assembly.Location;
    static readonly string Sample = File.ReadAllText(Path.Combine(Path.GetDirectoryName(Plugin), "samples", "P2M.txt"));

    static int Run(string script)
    {
        int messageBoxes = 0;
        EventHandler answer = (s, e) =>
        {
            // The matches are copied to a list before closing, because Close changes OpenForms
            // during the loop.
            foreach (Form box in System.Windows.Forms.Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == "MessageBoxForm").ToList())
            {
                messageBoxes++;
                box.Close();
            }
        };
        System.Windows.Forms.Application.Idle += answer;
        try { Host.Run(new[] { Plugin }, new StringReader(script), new StringWriter()); }
        finally { System.Windows.Forms.Application.Idle -= answer; }
        return messageBoxes;
    }

    static List<MassElement> MassElements()
    {
        Database db = Application.DocumentManager.MdiActiveDocument.Database;
        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
            var modelSpace = (BlockTableRecord)tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForRead);
            // Every model space entity is opened and only mass elements are kept, read from the
            // active document as the last run left it.
            return modelSpace.Cast<ObjectId>().Select(id => tr.GetObject(id, OpenMode.ForRead)).OfType<MassElement>().ToList();
        }
    }

    [Fact]
    public void P2MExtrudesThePolylineFromTheLowestSurfacePointUnderItsEdgesUpToItsElevation()
    {
        Assert.Equal(0, Run(Sample));
        MassElement element = MassElements().Single();
        // Under the square's edges the plane is lowest at x = 10, where z = 100 + 10/10 = 101. So
        // 120 − 101 = 19, and the element sits at the square's centre (20,20) at z 101.
        Assert.Equal(19.0, element.Height, 6);
        Assert.Equal("(20,20,101)", element.Location.ToString());
        Database db = element.Database;
        using (Transaction tr = db.TransactionManager.StartTransaction())
            Assert.Equal("Standard", ((MassElementStyle)tr.GetObject(element.StyleId, OpenMode.ForRead)).Name);
    }

    [Fact]
    public void AnOutlineBelowTheSurfaceIsSkippedWithAMessageAndTheOthersAreKept()
    {
        // The added outline at z 90 lies below the surface, which is 105 to 106 for x from 50 to
        // 60. It is picked together with 101 and produces the one message.
        string script = Sample.Replace("P2M\n100\n\n101", "PLINE\n50,50,90\n60,50\n60,60\nC\nP2M\n100\n\n102 101");
        Assert.Equal(1, Run(script));
        Assert.Equal(19.0, MassElements().Single().Height, 6);
    }

    [Fact]
    public void PickingSomethingOtherThanASurfaceAsksAgain()
    {
        // The polyline given at the surface prompt is refused with one message, then 100 is taken.
        Assert.Equal(1, Run(Sample.Replace("P2M\n100\n", "P2M\n101\n100\n")));
        Assert.Single(MassElements());
    }

    [Fact]
    public void CancellingTheSurfacePickEndsTheCommand()
    {
        Assert.Equal(0, Run(Sample.Replace("P2M\n100\n\n101", "P2M\n\nStandard\n101")));
        Assert.Empty(MassElements());
    }

    [Fact]
    public void AStyleNameNotInTheDrawingEndsTheCommand()
    {
        Assert.Equal(1, Run(Sample.Replace("P2M\n100\n\n101", "P2M\n100\nNoSuchStyle\n101")));
        Assert.Empty(MassElements());
    }
}
