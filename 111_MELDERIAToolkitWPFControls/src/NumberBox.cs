using System;
using System.Windows;
using System.Windows.Controls;

namespace MELDERIA.Toolkit.WPF.Controls
{
	/// <summary>
	/// Represents a control that can be used to display a number.
	/// </summary>
	public class NumberBox : Control
	{
		/// <summary>
		/// Text and Value update each other. The two flags below stop either update from
		/// re-entering the other.
		/// </summary>
		public string Text
		{
			get { return (string)GetValue(TextProperty); }
			set { SetValue(TextProperty, value); }
		}

		// Using a DependencyProperty as the backing store for Text.  This enables animation, styling, binding, etc...
		public readonly static DependencyProperty TextProperty = DependencyProperty.Register(nameof(Text), typeof(string), typeof(NumberBox), new PropertyMetadata(OnTextChanged));

		static void OnTextChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
		{
			(d as NumberBox)!.UpdateValueFromText();
		}

		bool _isUpdatingText;

		/// <summary>
		/// Die enthaltene Nummer
		/// </summary>
		public double Value
		{
			get { return (double)GetValue(ValueProperty); }
			set { SetValue(ValueProperty, value); }
		}

		// Using a DependencyProperty as the backing store for Value.  This enables animation, styling, binding, etc...
		public readonly static DependencyProperty ValueProperty =
			DependencyProperty.Register(nameof(Value), typeof(double), typeof(NumberBox), new FrameworkPropertyMetadata(OnValueChanged) { BindsTwoWayByDefault = true });

		static void OnValueChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
		{
			(d as NumberBox)!.OnValueChanged();
		}

		void OnValueChanged()
		{
			// While Value is set from parsed text, this still runs and rewrites Text in canonical
			// form, so typing "007" shows "7".
			if (_isUpdatingValue is false)
			{
				_isUpdatingValue = true;

				if (!(_isUpdatingText && Double.IsNaN(Value)))
					UpdateTextFromValue();
				// OldValue is always default(double), 0, so handlers can rely only on NewValue.
				RaiseEvent(new RoutedPropertyChangedEventArgs<double>(default, Value, ValueChangedEvent));

				_isUpdatingValue = false;
			}
		}

		/// <summary>
		/// Identifies the <see cref="ValueChanged"/> routed event.
		/// </summary>
		public static readonly RoutedEvent ValueChangedEvent =
			EventManager.RegisterRoutedEvent(nameof(ValueChanged), RoutingStrategy.Bubble, typeof(RoutedPropertyChangedEventHandler<double>), typeof(NumberBox));

		/// <summary>
		/// Occurs when the <see cref="NumberBox.Value"/> has changed
		/// </summary>
		public event RoutedPropertyChangedEventHandler<double> ValueChanged
		{
			add { AddHandler(ValueChangedEvent, value); }
			remove { RemoveHandler(ValueChangedEvent, value); }
		}

		static NumberBox()
		{
			FrameworkElement.DefaultStyleKeyProperty.OverrideMetadata(typeof(NumberBox), new FrameworkPropertyMetadata(typeof(NumberBox)));
		}

		/// <summary>
		/// Formats the value as a string.
		/// </summary>
		protected virtual string Format(double value)
		{
			// Format and TryParse both use the current culture. Override them together so a value
			// survives the text round trip.
			return value.ToString();
		}

		/// <summary>
		/// Applies the template to this element.
		/// </summary>
		public override void OnApplyTemplate()
		{
			base.OnApplyTemplate();

			// Pushes the initial Value into Text and raises ValueChanged once after templating.
			OnValueChanged();
		}

		/// <summary>
		/// Parses the specified text.
		/// </summary>
		protected virtual bool TryParse(string text, out double value)
		{
			return Double.TryParse(text, out value);
		}

		/// <summary>
		/// Updates the formatted <see cref="Text"/> from the <see cref="Value"/> property.
		/// </summary>
		protected virtual void UpdateTextFromValue()
		{
			Text = Format(Value);
		}

		bool _isUpdatingValue;
		void UpdateValueFromText()
		{
			if (!_isUpdatingText && !_isUpdatingValue)
			{
				_isUpdatingText = true;

				if (String.IsNullOrEmpty(Text))
				{
					// Empty text means "no number" and is stored as NaN.
					Value = Double.NaN;
				}
				else
				{
					if (TryParse(Text, out double value))
					{
						Value = value;
					}
					else
					{
						// Text that cannot be parsed is replaced with the formatted current Value.
						UpdateTextFromValue();
					}
				}

				_isUpdatingText = false;
			}
		}
	}
}
