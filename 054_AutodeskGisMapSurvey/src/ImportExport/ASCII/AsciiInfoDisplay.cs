/*
 * Holds one fixed text for display: the constructor stores it and the read-only AsciiInfo property
 * returns it, tagged with category and description attributes for property grids.
 */
using System.ComponentModel;

namespace Autodesk.Gis.Map.Survey.ImportExport.ASCII
{
    class AsciiInfoDisplay
    {
        public AsciiInfoDisplay(string formatInfo)
        {
            this.formatInfo = formatInfo;
        }

        [CategoryAttribute("ASCII"), DescriptionAttribute("ASCII file format.")]
        public string AsciiInfo
        {
            get
            {
                return formatInfo;
            }
        }

        #region Private Fields

        private string formatInfo;

        #endregion
    }
}
