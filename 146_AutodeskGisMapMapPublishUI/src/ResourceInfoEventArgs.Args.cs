using System;
using Autodesk.MapGuide.Studio.Site;

namespace Autodesk.Gis.Map.MapPublish.UI
{
    /// <summary>
    /// The site resource an event is about.
    /// </summary>
    public class ResourceInfoEventArgs : EventArgs
    {
        public ResourceInfoEventArgs(ResourceInfo resourceInfo)
        {
            ResourceInfo = resourceInfo;
        }

        public ResourceInfo ResourceInfo { get; private set; }
    }
}
