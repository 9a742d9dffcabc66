using System.Windows;
using System.ComponentModel;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.Spatial.Studio.UI;

namespace Autodesk.Map.Ribbon
{
    // This class is to hold the definition of the two-dimensional (or Quadruple, to be exact) 
    // radio buttons: 
    //      1. Vector Scale Range
    //              |___  Symbol for "featureType"
    //                      |___ Simple Symbol "defName"
    // 
    // -------  Slightly help-to-understand-it structure visualization  -------
    //   ________________
    //  /   C# project  /
    //  ¯¯¯¯¯¯¯¯¯¯¯¯¯¯¯ /   one pattern for "Style Tab"
    //        |
    //        |__ StyleTabContext
    //                 |__ StyleTabStylePanelContext
    //                          |__ Radio Buttons for "Vector Scale Range", saved in pannelContext.VecScaleRangeContext
    //                          |__ Radio Buttons for "Symbol of featureType", saved in pannelContext.SymbolTypeButtonContext
    //                          |__ Radio Buttons for "Simple Symbol defName", built in this class
    public class SimpleSymbolDefinitionContext : DependencyObject, INotifyPropertyChanged
    {
        #region Constructors

        /// <summary>
        /// Side effect: makes mgVM the selected instance of ownerRule, which must not be null.
        /// </summary>
        public SimpleSymbolDefinitionContext( string name
                                            , GeometryContextType type
                                            , SymbolInstanceViewModel mgVM
                                            , CompositeRuleViewModel ownerRule
                                            , SymbolEditingPanelContext editingPanel
                                            , StyleTabPanelContextBase parentRibbonPanel
                                            , int index )
        {
            this.Name = name; 
            this.GeometryType = type;
            this.MgSymboInstVM = mgVM; 

            ownerRule.SelectedInstance = this.MgSymboInstVM;
            

            this.HoldingRibbonPanel = parentRibbonPanel;
            this.EditingPanelContext = editingPanel; 

            this.Index = index;
        }

        #endregion

        #region Properties

        public SymbolEditingPanelContext EditingPanelContext { get; private set; }

        public StyleTabPanelContextBase HoldingRibbonPanel { get; private set; }

        /// <summary>
        /// This property is to hold "checked-state" of radio buttons dynamically rendered by XAML-DataTemplate.
        /// Technically: It is the underlying DependencyProperty for XAML's two way data binding.
        /// </summary>
        public bool IsChecked 
        {
            get { return (bool)GetValue( IsCheckedProperty ); }

            set 
            {
                // Must be read before SetValue. A dependency property does not call its change
                // callback when the value stays the same.
                bool sameOld = ( IsChecked == value ) ? true : false;

                try
                {
                    SetValue( IsCheckedProperty, value );
                }
                catch( System.Exception )
                {
                    return;
                }

                if( sameOld == true ) // value is unchanged, so the changed-callback has not run
                {
                    // Checked-event: Update Related Critical Information to "StyleRibbonInfoAccessor"
                    if( value == true ) // avoid promt of StyleRibbonInfoAccessor.CurrentSymbolRuleVM when unchecking
                        UpdateSymbolEditingRelatedInformation( this );
                }
            }
        }

        public string Name { get; private set; }

        public GeometryContextType GeometryType { get; private set; }
        /// <summary>
        /// Position passed to StyleRibbonInfoAccessor as the current symbol or label index.
        /// </summary>
        public int Index { get; private set; }

        public SymbolInstanceViewModel MgSymboInstVM { get; private set; }

        #endregion

        #region Methods

        // Callback of the IsChecked dependency property: updates the symbol editing information
        // when the radio button becomes checked.
        private static void OnIsCheckedChanged( DependencyObject d, DependencyPropertyChangedEventArgs e )
        {
            SimpleSymbolDefinitionContext context = d as SimpleSymbolDefinitionContext;
            if( context == null )
                return;

            if( (bool)e.NewValue == false ) // avoid promt of StyleRibbonInfoAccessor.CurrentSymbolRuleVM when unchecking
                return;


            UpdateSymbolEditingRelatedInformation( context );
        }

        /// <summary>
        /// Selection order: the index goes into the accessor first, then the editing panel content,
        /// the rule view model and the panel visibility. Both Update methods check IsChecked, which
        /// already reads true inside the change callback. HoldingRibbonPanel must be non-null here.
        /// </summary>
        private static void UpdateSymbolEditingRelatedInformation( SimpleSymbolDefinitionContext context )
        {
            if( context.HoldingRibbonPanel.VecScaleRangeContext.IsForLabel )
                StyleRibbonInfoAccessor.SetCurrentLabelIndexSelection( GeometryTypeButtonContext.CurrentGeomType, context.Index ); 
            else
                StyleRibbonInfoAccessor.SetCurrentSymbolIndexSelection( GeometryTypeButtonContext.CurrentGeomType, context.Index ); 
            
            context.UpdateSymbolEditingPanelContent();

            context.RegisterCurrentSymbolInstance(); // sychronize the proper CompositeRuleViewModel in accessor (e.g. CurrentSymbolRuleVM/CurrentLabelRuleVM)

            context.UpdateSymbolEditingPanelVisibility(); // StyleTabPanelContextBase.SymbolEditingPanelContext/SymbolEditingWindow
        }

        /// <summary>
        /// To ensure the visibility of "StyleTabPanelContextBase.SymbolEditingWindow" based on UI status. 
        /// </summary>
        public void UpdateSymbolEditingPanelVisibility()
        {
            if( this.HoldingRibbonPanel == null )
                return;

            if( this.IsChecked )
                this.HoldingRibbonPanel.UpdateSymbolEditingPanel( this.GeometryType );
        }

        /// <summary>
        /// Register the reflection from "simple symbol" to "composite rule".
        /// </summary>
        public virtual void RegisterCurrentSymbolInstance()
        {
            // The base version always writes CurrentSymbolRuleVM; it is virtual so a derived
            // context can register differently.
            StyleRibbonInfoAccessor.CurrentSymbolRuleVM = this.MgSymboInstVM.CompositeRuleViewModel;
        }


        /// <summary>
        /// This method should get called before the symbol editing panel shows up.
        /// </summary>
        public void UpdateSymbolEditingPanelContent()
        {
            if( this.EditingPanelContext != null && this.IsChecked )
                this.EditingPanelContext.SelectedSimpleSymbolDefinition = this;
        }
        #endregion

        #region INotifyPropertyChanged's Implementation

        /// <summary>
        /// Defaults to false. OnIsCheckedChanged runs only when the stored value actually changes.
        /// </summary>
        public static readonly DependencyProperty IsCheckedProperty = DependencyProperty.Register( "IsChecked",
                                                                                typeof( bool ),
                                                                                typeof( SimpleSymbolDefinitionContext ),
                                                                                new FrameworkPropertyMetadata( false,
                                                                                                               new PropertyChangedCallback( OnIsCheckedChanged ) ) );

        public event PropertyChangedEventHandler PropertyChanged;

        private void NotifyPropertyChange( string propName )
        {
            if( this.PropertyChanged != null )
                this.PropertyChanged( this, new PropertyChangedEventArgs( propName ) );
        }

        #endregion
    }
}
