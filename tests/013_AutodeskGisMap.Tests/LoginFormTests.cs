/*
 * Shows each connection login form modally, fills its controls from the form's Shown event and
 * checks the dialog result and the credentials the form reports. Get finds a control by name
 * anywhere in the form. ShowAndDo runs the test's actions once the form is on screen, so
 * ShowDialog returns only after a click closes it. The ArcSDE and SQL Server forms are also
 * checked for how their login-type radio buttons change which fields must be filled. A
 * ValidateCredentials listener can keep a dialog open.
 */
using System;
using System.Windows.Forms;
using Autodesk.Gis.Map.UI;
using Xunit;

public class LoginFormTests
{
    static T Get<T>(Form form, string name) where T : Control
    {
        // Find searches all nested controls; indexing [0] throws when the name is absent, so a
        // renamed control fails the test at once.
        return (T)form.Controls.Find(name, true)[0];
    }

    // Shows the form modally the way a caller does; once it is on screen, act fills and clicks.
    static DialogResult ShowAndDo(Form form, Action act)
    {
        // The handler is attached before ShowDialog, so the actions run inside the dialog's own
        // message loop while it is open.
        form.Shown += (s, e) => act();
        return form.ShowDialog();
    }

    // The form laid out, its captions shown (labels 17 high), filled in and confirmed.
    [Fact]
    public void ConnectionLoginFormReturnsTheEnteredCredentials()
    {
        // The user name and password start empty.
        using (var form = new ConnectionLoginForm("Parcels", "", "", false, true))
        {
            bool okBeforeTyping = true;
            var result = ShowAndDo(form, () =>
            {
                Pointer.AssertLaidOut(form);
                // The OK state is read before anything is typed; with both fields empty it must be
                // disabled.
                okBeforeTyping = Get<Button>(form, "buttonOK").Enabled;
                // The surrounding spaces must be trimmed, as the UserName assertion below shows.
                Get<TextBox>(form, "textBoxUserName").Text = "  alice ";
                Get<TextBox>(form, "textBoxPassword").Text = "s3cret";
                Get<CheckBox>(form, "checkBoxRememberPassword").Checked = true;
                Get<Button>(form, "buttonOK").PerformClick();
            });

            Assert.False(okBeforeTyping);
            Assert.Equal(DialogResult.OK, result);
            Assert.Equal("Parcels", form.ConnectionName);
            Assert.Equal("alice", form.UserName);
            Assert.Equal("s3cret", form.Password);
            Assert.True(form.RememberPassword);
        }
    }

    [Fact]
    public void ConnectionLoginFormStaysOpenWhenAListenerRejectsTheCredentials()
    {
        using (var form = new ConnectionLoginForm("Parcels", "bob", "wrong", false))
        {
            int tries = 0;
            var afterRejection = DialogResult.OK;
            // Only the first validation is cancelled: tries becomes 1 and Cancel is true, then it
            // becomes 2 and Cancel is false.
            form.ValidateCredentials += (s, e) => e.Cancel = ++tries == 1;
            var result = ShowAndDo(form, () =>
            {
                Get<Button>(form, "buttonOK").PerformClick();
                // Read straight after the rejected click, the result is still None, which shows
                // the form stayed open.
                afterRejection = form.DialogResult;
                Get<TextBox>(form, "textBoxPassword").Text = "right";
                Get<Button>(form, "buttonOK").PerformClick();
            });

            Assert.Equal(DialogResult.None, afterRejection);
            Assert.Equal(DialogResult.OK, result);
            // Each of the two clicks raises ValidateCredentials once.
            Assert.Equal(2, tries);
            Assert.Equal("right", form.Password);
        }
    }

    [Fact]
    public void ArcSDEFormNeedsCredentialsOnlyForDatabaseLogin()
    {
        using (var form = new ArcSDEConnectionLoginForm("Roads", "", "", true, true, true))
        {
            var seen = "";
            var result = ShowAndDo(form, () =>
            {
                var ok = Get<Button>(form, "buttonOK");
                // The state is recorded as "OK enabled, user name enabled" before and after
                // switching to database login.
                seen += ok.Enabled + "," + Get<TextBox>(form, "textBoxUserName").Enabled + ";";
                Get<RadioButton>(form, "radioButtonArcSDELogin").Checked = true;
                seen += ok.Enabled + "," + Get<TextBox>(form, "textBoxUserName").Enabled + ";";
                Get<TextBox>(form, "textBoxUserName").Text = "sde";
                Get<TextBox>(form, "textBoxPassword").Text = "   ";
                // A password of spaces alone must leave OK disabled.
                seen += ok.Enabled + ";";
                Get<TextBox>(form, "textBoxPassword").Text = "pw";
                ok.PerformClick();
            });

            // Trace: the starting login type needs no credentials (True,False), database login
            // disables OK and enables the user name (False,True), and a blank password keeps OK
            // off (False).
            Assert.Equal("True,False;False,True;False;", seen);
            Assert.Equal(DialogResult.OK, result);
            Assert.False(form.WindowsAuthentication);
            Assert.Equal("sde", form.UserName);
            Assert.Equal("pw", form.Password);
            Assert.True(form.RememberPassword);
        }
    }

    [Fact]
    public void SQLServerFormAcceptsIntegratedLoginWithoutAListener()
    {
        using (var form = new SQLServerSpatialConnectionLoginForm("Water", "sa", "", false, false))
        {
            bool okWithoutPassword = true;
            var result = ShowAndDo(form, () =>
            {
                // With a user name but an empty password, OK starts disabled.
                okWithoutPassword = Get<Button>(form, "buttonOK").Enabled;
                Get<RadioButton>(form, "radioButtonWindowsAuth").Checked = true;
                // Windows authentication lets OK close the form with no password and no
                // ValidateCredentials listener attached.
                Get<Button>(form, "buttonOK").PerformClick();
            });

            Assert.False(okWithoutPassword);
            Assert.Equal(DialogResult.OK, result);
            Assert.True(form.WindowsAuthentication);
            // The user name given to the constructor is still reported after switching to Windows
            // authentication.
            Assert.Equal("sa", form.UserName);
        }
    }

    [Fact]
    public void RequiredFieldMessagesComeFromTheFormsResources()
    {
        // Each key is prefixed with its form's class name and is looked up on a form built with no
        // arguments.
        Assert.NotNull(new ConnectionLoginForm().GetStringResource("ConnectionLoginForm.UserName.Required"));
        Assert.NotNull(new ArcSDEConnectionLoginForm().GetStringResource("ArcSDEConnectionLoginForm.Password.Required"));
        Assert.NotNull(new SQLServerSpatialConnectionLoginForm().GetStringResource("SQLServerSpatialConnectionLoginForm.UserName.Required"));
    }
}
