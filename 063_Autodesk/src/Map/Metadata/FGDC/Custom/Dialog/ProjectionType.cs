/*
 * Plain data holder for one projection choice: a Planar code, an internal name, a display name and
 * a list of parameter strings. The values are only stored and returned.
 */
using System;
using System.Collections.Generic;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    internal class ProjectionType
    {
        private Planar _planarCode;
        private String _name;
        private String _displayName;
        private List<String> _parameters;

        /// <summary>
        /// Defaults are Planar.mapproj, empty strings and an empty list, so no property reads null
        /// unless a setter assigns null.
        /// </summary>
        public ProjectionType()
        {
            _planarCode = Planar.mapproj;
            _name = String.Empty;
            _displayName = String.Empty;
            _parameters = new List<string>();
        }

        internal Planar PlanarCode
        {
            get { return _planarCode; }
            set { _planarCode = value; }
        }

        public String Name
        {
            get { return _name; }
            set { _name = value; }
        }

        public String DisplayName
        {
            get { return _displayName; }
            set { _displayName = value; }
        }

        /// <summary>
        /// The getter returns the stored list itself, so callers adding to it change this object;
        /// the setter swaps the whole reference.
        /// </summary>
        public List<String> Parameters
        {
            get { return _parameters; }
            set { _parameters = value; }
        }

    }
}
