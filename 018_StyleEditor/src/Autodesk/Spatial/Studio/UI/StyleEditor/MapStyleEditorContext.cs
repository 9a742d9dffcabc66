/*
 * Supplies the style editor with its working environment: a utility context that reads feature
 * classes, a style preview context, the expression evaluator it was given, a color picker and a
 * symbol import switch. The constructor builds its own MapUtilityContext and preview context and
 * keeps only the evaluator from the caller, so callers choose the evaluator and the rest is fixed.
 * Color picking and schema reading both go through FdoUtil.
 */
using System.Collections.Generic;
using Autodesk.Gis.UI.ExpressionEditor;
using Autodesk.Gis.UI.StyleEditor;
using Autodesk.Gis.StylePreview;
using Autodesk.Gis.Utility;
using Autodesk.Spatial.Studio.Fdo;
using Autodesk.MapGuide.Studio.Feature;
using System.Drawing;
using System.Collections;

namespace Autodesk.Spatial.Studio.UI.StyleEditor
{
    public partial class MapStyleEditorContext : IStyleEditorContext
    {
        private MapUtilityContext m_utilityContext;
        private EvaluatorContextBase m_expressionEditorContext;

        public MapStyleEditorContext(EvaluatorContextBase evaluator)
        {
            m_utilityContext = new MapUtilityContext();
            m_stylePreviewContext = new MapStylePreviewContext();
            m_expressionEditorContext = evaluator;
        }

        public virtual IUtilityContext UtilityContext
        {
            get { return m_utilityContext; }
        }

        public virtual IStylePreviewContext StylePreviewContext
        {
            get { return m_stylePreviewContext; }
        }

        public virtual EvaluatorContextBase ExpressionEditorContext
        {
            get{return m_expressionEditorContext;}
        }

        public virtual Color InvokeColorPicker(Color colorIn)
        {
            Color colorOut;
            colorOut = Autodesk.Spatial.Studio.Fdo.FdoUtil.ShowColorDialog(colorIn);
            // FdoUtil reports a dismissed dialog as Transparent, and this is turned into
            // Color.Empty, so callers should test for Empty.
            if (colorOut != Color.Transparent)
            {
                return colorOut;
            }
            else  //User cancelled
            {
                return Color.Empty;
            }
        }

        public virtual bool SymbolImportAllowed
        {
            get
            {
                return true;
            }
        }
    }

    public class MapUtilityContext : IUtilityContext
    {
        public MapUtilityContext()
        {
        }

        public virtual List<FeatureClass> GetFeatureClasses(string resourceId)
        {
            int i;
            ArrayList alToGet;
            List<FeatureClass> featureClassesOut = new List<FeatureClass>();
            alToGet = new ArrayList();
            // ReadSchema fills the list, and resourceId plays no part in what it reads. Each entry
            // is cast to FeatureClass, so an entry of any other type throws InvalidCastException.
            // An empty read gives an empty list.
            FdoUtil.ReadSchema(alToGet);

            for (i = 0; i < alToGet.Count; i++)
            {
                featureClassesOut.Add((FeatureClass)alToGet[i]);
            }


            return featureClassesOut;
        }
    }
};
