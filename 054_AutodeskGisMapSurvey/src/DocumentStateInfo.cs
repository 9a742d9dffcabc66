/*
 * Tracks layer state for one document in two tables that share LayerStateInfo entries: one table
 * is keyed by layer object id, the other by survey engine hash code. An entry linked to both a
 * layer and an engine is stored under both keys, so removing it through either key drops both.
 * Layers added on their own never replace an entry that belongs to an engine.
 */
using System;
using System.Collections;

namespace Autodesk.Gis.Map.Survey
{
    internal class DocumentStateInfo
    {
        public DocumentStateInfo()
        {
        }

        public bool IsEmpty
        {
            get{ return (m_layers.Count == 0 && m_surveyEngines.Count == 0); }
        }

        public string ActiveFeatureSourceName
        {
            get { return m_activeFeatureSourceName; }
            set { m_activeFeatureSourceName = value; }
        }

        public Hashtable Layers
        {
            get { return m_layers;}        
        }

        public Hashtable SurveyEngines
        {
            get { return m_surveyEngines;}                   
        }       

        /// <summary>
        /// Removes the engine's entry and, when that entry names a layer, the matching layer entry
        /// as well; an unknown engine is ignored.
        /// </summary>
        public void RemoveLayerStateInfo(SurveyEngine eng)
        {
            if (eng == null)
                return;

            int engineHashCode = eng.GetHashCode();

            LayerStateInfo layerInfo = m_surveyEngines[engineHashCode] as LayerStateInfo;
            if (layerInfo != null)
            {
                if (!String.IsNullOrEmpty(layerInfo.LayerId))
                    m_layers.Remove(layerInfo.LayerId);

                m_surveyEngines.Remove(engineHashCode);
            }
        }

        /// <summary>
        /// A SurveyEngineId of 0 marks an entry with no engine, so the engine table is touched only
        /// for a nonzero id.
        /// </summary>
        public void RemoveLayerStateInfo(Platform.AcMapLayer layer)
        {
            if (layer == null)
                return;

            string layerId = layer.GetObjectId();

            LayerStateInfo layerInfo = m_layers[layerId] as LayerStateInfo;
            if (layerInfo != null)
            {
                m_layers.Remove(layerId);

                if (layerInfo.SurveyEngineId != 0)
                    m_surveyEngines.Remove(layerInfo.SurveyEngineId);
            }
        }

        public void AddNewLayerStateInfo(SurveyEngine eng)
        {
            if (eng == null)
                return;

            LayerStateInfo lsi = null;
            int engineHashCode = eng.GetHashCode();

            // If the engine was already tracked under another layer, that old layer key is dropped
            // before the new entry is stored, so it does not linger pointing at this engine.
            LayerStateInfo tempLayerInfo = m_surveyEngines[engineHashCode] as LayerStateInfo;
            if (tempLayerInfo != null && !String.IsNullOrEmpty(tempLayerInfo.LayerId))
                m_layers.Remove(tempLayerInfo.LayerId);

            // An engine without a layer is tracked only in the engine table, with no layer id and
            // visibility false.
            if (eng.SurveyLayer == null)
            {
                lsi = new LayerStateInfo(engineHashCode);
            }
            else
            {
                string layerId = eng.SurveyLayer.GetObjectId();
                lsi = new LayerStateInfo(eng.SurveyLayer.Visible, layerId, engineHashCode);
                m_layers[layerId] = lsi;
            }

            m_surveyEngines[engineHashCode] = lsi;
        }


        public void AddNewLayerStateInfo(Platform.AcMapLayer layer)
        {
            if (layer == null)
                return;

            string layerId = layer.GetObjectId();
            LayerStateInfo layerInfo = m_layers[layerId] as LayerStateInfo;
            // An existing entry created for an engine is kept, so the engine link survives; a
            // plain layer entry is replaced with the layer's current visibility.
            if (layerInfo == null || layerInfo.SurveyEngineId == 0)
                m_layers[layerId] = new LayerStateInfo(layer.Visible, layerId);        
        }

        public LayerStateInfo this[Platform.AcMapLayer layer]
        {
            get
            {
                if (layer == null)
                    return null;

                return m_layers[layer.GetObjectId()] as LayerStateInfo;                
            }
        }

        public LayerStateInfo this[SurveyEngine eng]
        {
            get
            {
                if (eng == null)
                    return null;

                return m_surveyEngines[eng.GetHashCode()] as LayerStateInfo;
            }
        }
        

        Hashtable m_layers = new Hashtable();
        Hashtable m_surveyEngines = new Hashtable();      
        string    m_activeFeatureSourceName = String.Empty;
    }
}
