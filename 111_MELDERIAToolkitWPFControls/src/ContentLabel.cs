/*
 * Presents a header beside content, plus an optional description, and exposes the header's width
 * and docking side as properties for the control template to use; the class itself only declares
 * these properties and selects its own default style.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace MELDERIA.Toolkit.WPF.Controls
{
	[TemplatePart(Name = "PART_Header", Type = typeof(ContentPresenter))]
	[TemplatePart(Name = "Part_Content", Type = typeof(ContentPresenter))]
	public class ContentLabel : HeaderedContentControl
	{
		/// <summary>
		/// Holds any object, as Content does; defaults to null.
		/// </summary>
		public readonly static DependencyProperty DescriptionProperty = DependencyProperty.Register(nameof(Description), typeof(object), typeof(ContentLabel), new PropertyMetadata(null));

        /// <summary>
        /// Beschreibung
        /// </summary>
        [System.ComponentModel.Category("Common")]
        [System.ComponentModel.Description("Inhalt des beschreibenden Feldes")]
        public object Description
        {
			get => GetValue(DescriptionProperty);
			set => SetValue(DescriptionProperty, value);
		}

		/// <summary>
		/// The Width of the Label
		/// </summary>
		public readonly static DependencyProperty LabelWidthProperty = DependencyProperty.Register(nameof(LabelWidth), typeof(double), typeof(ContentLabel), new PropertyMetadata(Double.NaN));

		/// <summary>
		/// The Width of the Label
		/// </summary>
		[System.ComponentModel.Category("Layout")]
		[System.ComponentModel.Description("The Width of the Label")]
		[System.ComponentModel.TypeConverter(typeof(LengthConverter))]
		public double LabelWidth
		{
			// The default is NaN, which WPF layout treats as automatic width; the LengthConverter
			// also accepts Auto or unit strings such as 2cm in XAML.
			get => (double)GetValue(LabelWidthProperty);
			set => SetValue(LabelWidthProperty, value);
		}

		/// <summary>
		/// Location of the Header
		/// </summary>
		public readonly static DependencyProperty OrientationProperty = DependencyProperty.Register(nameof(Orientation), typeof(Dock), typeof(ContentLabel));

		/// <summary>
		/// Location of the Header
		/// </summary>
		[System.ComponentModel.Category("Layout")]
		[System.ComponentModel.Description("Location of the Header.")]
		public Dock Orientation
		{
			// No default is registered, so the value starts as Dock.Left, the first member of
			// Dock.
			get => (Dock)GetValue(OrientationProperty);
			set => SetValue(OrientationProperty, value);
		}

		static ContentLabel()
		{
			// Points the default style key at this type so the theme style written for
			// ContentLabel is used instead of the HeaderedContentControl style.
			FrameworkElement.DefaultStyleKeyProperty.OverrideMetadata(typeof(ContentLabel), new FrameworkPropertyMetadata(typeof(ContentLabel)));
		}
	}
}
