using Autodesk.Gis.Map.Shared.AsciiImport;
using Autodesk.Gis.Map.UI;

namespace Autodesk.Gis.Map.AsciiImport.UI
{
    //This class maps operation cancel on user's progress UI i.e.
    //use pressed cancel button on progress indicator
    internal class IOCancelHandler : ICancelHandler
    {
        ProgressIndicator progress;
        public IOCancelHandler(ProgressIndicator progress)
        {
            this.progress = progress;
        }

        /// <summary>
        /// After this call IsOperationCanceled always reports true.
        /// </summary>
        public void ReleaseProgress()
        {
            progress = null;
        }

        //Public accessor
        public bool IsOperationCanceled
        {
            get
            {
                // A released progress indicator counts as cancelled, so any import still running
                // stops at its next row check.
                if ((progress != null) && (!progress.IsCanceled()))
                    return false;
                else
                    return true;
            }
        }
    }
}
