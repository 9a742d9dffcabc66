/*
 * Drives the progress indicator from the test thread while its dialog runs on a thread of its own.
 * Dialog looks the dialog up by name among the application's open, visible forms. WaitFor polls a
 * condition every 20 ms up to a limit, because the dialog appears and closes asynchronously. Each
 * test calls Start with a title, a message, a delay and a screen point. It then checks how the
 * dialog follows Title, Message, ShowCancel, End and its cancel button.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Autodesk.Gis.Map.UI;
using Xunit;

public class ProgressIndicatorTests
{
    // The dialog runs on the indicator's own thread; the test looks for it among the open forms.
    static Form Dialog()
    {
        // Requiring Visible skips a form that exists but is not yet, or no longer, on screen.
        return Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Name == "ProgressControl" && f.Visible);
    }

    /// <summary>
    /// Returns false once more than ms milliseconds have passed without the condition holding; the
    /// default allows 5 seconds.
    /// </summary>
    static bool WaitFor(Func<bool> condition, int ms = 5000)
    {
        var sw = Stopwatch.StartNew();
        while (!condition())
        {
            if (sw.ElapsedMilliseconds > ms)
                return false;
            Thread.Sleep(20);
        }
        return true;
    }

    // The caller's window (the import dialog, the CAD window) is its thread's: the dialog's thread leaves
    // it enabled, as on Windows (Mono's ShowDialog walks every thread's open forms to disable them).
    [Fact]
    public void RunsTheDialogOnItsThreadTakesStepsAndClosesOnEnd()
    {
        using (var caller = new Form())
        using (var progress = new ProgressIndicator())
        {
            caller.Show();
            // A delay of 0 lets the dialog appear without waiting, unlike the delay of 1 in the
            // last test.
            progress.Start("Import", "Reading points", 0, new Point(400, 300));
            Assert.True(WaitFor(() => Dialog() != null));
            var dialog = Dialog();
            Assert.Equal("Import", dialog.Text);
            // The caller's window must stay usable while the progress dialog is up.
            Assert.True(caller.Enabled);

            progress.Title = "Import 2 of 3";
            progress.Message = "Writing points";
            // Title and Message are set from the test thread and read back at once, so the change
            // is visible as soon as each setter returns.
            Assert.Equal("Import 2 of 3", dialog.Text);
            Assert.Equal("Writing points", dialog.Controls.Find("progressMessage", false)[0].Text);
            // ShowCancel was not set, so the cancel button stays hidden.
            Assert.False(dialog.Controls.Find("btnCancel", false)[0].Visible);
            Assert.True(progress.IsInProgress());
            Assert.False(progress.IsCanceled());

            progress.End();
            // End closes the dialog on its own thread, so the test waits for disposal instead of
            // checking it at once.
            Assert.True(WaitFor(() => dialog.IsDisposed));
            Assert.False(progress.IsInProgress());
        }
    }

    [Fact]
    public void CancelButtonEndsTheDialogAndReportsCanceled()
    {
        using (var progress = new ProgressIndicator())
        {
            progress.ShowCancel = true;
            progress.Start("Export", "Writing", 0, new Point(400, 300));
            Assert.True(WaitFor(() => Dialog() != null));
            var dialog = Dialog();
            var cancel = (Button)dialog.Controls.Find("btnCancel", false)[0];
            Assert.True(cancel.Visible);
            Assert.Equal("Cancel", cancel.Text);
            // The layout check touches the dialog's controls, so it runs on the dialog's thread
            // through Invoke.
            dialog.Invoke(new Action(() => Pointer.AssertLaidOut(dialog)));

            dialog.Invoke(new Action(cancel.PerformClick));
            Assert.True(WaitFor(progress.IsCanceled));
            // IsCanceled is true by the time the dialog is disposed, so cancelling both ends the
            // dialog and records the cancellation.
            Assert.True(dialog.IsDisposed);
        }
    }

    [Fact]
    public void DialogWaitsForTheDelayAndIsNeverShownWhenEndedBefore()
    {
        using (var progress = new ProgressIndicator())
        {
            progress.Start("Query", "Waiting", 1, new Point(400, 300));
            // 300 ms is shorter than the delay of 1, so no dialog may be shown yet.
            Thread.Sleep(300);
            Assert.Null(Dialog());
            Assert.True(WaitFor(() => Dialog() != null));
            progress.End();
            Assert.True(WaitFor(() => Dialog() == null));

            progress.Start("Query", "Waiting", 1, new Point(400, 300));
            // End comes straight after Start, inside the delay, so no dialog may appear in the
            // following 1.5 seconds.
            progress.End();
            Assert.False(WaitFor(() => Dialog() != null, 1500));
        }
    }
}
