using System;
using Autodesk.Spatial.Studio.Fdo;

namespace Autodesk.Spatial.Studio.Fdo
{
    //This class manages the progress bar  
    public partial class ProgressBar
    {
        /// <summary>
        /// Native indicator pointer, released through ReleaseNativeResources when Dispose runs.
        /// </summary>
        unsafe AcMapProgressIndicator* m_progress;

		public void Dispose()
		{
			GC.SuppressFinalize(this);
			ReleaseNativeResources();
		}
	}
}
