/*
 * Hands out style editor contexts built around one stored evaluator.
 */
using Autodesk.Spatial.Studio.UI.StyleEditor;
using Autodesk.Gis.UI.ExpressionEditor;
using Autodesk.Gis.UI.StyleEditor;


namespace Autodesk.Spatial.Studio.UI.StyleEditor
{
    public class StyleEditorContextCreator : IStyleEditorContextCreator
    {
        EvaluatorContextBase mainEvaluatorContext;

        public StyleEditorContextCreator(EvaluatorContextBase mainEvaluator, EvaluatorContextBase providerEvaluator)
        {
            mainEvaluatorContext = mainEvaluator;
        }

        /// <summary>
        /// The flag is not consulted, so every new context gets the main evaluator.
        /// </summary>
        public virtual IStyleEditorContext GetNewContext(bool mainEvaluator)
        {
            return new MapStyleEditorContext(mainEvaluatorContext);
        }

        public virtual EvaluatorContextBase MainEvaluatorContext
        {
            get { return mainEvaluatorContext; }
            set { mainEvaluatorContext = value; }
        }

        /// <summary>
        /// Reads and writes the same field as MainEvaluatorContext, so setting either one replaces
        /// the evaluator for both. The constructor's providerEvaluator is not stored.
        /// </summary>
        public virtual EvaluatorContextBase ProviderBasedEvaluatorContext
        {
            get { return mainEvaluatorContext; }
            set { mainEvaluatorContext = value; }
        }
    }
}
