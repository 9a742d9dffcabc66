/*
 * Records the arc segmentation choice of a bulk copy as a named waypoint holding one state with
 * one boolean attribute, then hands it to the base class through WpReached.
 */
using MC3DotNetWrapper;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Shared;

namespace OSGeo.Map.BulkCopyManager
{
    public class BulkCopyWP : WrapperWP
    {                                                       
        public BulkCopyWP()
        {
            this.mWaypoint = new mgMLWaypoint("");
        }

        public void SetArcSegmentationState(bool bUseDefaultTessellationTolerance)
        {            
            try
            {
                // When the base flag is off, nothing is built or reported.
                if (!mbMC3Enabled) 
                {
                    return;
                }

                mWaypoint.SetName("Map.BulkCopy");    
            
                mgMLState pArcSegmentationState = new mgMLState("Map.BulkCopy.ArcSegmentation");
                mWaypoint.AddState(pArcSegmentationState);

                // The attribute is true when the default tessellation tolerance is not used, so it
                // stores the inverse of the argument.
                mgMLAttribute pArcAttribute = new mgMLAttribute("Map.BulkCopy.ArcSegmentation.ArcChordDistance", !bUseDefaultTessellationTolerance);
                pArcSegmentationState.AddAttribute(pArcAttribute);    
                                
                base.WpReached();
            }
            catch
            {
                // Any exception is swallowed and the waypoint is dropped, so the caller never sees
                // a failure.
                mWaypoint = null;
            }
        }
    }    
}
