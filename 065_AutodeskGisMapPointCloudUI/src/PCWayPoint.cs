/*
 * Reports usage waypoints through the MC3DotNetWrapper facade. Each SetWayPoint overload returns
 * at once unless the facade is both initialized and active, and it ignores an empty state name.
 * Otherwise it builds an mgMLState with that name, lets a GetState overload add the attributes and
 * decide whether there is anything to send, and then WayPointByState wraps the state in an
 * mgMLWaypoint and passes it to mgMLFacade.WaypointReached. The constants supply the waypoint,
 * state and attribute names that callers pass in.
 */
using System;
using System.Linq;
using System.Collections;
using MC3DotNetWrapper;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public class PCWayPoint
    {
        /// <summary>
        /// The manager panels call SetWayPoint with WPName_PCCatalog, a state name and
        /// AttributeName_OperationName paired with an operation label.
        /// </summary>
        public const string WPName_PCCatalog            = "MAP.PointcloudCatalog";
        public const string WPName_RibbonCommandInvoked = "MAP.Ribbon_Command_Invoked";
        public const string WPName_DMCommandInvoked     = "MAP.DisplayManager_Command_Invoked";
        public const string StateName_PointCloudManager = "MAP.PointCloudManager";
        public const string StateName_GridSurface       = "MAP.GridSurface";
        public const string StateName_Command           = "MAP.Command";
        public const string AttributeName_CommandID     = "MAP.CommandID";
        public const string AttributeName_CommandScope  = "MAP.CommandScope"; 
        public const string AttributeName_OperationName = "MAP.PCOperationName";
        public const string AttributeName_OPType        = "MAP.PCOperationType";
        public const string AttributeName_OPSourceFileType  = "MAP.PCOperationSourceFileType";
        public const string AttributeName_OPOutputFileType  = "MAP.PCOperationOutputFileType";
        public const string AttributeName_OPFilterType  = "MAP.PCOperationFilterType";
        public const string AttributeName_OPFileSize    = "MAP.PCOperationFileSize";
        public const string AttributeName_OPTime        = "MAP.PCOperationTime";

        /// <summary>
        /// Reports a waypoint with a state holding the given attributes.
        /// </summary>
        /// <param name="wpName">WayPoint Name, e.g. PCWayPoint.WPName_PCCatalog</param>
        /// <param name="stateName">OPERATION STATE: it will be MAP.PointCloudManager for Point Cloud Manager or MAP.GridSurface</param>
        /// <param name="attributes">Attribute/Value pair. Attribute is from PCWayPoint.AttributeName_</param>
        public static void SetWayPoint(string wpName, string stateName, Hashtable attributes)
        {
            ///If CIP is not enabled, all CIP related logic shouldn't be executed.
            if (!isCIPEnabled()) return;

            if (string.IsNullOrEmpty(stateName)) return;

            mgMLState state = new mgMLState(stateName);
            // For this overload, an empty table yields false, and then no waypoint is sent.
            bool isSet = GetState(state, attributes);
            if(isSet)
                WayPointByState(wpName, state);
        }

        public static void SetWayPoint(string wpName, string stateName, string attributeKey, string attributeValue)
        {
            ///If CIP is not enabled, all CIP related logic shouldn't be executed.
            if ( !isCIPEnabled() ) return;

            if (string.IsNullOrEmpty(stateName)) return;

            mgMLState state = new mgMLState(stateName);
            // A single key and value always produce a waypoint, because GetState returns true for
            // the state that was just built.
            bool isSet = GetState(state, attributeKey, attributeValue);
            if (isSet)
                WayPointByState(wpName, state);
        }

        private static void WayPointByState(string wpName, mgMLState state)
        {
            // Errors in building or sending the waypoint are caught and dropped, so reporting does
            // not surface to the calling UI code.
            try
            {
                // When the waypoint name is empty, the catalog waypoint name is used instead.
                if (string.IsNullOrEmpty(wpName)) wpName = PCWayPoint.WPName_PCCatalog;

                if (state == null) return;

                mgMLWaypoint waypoint = new mgMLWaypoint(wpName);
                waypoint.AddState(state);
                mgMLFacade.WaypointReached(waypoint);
            }
            catch (Exception)
            {
                return;
            }
        }

        private static bool GetState(mgMLState state, Hashtable attributes)
        {
            if (state == null) return false;

            // Each entry becomes one attribute, built from the ToString of its key and its value;
            // the return value tells the caller whether any attribute was added.
            if (attributes.Count > 0)
            {
                mgMLAttribute attr;
                foreach (DictionaryEntry de in attributes)
                {
                    attr = new mgMLAttribute(de.Key.ToString(), de.Value.ToString());
                    state.AddAttribute(attr);
                }
                return true;
            }
            else return false;
        }

        private static bool GetState(mgMLState state, string key, string value)
        {
            if (state == null) return false;

            state.AddAttribute(new mgMLAttribute(key, value));
            return true;
        }

        /// <summary>
        /// Reporting needs both conditions; a facade that is initialized but inactive sends
        /// nothing.
        /// </summary>
        private static bool isCIPEnabled()
        {
            return (mgMLFacade.IsMC3Initialized() && mgMLFacade.IsMC3Active());
        }
    }
}
