/*
 * Keeps the style tab's geometry, style and label panel contexts and brings them in line with the
 * layer that StyleRibbonInfoAccessor reports as current. Two label panel contexts are registered
 * by name, one for vector layers and one for text layers, and the label property chooses between
 * them from the accessor on every read. SynchronizeWithCurrentLayer clears the accessor's current
 * rule view models and selections and passes the vector layer definition and scale range index to
 * each panel. It then moves the ModelChanged subscription to the new layer definition, whose
 * handler forwards symbol definition changes back to the accessor.
 */
using System;
using Autodesk.Windows;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Spatial.Studio.UI;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;

namespace Autodesk.Map.Ribbon
{
    /// <summary>
    /// This class holds all the references to the ribbon panel context objects as the contexts
    /// are responsible for updating the details panel.
    /// </summary>
    public sealed class StyleTabContext
    {
        // two label panels
        // when the tab is activated, the panel that is appropriate for the current layer
        // is returned.
        private StyleTabLabelPanelContext labelPanelForVectorLayer;
        private StyleTabLabelPanelContext labelPanelForTextLayer;

        #region Constructors

        public StyleTabContext()
        {
        }

        #endregion

        #region Properties

        public StyleTabGeometryPanelContext GeometryPanelContext { get; set; }

        public StyleTabStylePanelContext StylePanelContext { get; set; }

        public StyleTabLabelPanelContext LabelPanelContext
        {
            get 
            {
                // A null IsCurrentLayerText counts as not a text layer, so the vector panel is
                // returned.
                if( StyleRibbonInfoAccessor.IsCurrentLayerText != null && StyleRibbonInfoAccessor.IsCurrentLayerText.Value )
                    return this.labelPanelForTextLayer;

                return this.labelPanelForVectorLayer; 
            }
        }

        #endregion

        #region Methods

        public void RegisterNewCreatedLabelPanel( StyleTabLabelPanelContext labelPanel )
        {
            // Names are matched without regard to case, and any other name also lands in the
            // vector slot, replacing the earlier one; labelPanel and its Name must be non-null.
            if( labelPanel.Name.ToLower() == "labelforvector" )
                this.labelPanelForVectorLayer = labelPanel;
            else if( labelPanel.Name.ToLower() == "labelfortext" )
                this.labelPanelForTextLayer = labelPanel;
            else
                this.labelPanelForVectorLayer = labelPanel;
        }

        public void SynchronizeWithCurrentLayer()
        {
            // With no current vector layer definition nothing is reset, so the panels keep their
            // previous state.
            if( StyleRibbonInfoAccessor.CurrentVectorLayerDef == null )
                return;

            // Reset the symbol and label "current view model" --- because they may belong to
            // the old layer.
            StyleRibbonInfoAccessor.CurrentSymbolRuleVM = null;
            StyleRibbonInfoAccessor.CurrentLabelRuleVM = null;

            StyleRibbonInfoAccessor.ClearCurrentSymbolAndLabelIndexSelection(); // also turn off "preferredIndexPick"


            VectorLayerDefinition vld = StyleRibbonInfoAccessor.CurrentVectorLayerDef;

            // The panels receive -1 when the accessor has no current scale range index.
            int sri = -1;
            if( StyleRibbonInfoAccessor.CurrentVectorScaleRangeIndex != null )
                sri = StyleRibbonInfoAccessor.CurrentVectorScaleRangeIndex.Value;

            if( this.StylePanelContext != null )
                this.StylePanelContext.OnCurrentLayerChanged( vld, sri );

            // Read through LabelPanelContext, so only the panel that fits the current layer type
            // is told about the change.
            if( this.LabelPanelContext != null )
                this.LabelPanelContext.OnCurrentLayerChanged( vld, sri );

            if( this.GeometryPanelContext != null )
                this.GeometryPanelContext.OnCurrentLayerChanged( vld, sri );


            // following codes are to listen for the SymbolDefinition (the whole body) change,
            // so that self-defined style "preview" in standalone-editor will get refreshed.
            if( StyleRibbonInfoAccessor.CurrentLayerDef != StyleRibbonInfoAccessor.PreviouslySelectedLayerDef )
            {
                if( StyleRibbonInfoAccessor.PreviouslySelectedLayerDef != null )
                    StyleRibbonInfoAccessor.PreviouslySelectedLayerDef.ModelChanged -= CurrentLayerDef_ModelChanged;

                if( StyleRibbonInfoAccessor.CurrentLayerDef != null )
                {
                    // Removing the handler before adding it keeps a single subscription if it was
                    // already attached to this definition.
                    StyleRibbonInfoAccessor.CurrentLayerDef.ModelChanged -= CurrentLayerDef_ModelChanged;
                    StyleRibbonInfoAccessor.CurrentLayerDef.ModelChanged += CurrentLayerDef_ModelChanged;
                }
            }
        }

        private void CurrentLayerDef_ModelChanged( object sender, EventArgs e )
        {
            bool toSuppressRegen = false;

            System.ComponentModel.PropertyChangedEventArgs propChgInfo = e as System.ComponentModel.PropertyChangedEventArgs;
            if( propChgInfo != null )
            {
                // Property names are compared case-sensitively, and only a change to the whole
                // simple or compound symbol definition sets the flag.
                if( propChgInfo.PropertyName.Equals( "SimpleSymbolDefinition" ) || propChgInfo.PropertyName.Equals( "CompoundSymbolDefinition" ) )
                    StyleRibbonInfoAccessor.IsChangedByRibbonSymbolCombo = true;
            }


            // Regeneration is suppressed when either the current symbol rule view model or the
            // current label rule view model asks for it.
            if( StyleRibbonInfoAccessor.CurrentSymbolRuleVM != null && StyleRibbonInfoAccessor.CurrentSymbolRuleVM.IsSuppressRegen )
                toSuppressRegen = true;

            if( StyleRibbonInfoAccessor.CurrentLabelRuleVM != null && StyleRibbonInfoAccessor.CurrentLabelRuleVM.IsSuppressRegen )
                toSuppressRegen = true;

            StyleRibbonInfoAccessor.NotifySymbolDefChangeOnCurrentLayer( sender, toSuppressRegen );
        }

        #endregion
    }

}
