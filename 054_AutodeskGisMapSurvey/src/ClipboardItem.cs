/*
 * Pairs a survey object type with a numeric id; Key returns only the boxed id, so two items with
 * equal ids but different types give equal keys.
 */
using System;

namespace Autodesk.Gis.Map.Survey
{
    public class ClipboardItem
    {
        public ClipboardItem(SurveyEngineObjectType type, long id)
        {
            m_type = type;
            m_id = id;
        }

        public SurveyEngineObjectType Type
        {
            get { return m_type; }
            set { m_type = value; }
        }

        public long Id
        {
            get { return m_id; }
            set { m_id = value; }
        }

        internal object Key
        {
            get { return m_id; }
        }

        SurveyEngineObjectType m_type;
        long m_id;
    }
}
