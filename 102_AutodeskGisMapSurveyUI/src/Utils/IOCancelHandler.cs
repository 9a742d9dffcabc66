/*
 * Reports cancellation for I/O operations by asking a progress indicator.
 */
using Autodesk.Gis.Map.Shared.AsciiImport;
using Autodesk.Gis.Map.UI;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
  internal class IOCancelHandler : ICancelHandler
  {
    private ProgressIndicator progress;
    public IOCancelHandler(ProgressIndicator progress)
    {
      this.progress = progress;
    }

    public void ReleaseProgress()
    {
      this.progress = null;
    }

    #region ICancelHandler Members

    public bool IsOperationCanceled
    {
      get
      {
        // After ReleaseProgress clears the indicator, every later check reports the operation as
        // canceled, just as a cancel request on the indicator does.
        if (progress == null || progress.IsCanceled())
          return true;
        else
          return false;
      }
    }

    #endregion
  }
}
