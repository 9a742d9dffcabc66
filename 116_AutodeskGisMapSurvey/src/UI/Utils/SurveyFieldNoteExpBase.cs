/*
 * Wraps a SurveyFieldNoteExp array in a bounds-checked, read-only indexer that a property grid
 * shows as an expandable object.
 */
using System.ComponentModel;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
    [TypeConverter(typeof(ExpandableObjectConverter))]
    internal class SurveyFieldNoteExpBase
    {
        #region Constructor

        public SurveyFieldNoteExpBase(SurveyFieldNoteExp[] arr)
        {
            m_arr = arr;
        }
        #endregion

        #region Implementation

        [Browsable(false)]
        public SurveyFieldNoteExp this[int nIdx]
        {
            get
            {
                // An index of -1 or Length returns null instead of throwing, but m_arr must not be
                // null.
                if (nIdx >= 0 && nIdx < m_arr.Length)
                    return m_arr[nIdx];
                return null;
            }
        }

        private SurveyFieldNoteExp[] m_arr;
        #endregion
    }
}
