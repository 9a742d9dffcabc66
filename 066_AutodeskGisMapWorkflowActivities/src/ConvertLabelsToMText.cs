/*
 * Converts the labels of a GIS map layer into MText entities placed on a chosen AutoCAD layer, as
 * a step in a map workflow. SubExecute resolves the map layer from SourceLayer. It then finds the
 * matching AutoCAD layer record in a short read transaction. Finally it locks the document and
 * asks the map layer to create the MText. A companion toolbox item gives the activity its
 * localized name in the designer toolbox.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Platform;
using Autodesk.AutoCAD.DatabaseServices;
using System.ComponentModel;
using Autodesk.Gis.Map.Workflow.Activities.TextEditingActivities;
using Autodesk.Gis.Map.Platform.Interop;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Workflow.Activities
{
  [VisibleActivityAttribute(true)]
  [ToolboxItem(typeof(ConvertLabelsToMTextToolboxItem))]
  public class ConvertLabelsToMText : MapSequence
  {
    #region "properties"

    /// <summary>
    /// Backed by SourceLayerProperty so a workflow can bind it; SubExecute passes this name to
    /// Utility.GetMgLayer to get the map layer.
    /// </summary>
    [BindEditorProperty(true, false, true)]
    [MapWorkflowDisplayName("Layer")]
    [BindingRules(typeof(string), "Layer")]
    [MapCategory("Required Input Parameters")]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
    [Browsable(false)]
    [MapWorkflowDescription("NameOfTheGisLayer")]
    public string SourceLayer
    {
      get { return (string)GetValue(SourceLayerProperty); }
      set { SetValue(SourceLayerProperty, value); }
    }


    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
    [Browsable(false)]
    [MapWorkflowDescription("SelectionScopeDesc")]
    [MapCategory("Required Input Parameters")]
    [MapWorkflowDisplayName("SelectionScope")]
    public SelectionScopeEnum SelectionScope
    {
      // Unlike the layer properties, this is a plain field and not a dependency property, so it
      // cannot be bound.
      get { return selectionScope; }
      set { selectionScope = value; }
    }
    #endregion


    #region ConvertLabelsToMText member variables
    private SelectionScopeEnum selectionScope;
    #endregion
    #region "Dependency Property Registration"
    public static DependencyProperty SourceLayerProperty =
      DependencyProperty.Register("SourceLayer", typeof(string), typeof(ConvertLabelsToMText));
    #endregion

    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
    [Browsable(false)]
    [MapWorkflowDescription("AutoCADLayerDesc")]
    [Editor(typeof(AutoCADLayerUIEditor), typeof(UITypeEditor))]
    [MapWorkflowDisplayName("AutoCADLayer")]
    [MapCategory("Required Input Parameters")]
    public string AutoCADLayer
    {
      get { return (string)GetValue(AutoCADLayerProperty); }
      set { SetValue(AutoCADLayerProperty, value); }
    }

    public static DependencyProperty AutoCADLayerProperty =
      DependencyProperty.Register("AutoCADLayer", typeof(string), typeof(ConvertLabelsToMText));

    public ConvertLabelsToMText()
    {
      this.InitializeComponent();
      this.DisplayName = LocalizedStrings.GetString("ConvertLabelsToMText");
    }

    /// <summary>
    /// Runs the base sequence first, then does the conversion; the layer id found in the
    /// transaction is reused after the transaction closes.
    /// </summary>
    protected override void SubExecute(ActivityExecutionContext executionContext)
    {
      base.SubExecute(executionContext);
      OSGeo.MapGuide.MgLayerBase mgLayerBase = Utility.GetMgLayer(this.SourceLayer);
      AcMapDisplayManagementService.GetDMElementFromLayer(mgLayerBase);
      ObjectId idd = ObjectId.Null;
      using (Transaction trans = Util.QuadatorEditor.Document.TransactionManager.StartTransaction())
      {
        LayerTable lyrTable = (LayerTable)trans.GetObject(Util.QuadatorEditor.Document.Database.LayerTableId, OpenMode.ForRead);
        // Each layer record is opened and its Name compared with AutoCADLayer by exact,
        // case-sensitive string equality.
        IEnumerable<ObjectId> ids = from ObjectId oid in lyrTable
                                    where ((trans.GetObject(oid, OpenMode.ForRead) as LayerTableRecord).Name == this.AutoCADLayer)
                                    select oid;
        // If no layer name matches, First throws InvalidOperationException and the activity stops
        // before any MText is created.
        idd = ids.First<ObjectId>();
        trans.Commit();
      }
      // The document lock is held for as long as the map layer writes MText into the drawing.
      using (Util.QuadatorEditor.Document.LockDocument())
      {
        (mgLayerBase as AcMapLayer).CreateMTextForLabels(idd, SelectionScopeEnum.LabelsWithinView == this.SelectionScope);
      }
    }

    [System.Diagnostics.DebuggerNonUserCode]
    private void InitializeComponent()
    {
      this.Name = "ConvertLabels";
    }
  }

  public class ConvertLabelsToMTextToolboxItem : System.Workflow.ComponentModel.Design.ActivityToolboxItem
  {
    /// <summary>
    /// Sets the same localized display name as the activity constructor, so the toolbox entry and
    /// the placed activity match.
    /// </summary>
    public ConvertLabelsToMTextToolboxItem(Type type)
      : base(type)
    {
      this.DisplayName = LocalizedStrings.GetString("ConvertLabelsToMText");
    }
  }
}
