/*
 * Wraps one string in a settable Content property, left null by the parameterless constructor; the
 * placekey, stratkey, tempkey and themekey lists hold these.
 */
namespace Autodesk.Map.Metadata.FGDC
{
    public class FGDCString
    {
        #region Fields
        private string m_Content;
        #endregion
        #region Contructor
        public FGDCString()
        {
        }

        public FGDCString(string content)
        {
            m_Content = content;
        }
        #endregion

        #region Public methods
        public string Content
        {
            get
            {
                return m_Content;
            }

            set
            {
                m_Content = value;
            }
        }
        #endregion
    }
}
