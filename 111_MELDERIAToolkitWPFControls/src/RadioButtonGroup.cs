/*
 * Selector whose look comes from a default style keyed to its own type. Each item is wrapped in a
 * ListBoxItem whose content binds to DisplayMemberPath. Orientation (horizontal by default) and
 * RadioButtonMargin (5 left and right by default) are dependency properties for that style to
 * read.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;

namespace MELDERIA.Toolkit.WPF.Controls
{
    [TemplatePart(Name = "RadioButtonGroup", Type = typeof(RadioButtonGroup))]
    public class RadioButtonGroup : Selector
    {
        /// <summary>
        /// Exposes the instance hash code as a bindable read-only property.
        /// </summary>
        public int HashCode { get { return GetHashCode(); } }

        public static readonly DependencyProperty OrientationProperty =
            DependencyProperty.Register("Orientation", typeof(Orientation), typeof(RadioButtonGroup), new PropertyMetadata(Orientation.Horizontal));

        public static readonly DependencyProperty RadioButtonMarginProperty =
            DependencyProperty.Register("RadioButtonMargin", typeof(Thickness), typeof(RadioButtonGroup), new PropertyMetadata(new Thickness(5, 0, 5, 0)));

        static RadioButtonGroup()
        {
            // Points the default style lookup at this type, so the theme style for
            // RadioButtonGroup applies.
            DefaultStyleKeyProperty.OverrideMetadata(typeof(RadioButtonGroup), new FrameworkPropertyMetadata(typeof(RadioButtonGroup)));
        }

        protected override DependencyObject GetContainerForItemOverride()
        {
            ListBoxItem item = new ListBoxItem();
            // The binding path is DisplayMemberPath, resolved against the container's data
            // context, which the Selector sets to the item.
            item.SetBinding(ContentControl.ContentProperty, DisplayMemberPath);

            return item;
        }

        [Description("Ausrichtung der RadioButtons")]
        [Category("Layout")]
        public Orientation Orientation
        {
            get { return (Orientation)GetValue(OrientationProperty); }
            set { SetValue(OrientationProperty, value); }
        }

        [Description("Äußerer Rand der einzelnen RadioButtons")]
        [Category("Layout")]
        public Thickness RadioButtonMargin
        {
            get { return (Thickness)GetValue(RadioButtonMarginProperty); }
            set { SetValue(RadioButtonMarginProperty, value); }
        }
    }
}
