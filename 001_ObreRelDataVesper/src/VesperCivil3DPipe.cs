using System;
using ObreRel.Core.Geo;

namespace ObreRel.Data.Vesper {
    /// <summary>
    /// Structure to hold (Civil3D) Pipe Data
    /// </summary>
    public class VesperCivil3DPipe {

        // ATTRIB
        public String Name { get; set; }                            // PIPE_Name                Name of pipe, such as "24-IN RCP". (name may not be unique)
        public String DisplayName { get; set; }
        public String Description { get; set; }                     //                          Description for pipe.
        public String PartDescription { get; set; }                 // PIPE_Description         Description for pipe type, typically not specified by user.
        public String PartSizeName { get; set; }                    // PIPE_SizeName            Name of size index entry for size of pipe.
        public String PartSubType { get; set; }                     // PIPE_PartSubType         The type of pipe, such as: Pipe, Bar, Strap, etc.
        public String StartStructureHandle { get; set; }            // PIPE_StartStructure      Handle of upstream structure (often not set for road pipes).
        public String EndStructureHandle { get; set; }              // PIPE_EndStructure        Handle for downstream structure (often not set for road culvert pipes).
        /// <summary>
        /// HORType and PSEType each use two codes. For HORType, 0 measures center to center and 1
        /// measures invert to invert; for PSEType, 0 is center slope and 1 is invert slope.
        /// </summary>
        public Int32 HORType { get; set; }                          //                          Pipe Horizontal Rule Type (0-Center to Center | 1=Invert to Invert).
        public Int32 PSEType { get; set; }                          //                          Pipe Profile Rule Type (0-Center Slope | 1=Invert Slope).
        /// <summary>
        /// This field takes three values: 0 for free flow, 1 for forward and -1 for backward.
        /// Because of the negative value, it is a signed code and not a flag.
        /// </summary>
        public Int32 FlowDirection { get; set; }                    // PIPE_FlowDirection       Flow direction (0=Free Flow | 1=Forward | -1=Backward).
        public Int32 FlowDirectionMethod { get; set; }              // PIPE_FlowDirectionMethod Method for calculating flow direction (*_AUTOMATICFLOWDIRECTION false = Free Direction, true = Auto).
        /// <summary>
        /// Both points start as null, so callers must assign them before use.
        /// </summary>
        public GeoVector3D StartPoint { get; set; }                 // PIPE_[Start|End]Station  Start|End point of centerline (auto-calculated from structures).
        public GeoVector3D EndPoint { get; set; }
        public Double Bearing { get; set; }                         //                          Pipe bearing.
        public Double Radius { get; set; }                          //                          Horizontal circular arc radius in drawing units (very rarely used).
        public Double Slope { get; set; }                           // PIPE_SlopePercent        Pipe slope.
        public Int32 CrossSectionalShape { get; set; }              // PIPE_CrossSectionalShape Shape of pipe (0=Round | 1=Elliptical | 2=Arch | 3=Rectangular | 4=Non-Uniform).
        /// <summary>
        /// How these four size values are used depends on CrossSectionalShape. For round pipes the
        /// two height values are ignored.
        /// </summary>
        public Double InnerDiameterOrWidth { get; set; }            //                          Inner pipe diameter (for a round elliptical pipe) or Inner width left to right (for arch and rectangular pipes).
        public Double InnerHeight { get; set; }                     //                          Inner height (for all pipe shapes except round, when this value is ignored).
        public Double OuterDiameterOrWidth { get; set; }            // PIPE_Diameter            Outer pipe diameter (for round, elliptical and arch pipes) or outer width for rectangular pipes).
        public Double OuterHeight { get; set; }                     // PIPE_Height              Outer pipe height (for all pipe shapes except round, when this value is ignored).
        public Double MinimumCover { get; set; }                    // PIPE_MinCover            Minimum cover over the pipe. If calculated (pipe_domepsomin), cover between HGL and Rim elev must be greater than this value.
        public Double MaximumCover { get; set; }                    // PIPE_MaxCover            Maximum cover over the pipe. If calculated (pipe_domepsomax), cover between HGL and Rim elev must be less than this value.
        public Double Length2DCenterToCenter { get; set; }          // PIPE_Length2DCtrToCtr    Pipe length (2D), measured between structure the centerlines along the floor or invert of the pipes. Inverted cones do not affect this measurement.
        public Double Length3DCenterToCenter { get; set; }          // PIPE_Length3DCtrToCtr    Pipe length (3D), measured between structure the centerlines along the floor or invert of the pipes. Inverted cones do not affect this measurement.
        public Double Length2DToInsideEdge { get; set; }            // PIPE_Length2DToInEdge    Pipe length (2D), measured between structure the centerlines along the floor or invert of the pipes.
        public Double Length3DToInsideEdge { get; set; }            // PIPE_Length3DToInEdge    Pipe length (3D), measured between structure the centerlines along the floor or invert of the pipes.

    }
}
