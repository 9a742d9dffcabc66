/*
 * Models one selectable ribbon panel entry for a WPF list. PanelName and IsSelected are dependency
 * properties, so bindings see changes made through the CLR wrappers or SetValue. RibbonPanelId is
 * a plain field that raises no change notification. RibbonPanelListItemCollection is an observable
 * list of these items and reports additions and removals to bound views.
 */
using System.Windows;

namespace Autodesk.AutoCAD.Customization
{
    public class RibbonPanelListItem : DependencyObject
    {
        public static readonly DependencyProperty PanelNameProperty = DependencyProperty.Register("PanelName", typeof(string), typeof(RibbonPanelListItem), new FrameworkPropertyMetadata(null, 
            FrameworkPropertyMetadataOptions.AffectsMeasure | 
            FrameworkPropertyMetadataOptions.AffectsArrange | 
            FrameworkPropertyMetadataOptions.AffectsParentMeasure | 
            FrameworkPropertyMetadataOptions.AffectsParentArrange | 
            FrameworkPropertyMetadataOptions.Inherits, null));
          
        /// <summary>
        /// Defaults to false, so a new item starts unchecked until IsSelected is set.
        /// </summary>
        public static readonly DependencyProperty IsSelectedProperty = DependencyProperty.Register("IsSelected", typeof(bool), typeof(RibbonPanelListItem), new FrameworkPropertyMetadata(false,
            FrameworkPropertyMetadataOptions.AffectsMeasure | 
            FrameworkPropertyMetadataOptions.AffectsArrange | 
            FrameworkPropertyMetadataOptions.AffectsParentMeasure | 
            FrameworkPropertyMetadataOptions.AffectsParentArrange | 
            FrameworkPropertyMetadataOptions.Inherits, null));
        private string mRibbonPanelId;

        public bool IsSelected
        {
            get
            { 
                return (bool) GetValue(IsSelectedProperty);
            }

            set
            {
                SetValue(IsSelectedProperty, value);
            }
        }

        public string PanelName
        {
            get 
            { 
                return (string) GetValue(PanelNameProperty); 
            }

            set 
            { 
                SetValue(PanelNameProperty, value); 
            }
        }

        public string RibbonPanelId
        {
            get
            {
                return mRibbonPanelId;
            }
            set
            {
                mRibbonPanelId = value;
            }
        }
    }

    public class RibbonPanelListItemCollection : System.Collections.ObjectModel.ObservableCollection<RibbonPanelListItem>
    {

    }
}
