/*
 * Holds the visibility, layer id and engine id stored in the two tables of DocumentStateInfo; an
 * engine id of 0 or a null layer id means no link.
 */
namespace Autodesk.Gis.Map.Survey
{
    internal class LayerStateInfo
    {
        /// <summary>
        /// Engine-only entry: no layer id, and visibility stays false.
        /// </summary>
        public LayerStateInfo(int surveyEngineId)
        {
            m_surveyEngineId = surveyEngineId;
        }

        public LayerStateInfo(bool initialVisibleState, string layerId)
        {
            m_visibleState = initialVisibleState;
            m_layerId = layerId;            
        }

        public LayerStateInfo(bool initialVisibleState, string layerId, int surveyEngineId)
        {
            m_visibleState = initialVisibleState;
            m_layerId = layerId;
            m_surveyEngineId = surveyEngineId;                        
        }

        public bool VisibleState
        {
            get { return m_visibleState;}
            set { m_visibleState = value;}
        }

        public string LayerId
        {
            get { return m_layerId;}
            set { m_layerId = value;}
        }

        public int SurveyEngineId
        {
            get { return m_surveyEngineId;}
        }

        bool   m_visibleState = false;
        string m_layerId = null;
        /// <summary>
        /// Set only by the constructors, since the property has no setter.
        /// </summary>
        int    m_surveyEngineId = 0;
    }
}
