// The survey data stores of the data-name tree, as the bulk copy program's source picker (075) adds
// them under its survey label: one node per data store, named like a feature source.
using System.Windows.Forms;

namespace Autodesk.Gis.Map.UI
{
    public partial class DataNameComboBoxTree
    {
        protected FeatureSourceNode AddSurveySource(TreeNodeCollection nodes, string sName, bool showPointGroups, bool showUnclassifiedPoints)
        {
            return AddFeatureSource(nodes, sName);
        }
    }
}
