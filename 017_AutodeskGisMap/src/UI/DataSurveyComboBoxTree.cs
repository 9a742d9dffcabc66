/*
 * Extends the layer tree so survey-point data names can be found and shown. FindTreeNode passes
 * every other kind of name to the base lookup. For survey points it walks down from the survey
 * root node through feature source, project and survey to a point node, which is chosen by the
 * name's point group and ShowUnclassifiedPoints flag. Setting SelectedDataName lets the base
 * select first, then opens the chosen feature source's branch under the survey root and closes its
 * sibling sources.
 */
using System;
using System.Runtime.CompilerServices;
using System.Resources;
using System.Windows.Forms;
using Autodesk.Gis.Map.Platform;

namespace Autodesk.Gis.Map.UI
{
	public class DataSurveyComboBoxTree : DataLayerComboBoxTree
	{
        public DataSurveyComboBoxTree(int treeWidth, int treeHeight) : base(treeWidth, treeHeight)
		{
		}

        /// <summary>
        /// Create a new instance of this control.
        /// Treewidth is default (= combobox width)
        /// TreeHeight is set to 256
        /// </summary>
        public DataSurveyComboBoxTree() : this(0, 256)
        {
        }

        public override TreeNode FindTreeNode(QualifiedDataName qdn)
		{
			if (qdn == null)
			{
				return null;
			}

			// Survey names take the path below; all other kinds use the base lookup.
			if (qdn.DataNameType != QualifiedDataName.Type.keSurveyPoints)
			{
				return base.FindTreeNode(qdn);
			}

			TreeNode pFeatSrcNode = null;
			TreeNode pSurveyRootNode = FindChildNode(Nodes, m_surveyPointsLabel);
			if (pSurveyRootNode != null)
			{
				pFeatSrcNode = FindChildNode(pSurveyRootNode.Nodes, qdn.FeatureSource);
				if (pFeatSrcNode != null)
				{
					TreeNode point_sampleDataNode = null;					
					SurveyPointsDataName pSurveyPointsDataName = qdn as SurveyPointsDataName;
					// The levels are tried in the order project, survey, point node, and a missing
					// level moves the point-node search one level up rather than failing. For
					// example, with PointGroup empty, ShowUnclassifiedPoints true, project P found
					// and survey S missing, the result is P's unclassified-points child.
					TreeNode pProjNode = FindChildNode(pFeatSrcNode.Nodes, pSurveyPointsDataName.Project);
					if (pProjNode != null)
					{
						TreeNode pSurveyNode = FindChildNode(pProjNode.Nodes, pSurveyPointsDataName.Survey);
						if (pSurveyNode != null)
						{
							// A non-empty point group wins over the flag. Without one, the flag
							// picks the unclassified node, and otherwise the all-points node is
							// used.
							if (!MapMgdStringUtils.IsNullOrEmpty(pSurveyPointsDataName.PointGroup))
							{
								var pGroupNode = FindChildNode(pSurveyNode.Nodes, pSurveyPointsDataName.PointGroup);
								if (pGroupNode != null)
								{
									point_sampleDataNode = pGroupNode;
								}
							}
							else
							{
								if (pSurveyPointsDataName.ShowUnclassifiedPoints)
								{
									var pUnclassifiedGroupNode = FindChildNode(pSurveyNode.Nodes, m_surveyUnclassifiedPointsNodeName);
									if (pUnclassifiedGroupNode != null)
									{
										point_sampleDataNode = pUnclassifiedGroupNode;
									}
								}
								else
								{
									var pHistoricDataNode = FindChildNode(pSurveyNode.Nodes, m_surveyAllPointsNodeName);
									if (pHistoricDataNode != null)
									{
										point_sampleDataNode = pHistoricDataNode;
									}
								}
							}
						}
						else
						{
							if (!MapMgdStringUtils.IsNullOrEmpty(pSurveyPointsDataName.PointGroup))
							{
								var pGroupNode = FindChildNode(pProjNode.Nodes, pSurveyPointsDataName.PointGroup);
								if (pGroupNode != null)
								{
									point_sampleDataNode = pGroupNode;
								}
							}
							else
							{
								if (pSurveyPointsDataName.ShowUnclassifiedPoints)
								{
									var pUnclassifiedGroupNode = FindChildNode(pProjNode.Nodes, m_surveyUnclassifiedPointsNodeName);
									if (pUnclassifiedGroupNode != null)
									{
										point_sampleDataNode = pUnclassifiedGroupNode;
									}
								}
								else
								{
									var pHistoricDataNode = FindChildNode(pProjNode.Nodes, m_surveyAllPointsNodeName);
									if (pHistoricDataNode != null)
									{
										point_sampleDataNode = pHistoricDataNode;
									}
								}
							}
						}
					}
					else
					{
						// With no project node, the ungrouped-points node stands in for the
						// unclassified one, and any point group on the name is not looked at.
						if (pSurveyPointsDataName.ShowUnclassifiedPoints)
						{
							var pUngroupedPntNode = FindChildNode(pFeatSrcNode.Nodes, m_surveyUngroupedPointsNodeName);
							if (pUngroupedPntNode != null)
							{
								point_sampleDataNode = pUngroupedPntNode;
							}
						}
						else
						{
							var pHistoricPntNode = FindChildNode(pFeatSrcNode.Nodes, m_surveyAllPointsNodeName);
							if (pHistoricPntNode != null)
							{
								point_sampleDataNode = pHistoricPntNode;
							}
						}
					}
					if (point_sampleDataNode != null)
					{
						return point_sampleDataNode;
					}
				}		
			}	
			// Reached when the root, the feature source or the chosen point node is missing.
			return null;
		}

		public override QualifiedDataName SelectedDataName
		{
			set
			{
				// The base selection is applied first; the steps below only change which survey
				// branches are expanded.
				base.SelectedDataName = value;

			    if (value != null && value.DataNameType == QualifiedDataName.Type.keSurveyPoints)
			    {
			        string strFeatSrc = value.FeatureSource;

			        // An empty feature source leaves the tree as the base left it.
			        if (!MapMgdStringUtils.IsNullOrEmpty(strFeatSrc))
			        {
			            TreeNode pSurveyRootNode = FindChildNode(Nodes, m_surveyPointsLabel);
			            if (pSurveyRootNode != null)
			            {
			                TreeNode pHasNode = FindChildNode(pSurveyRootNode.Nodes, strFeatSrc);

			                if (pHasNode != null)
			                {
			                    pSurveyRootNode.Expand();

			                    pHasNode.ExpandAll();

			                    // Collapses every other feature source under the root so only the
			                    // selected one stays open; each child is compared by its Text.
			                    for (int i = 0; i < pSurveyRootNode.Nodes.Count; i++)
			                    {
			                        TreeNode pNode = pSurveyRootNode.Nodes[i];

			                        if (!MapMgdStringUtils.Equal(pNode.Text, strFeatSrc))
			                        {
			                            pNode.Collapse();
			                        }
			                    }
			                }
			                else
			                {
			                    // A feature source missing from the tree folds the whole survey
			                    // root.
			                    pSurveyRootNode.Collapse();
			                }
			            }
			        }
			    }
			}
		}

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
			    base.Dispose(true);
			}
            else
            base.Dispose(false);
		}
	}
}
