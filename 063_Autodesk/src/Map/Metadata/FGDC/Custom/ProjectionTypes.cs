/*
 * Builds a catalogue of planar coordinate systems when constructed. Each entry holds a category
 * code, a short key, an English display name and a set of parameter keys. A second table maps
 * parameter keys to localized labels read through the FGDC ResourceMgr. Callers find an entry with
 * GetProjectByDisplayName, then ask GetParamDisplayName for the label of each parameter key. A key
 * without a label makes that call throw, so any key added to an entry needs a matching label here.
 */
namespace Autodesk.Map.Metadata.FGDC.Custom
{
    using System;
    using Autodesk.Map.Metadata.FGDC.Custom.Dialog;
    using System.Collections.Generic;
    using System.Text;
    using Autodesk.Map.Metadata;
    // The part's own strings: Autodesk.Map.Metadata, imported here, has a ResourceMgr of its own without them.
    using ResourceMgr = Autodesk.Map.Metadata.FGDC.ResourceMgr;
    /// <summary>
    /// Encapusulates all supported projections.
    /// </summary>
    class ProjectionTypes
    {
        /// <summary>
        /// Entries appear in Projects in insertion order: 22 map projections first, then 5 grid
        /// systems, then the single local planar entry, 28 in all.
        /// </summary>
        private List<ProjectionType> _projects = new List<ProjectionType>();

        /// <summary>
        /// Parameter key to localized label. Dictionary.Add throws ArgumentException on a duplicate
        /// key, so adding the same key twice makes the constructor fail. Lookups use the default
        /// comparer and are case-sensitive.
        /// </summary>
        Dictionary<string, string> _params = new Dictionary<string, string>();
        /// <summary>
        /// The constructor
        /// </summary>
        internal ProjectionTypes()
        {
            // ptype is reused for every entry. Each block starts with a new ProjectionType,
            // appends it, then sets code, key, display name and parameter keys.
            ProjectionType ptype = new ProjectionType();
            #region Map projections
            _projects.Add(ptype);
            // All 22 entries in this region use Planar.mapproj, which separates them from the grid
            // system and local planar entries further down.
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "albers";
            // Display names are English literals, not resource strings. GetProjectByDisplayName
            // matches on them exactly, so changing this text changes what callers must pass.
            ptype.DisplayName = "Albers Conical Equal Area";
            ptype.Parameters.Add("stdparll1");
            ptype.Parameters.Add("stdparll2");
            ptype.Parameters.Add("longcm");
            ptype.Parameters.Add("latprjo");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");


            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "azimequi";
            ptype.DisplayName = "Azimuthal Equidistant";
            ptype.Parameters.Add("longcm");
            ptype.Parameters.Add("latprjo");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");


            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "equicon";
            ptype.DisplayName = "Equidistant Conic";
            ptype.Parameters.Add("stdparll1");
            ptype.Parameters.Add("stdparll2");
            ptype.Parameters.Add("longcm");
            ptype.Parameters.Add("latprjo");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "equirect";
            ptype.DisplayName = "Equirectangular";
            ptype.Parameters.Add("stdparll1");
            ptype.Parameters.Add("longcm");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");


            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "gvnsp";
            // This entry and gnomonic, lamberta, orthogr and stereo locate the projection by its
            // center (longpc, latprjc) rather than by central meridian and origin (longcm,
            // latprjo).
            ptype.DisplayName = "General Vertical Near-sided Perspective";
            ptype.Parameters.Add("heightpt");
            ptype.Parameters.Add("longpc");
            ptype.Parameters.Add("latprjc");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "gnomonic";
            ptype.DisplayName = "Gnomonic";
            ptype.Parameters.Add("longpc");
            ptype.Parameters.Add("latprjc");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");


            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "lamberta";
            ptype.DisplayName = "Lambert Azimuthal Equal Area";
            ptype.Parameters.Add("longpc");
            ptype.Parameters.Add("latprjc");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "lambertc";
            ptype.DisplayName = "Lambert Conformal Conic";
            ptype.Parameters.Add("stdparll1");
            ptype.Parameters.Add("stdparll2");
            ptype.Parameters.Add("longcm");
            ptype.Parameters.Add("latprjo");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "mercator";
            ptype.DisplayName = "Mercator";
            ptype.Parameters.Add("stdparll1");
            ptype.Parameters.Add("sfequat");
            ptype.Parameters.Add("longcm");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "modsak";
            // Has only false easting and northing, with no meridian or parallel keys.
            ptype.DisplayName = "Modified Stereographic for Alaska";
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "miller";
            ptype.DisplayName = "Miller Cylindrical";
            ptype.Parameters.Add("longcm");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");


            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "obqmerc";
            ptype.DisplayName = "Oblique Mercator";
            // Lists the oblique line azimuth and oblique line point as two separate keys ahead of
            // latprjo.
            ptype.Parameters.Add("sfctrlin");
            ptype.Parameters.Add("obqlazim");
            ptype.Parameters.Add("obqlpt");
            ptype.Parameters.Add("latprjo");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");


            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "orthogr";
            ptype.DisplayName = "Orthographic";
            ptype.Parameters.Add("longpc");
            ptype.Parameters.Add("latprjc");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            // Shares its first five keys (svlong, stdparll1, sfprjorg, feast, fnorth) with the ups
            // grid entry, which adds upszone in front of them.
            ptype.Name = "polarst";
            ptype.DisplayName = "Polar Stereographic";
            ptype.Parameters.Add("svlong");
            ptype.Parameters.Add("stdparll1");
            ptype.Parameters.Add("sfprjorg");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "polycon";
            ptype.DisplayName = "Polyconic";
            ptype.Parameters.Add("longcm");
            ptype.Parameters.Add("latprjo");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "robinson";
            ptype.DisplayName = "Robinson";
            // Uses longpc alone, with no latitude key.
            ptype.Parameters.Add("longpc");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "sinusoid";
            ptype.DisplayName = "Sinusoidal";
            ptype.Parameters.Add("longcm");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "spaceobq";
            ptype.DisplayName = "Space Oblique Mercator (Landsat)";
            // Parameters are the Landsat number and path number, followed by false easting and
            // northing.
            ptype.Parameters.Add("landsat");
            ptype.Parameters.Add("pathnum");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");


            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "stereo";
            ptype.DisplayName = "Stereographic";
            ptype.Parameters.Add("longpc");
            ptype.Parameters.Add("latprjc");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "transmer";
            ptype.DisplayName = "Transverse Mercator";
            ptype.Parameters.Add("sfctrmer");
            ptype.Parameters.Add("longcm");
            ptype.Parameters.Add("latprjo");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            ptype.Name = "vdgrin";
            ptype.DisplayName = "van der Grinten";
            ptype.Parameters.Add("longcm");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.mapproj;
            // Holds a single free-form key, otherprj, in place of numeric parameters.
            ptype.Name = "mapprojp";
            ptype.DisplayName = "Other Projection's Definition";
            ptype.Parameters.Add("otherprj");

            #endregion

            #region Grid system
            //Grid coordinate system...
            ptype = new ProjectionType();
            _projects.Add(ptype);
            // Planar.gridsys marks this entry and the next four as grid coordinate systems.
            ptype.PlanarCode = Planar.gridsys;
            ptype.Name = "utm";
            ptype.DisplayName = "Universal Transverse Mercator";
            // Same keys as transmer, with utmzone placed first.
            ptype.Parameters.Add("utmzone");
            ptype.Parameters.Add("sfctrmer");
            ptype.Parameters.Add("longcm");
            ptype.Parameters.Add("latprjo");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.gridsys;
            ptype.Name = "ups";
            ptype.DisplayName = "Universal Polar Stereographic";
            ptype.Parameters.Add("upszone");
            ptype.Parameters.Add("svlong");
            ptype.Parameters.Add("stdparll1");
            ptype.Parameters.Add("sfprjorg");
            ptype.Parameters.Add("feast");
            ptype.Parameters.Add("fnorth");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.gridsys;
            ptype.Name = "spcs";
            ptype.DisplayName = "State Plane Coordinate System 1983";
            // Carries a single zone key, spcszone.
            ptype.Parameters.Add("spcszone");

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.gridsys;
            ptype.Name = "arcsys";
            // Adds no parameter keys; othergrd below does the same.
            ptype.DisplayName = "ARC Coordinate System";

            ptype = new ProjectionType();
            _projects.Add(ptype);
            ptype.PlanarCode = Planar.gridsys;
            ptype.Name = "othergrd";
            ptype.DisplayName = "other grid system";

            #endregion

            ptype = new ProjectionType();
            _projects.Add(ptype);
            // The only entry coded Planar.localp.
            ptype.PlanarCode = Planar.localp;
            ptype.Name = "localp";
            ptype.DisplayName = "Local Planar";

            //Parmameters display names..
            _params.Add("stdparll1", ResourceMgr.Instance.GetString("StandardParallel1"));
            // Labels come from the FGDC resource strings. A missing resource gives an empty label
            // rather than an exception, because ResourceMgr.GetString turns null into
            // String.Empty.
            _params.Add("stdparll2", ResourceMgr.Instance.GetString("StandardParallel2"));
            _params.Add("longcm", ResourceMgr.Instance.GetString("LongitudeofCentralMeridian2"));
            _params.Add("latprjo", ResourceMgr.Instance.GetString("LatitudeofProjectionOrigin2"));
            _params.Add("feast", ResourceMgr.Instance.GetString("FalseEasting2"));
            _params.Add("fnorth", ResourceMgr.Instance.GetString("FalseNorthing2"));
            _params.Add("sfequat", ResourceMgr.Instance.GetString("ScaleFactoratEquator2"));
            _params.Add("heightpt", ResourceMgr.Instance.GetString("HeightofPerspectivePointAboveSurface2"));
            _params.Add("longpc", ResourceMgr.Instance.GetString("LongitudeofProjectionCenter2"));
            _params.Add("latprjc", ResourceMgr.Instance.GetString("LatitudeofProjectionCenter2"));
            _params.Add("sfctrlin", ResourceMgr.Instance.GetString("ScaleFactoratCenterLine2"));
            _params.Add("obqlazim", ResourceMgr.Instance.GetString("ObliqueLineAzimuth2"));
            _params.Add("azimangl", ResourceMgr.Instance.GetString("AzimuthalAngle2"));
            _params.Add("azimptl", ResourceMgr.Instance.GetString("AzimuthMeasurePointLongitude2"));
            _params.Add("obqlpt", ResourceMgr.Instance.GetString("ObliqueLinePoint2"));
            _params.Add("obqllat", ResourceMgr.Instance.GetString("ObliqueLineLatitude2"));
            _params.Add("obqllong", ResourceMgr.Instance.GetString("ObliqueLineLongitude2"));
            _params.Add("svlong", ResourceMgr.Instance.GetString("StraightVerticalLongitudefromPole2"));
            _params.Add("sfprjorg", ResourceMgr.Instance.GetString("ScaleFactoratProjectionOrigin2"));
            _params.Add("landsat", ResourceMgr.Instance.GetString("LandsatNumber2"));
            _params.Add("pathnum", ResourceMgr.Instance.GetString("PathNumber2"));
            _params.Add("sfctrmer", ResourceMgr.Instance.GetString("ScaleFactoratCentralMeridian2"));
            _params.Add("otherprj", ResourceMgr.Instance.GetString("OtherProjectionDefinition2"));
            _params.Add("utmzone", ResourceMgr.Instance.GetString("UTMZoneNumber2"));
            // Last label; every key looked up through GetParamDisplayName must appear in this
            // block.
            _params.Add("upszone", ResourceMgr.Instance.GetString("UPSZoneIdentifier2"));


        }

        /// <summary>
        /// Gets the list of all supported projections.
        /// </summary>
        public List<ProjectionType> Projects { get { return _projects; } }

        /// <summary>
        /// Gets the projection type object by Display Name.
        /// </summary>
        /// <param name="displayName"></param>
        /// <returns></returns>
        public ProjectionType GetProjectByDisplayName(string displayName)
        {
            // Linear scan, first match wins. The two-argument string.Compare is case-sensitive, so
            // "mercator" does not match. For example, "Mercator" returns the entry at index 8,
            // after albers through lambertc.
            for (int i = 0; i < _projects.Count; i++)
                if (string.Compare(_projects[i].DisplayName, displayName) == 0) return _projects[i];

            // Returned when nothing matches, including a null argument, since every stored display
            // name is non-null and so never compares equal to null.
            return null;

        }

        /// <summary>
        /// Gets the display name of the given parameter.
        /// </summary>
        /// <param name="param"></param>
        /// <returns></returns>
        public string GetParamDisplayName(string param)
        {
            string displayName;
            // TryGetValue throws ArgumentNullException for a null key. For a known key such as
            // feast, it returns the FalseEasting2 resource string.
            if (_params.TryGetValue(param, out displayName)) return displayName;
            else
            {
                // An unknown key raises a plain Exception whose message is the ParameterNotFound
                // resource with the key inserted at {0}. If that resource is missing, the format
                // string is empty and so is the message.
                throw new Exception(string.Format(ResourceMgr.Instance.GetString("ParameterNotFound"), param));
            }

        }
    }
}
