/*
 * Opens the token edit dialog through reflection, lets a timer answer it and checks what the edit
 * did to the token list. EditDialog creates the manager with a true argument, adds the tokens to
 * its TextTokens list, starts a 100 ms timer and then calls DoEditDialog, which blocks. Once the
 * dialog is open, the timer's tick applies the test's edit to its rich text box and clicks OK or
 * Cancel. Find searches the control tree depth first.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.Gis.Map.RichTextEdit;
using Xunit;

public class TextTokenDialogTests
{
    // TextTokenManager is internal and nothing in the code base calls DoEditDialog: it is made as the
    // add-on would, by its type, and the dialog is answered as a user would.
    static bool EditDialog(List<TextToken> tokens, Action<RichTextBox> edit, bool ok)
    {
        Type type = typeof(TextToken).Assembly.GetType("Autodesk.Gis.Map.RichTextEdit.TextTokenManager");
        object manager = Activator.CreateInstance(type, new object[] { true });
        ((List<TextToken>)type.GetProperty("TextTokens").GetValue(manager)).AddRange(tokens);
        // A Windows Forms timer ticks on the UI thread, so it keeps firing inside the modal
        // dialog's message loop and can reach the dialog.
        var timer = new Timer { Interval = 100 };
        timer.Tick += (s, e) =>
        {
            Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Name == "AcMapEditTextDialog");
            if (dialog == null) return;
            // The timer is stopped before acting, so a later tick cannot edit or click a second
            // time while the dialog closes.
            timer.Stop();
            edit(Find<RichTextBox>(dialog));
            Find<Button>(dialog, ok ? "button_Ok" : "button_Cancel").PerformClick();
        };
        timer.Start();
        return (bool)type.GetMethod("DoEditDialog").Invoke(manager, null);
    }

    /// <summary>
    /// Returns the first control of type T in depth-first order, with a null name matching any
    /// name, or null when none matches.
    /// </summary>
    static T Find<T>(Control parent, string name = null) where T : Control
    {
        foreach (Control c in parent.Controls)
        {
            if (c is T && (name == null || c.Name == name)) return (T)c;
            T found = Find<T>(c, name);
            if (found != null) return found;
        }
        return null;
    }

    [Fact]
    public void EditedLiteralTextGoesBackAndFieldsStay()
    {
        var tokens = new List<TextToken> { new TextToken("Lot "), new TextToken("%PARCEL%", "PARCEL"), new TextToken("") };
        Assert.True(EditDialog(tokens, box =>
        {
            Assert.Equal("Lot %PARCEL% ", box.Text);
            box.Select(0, 3);
            // Replacing the first three characters turns the literal "Lot " into "Parcel ".
            box.SelectedText = "Parcel";
            box.Select(box.TextLength, 0);
            // Text typed at the end goes into the last literal token, which ends up as " (north)".
            box.SelectedText = "(north)";
            // Typing inside the field or over a part of it changes nothing.
            box.Select(9, 0);
            // In "Parcel %PARCEL% ...", the field spans positions 7 to 14, so position 9 is inside
            // it and the typed x must be refused.
            box.SelectedText = "x";
            box.Select(5, 4);
            // The range 5 to 8 overlaps the field's start, so this deletion must also be refused.
            box.SelectedText = "";
        }, true));
        Assert.Equal(new[] { "Parcel ", "%PARCEL%", " (north)" }, tokens.Select(t => t.Token));
    }

    [Fact]
    public void SingleTokenIsReplacedAndCancelKeepsIt()
    {
        var tokens = new List<TextToken> { new TextToken("%NAME%", "NAME") };
        // Cancel makes DoEditDialog return false and leaves the token as it was.
        Assert.False(EditDialog(tokens, box => box.Text = "changed", false));
        Assert.Equal("%NAME%", tokens[0].Token);
        // With OK, a single field token is replaced whole by the typed text.
        Assert.True(EditDialog(tokens, box => box.Text = "Owner", true));
        Assert.Equal("Owner", tokens[0].Token);
    }
}
