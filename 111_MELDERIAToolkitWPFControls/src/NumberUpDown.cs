/*
 * Extends NumberBox with step buttons, arrow keys and the mouse wheel, each adding Change to Value
 * or subtracting it, and keeps Value within optional Minimum and Maximum bounds. Clamping runs
 * when a bound changes and before every text refresh, because the base class formats Value through
 * UpdateTextFromValue, which this class overrides. CanIncrement and CanDecrement are recomputed at
 * the same points so a template can disable a button at its bound.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;

namespace MELDERIA.Toolkit.WPF.Controls
{
	[TemplatePart(Name = PART_InputBox, Type = typeof(TextBox))]
	[TemplatePart(Name = PART_DownSpinButton, Type = typeof(ButtonBase))]
	[TemplatePart(Name = PART_UpSpinButton, Type = typeof(ButtonBase))]
	public class NumberUpDown : NumberBox
	{
		/// <summary>
		/// The template must name its elements exactly with these strings; a missing element leaves
		/// that input unhooked.
		/// </summary>
		const string PART_InputBox = "InputBox";
		const string PART_DownSpinButton = "DownSpinButton";
		const string PART_UpSpinButton = "UpSpinButton";

		/// <summary>
		/// Change Amount
		/// </summary>
		public double Change
		{
			get { return (double)GetValue(ChangeProperty); }
			set { SetValue(ChangeProperty, value); }
		}

		/// <summary>
		/// Step added or subtracted per click, key press or wheel notch; defaults to 1.
		/// </summary>
		public readonly static DependencyProperty ChangeProperty = DependencyProperty.Register(nameof(Change), typeof(double), typeof(NumberUpDown), new PropertyMetadata(1.0));

		public bool CanDecrement
		{
			get { return (bool)GetValue(CanDecrementProperty); }
			set { SetValue(CanDecrementProperty, value); }
		}

		// Using a DependencyProperty as the backing store for CanDecrement.  This enables animation, styling, binding, etc...
		public readonly static DependencyProperty CanDecrementProperty =
			DependencyProperty.Register(nameof(CanDecrement), typeof(bool), typeof(NumberUpDown));

		public bool CanIncrement
		{
			get { return (bool)GetValue(CanIncrementProperty); }
			set { SetValue(CanIncrementProperty, value); }
		}

		// Using a DependencyProperty as the backing store for CanIncrement.  This enables animation, styling, binding, etc...
		public readonly static DependencyProperty CanIncrementProperty =
			DependencyProperty.Register(nameof(CanIncrement), typeof(bool), typeof(NumberUpDown));

		/// <summary>
		/// Maximum of the number.
		/// </summary>
		public double? Maximum
		{
			get { return (double?)GetValue(MaximumProperty); }
			set { SetValue(MaximumProperty, value); }
		}

		// Using a DependencyProperty as the backing store for Maximum.  This enables animation, styling, binding, etc...
		public readonly static DependencyProperty MaximumProperty = DependencyProperty.Register(nameof(Maximum), typeof(double?), typeof(NumberUpDown), new PropertyMetadata(OnMaximumChanged));

		static void OnMaximumChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
		{
			(d as NumberUpDown)!.OnMaximumChanged();
		}

		/// <summary>
		/// A bound that moves past the current value pulls the value in, and then the button flags
		/// are refreshed against the new bound.
		/// </summary>
		void OnMaximumChanged()
		{
			CoerceValue();
			UpdateSpinButtonEnabled();
		}

		/// <summary>
		/// Minimum of the number.
		/// </summary>
		public double? Minimum
		{
			get { return (double?)GetValue(MinimumProperty); }
			set { SetValue(MinimumProperty, value); }
		}

		// Using a DependencyProperty as the backing store for Minimum.  This enables animation, styling, binding, etc...
		public readonly static DependencyProperty MinimumProperty = DependencyProperty.Register(nameof(Minimum), typeof(double?), typeof(NumberUpDown), new PropertyMetadata(OnMinimumChanged));

		static void OnMinimumChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
		{
			(d as NumberUpDown)!.OnMinimumChanged();
		}

		void OnMinimumChanged()
		{
			CoerceValue();
			UpdateSpinButtonEnabled();
		}

		static NumberUpDown()
		{
			FrameworkElement.DefaultStyleKeyProperty.OverrideMetadata(typeof(NumberUpDown), new FrameworkPropertyMetadata(typeof(NumberUpDown)));
		}

		/// <summary>
		/// Lifted comparisons with a null bound are false, as are comparisons involving NaN, so an
		/// unset bound or a NaN value leaves Value unchanged. With Maximum 10 and Value 12, Value
		/// becomes 10.
		/// </summary>
		void CoerceValue()
		{
			if (Value > Maximum)
			{
				Value = Maximum.Value;
			}
			else if (Value < Minimum)
			{
				Value = Minimum.Value;
			}
		}

		void Decrement()
		{
			Value -= Change;
		}

		void Increment()
		{
			// Adding to NaN yields NaN, so stepping does not change a Value of NaN.
			Value += Change;
		}

		public override void OnApplyTemplate()
		{
			base.OnApplyTemplate();

			if (GetTemplateChild(PART_DownSpinButton) is ButtonBase downButton)
			{
				downButton.Click += (s, e) => Decrement();
			}

			if (GetTemplateChild(PART_UpSpinButton) is ButtonBase upButton)
			{
				upButton.Click += (s, e) => Increment();
			}

			if (GetTemplateChild(PART_InputBox) is TextBox inputBox)
			{
				// Arrow keys are caught in PreviewKeyDown so they are handled before the TextBox
				// itself moves the caret.
				inputBox.PreviewKeyDown += (s, e) => OnNumberBoxKeyDown(e);
				inputBox.MouseWheel += (s, e) => OnScroll(e);
			}
		}

		void OnNumberBoxKeyDown(KeyEventArgs e)
		{
			switch (e.Key)
			{
				case Key.Up:
					Increment();
					e.Handled = true;
					break;
				case Key.Down:
					Decrement();
					e.Handled = true;
					break;
			}
		}

		void OnScroll(MouseWheelEventArgs e)
		{
			if (e.Delta > 0)
			{
				Increment();
			}
			else if (e.Delta < 0)
			{
				Decrement();
			}

			// The event is marked handled even for a zero delta, so the wheel does not also scroll
			// an enclosing container.
			e.Handled = true;
		}

		protected override void UpdateTextFromValue()
		{
			// Clamping here, while the base class is raising a change, sets Value again. The base
			// class's update guard skips the nested change callback, and the formatting below then
			// uses the clamped value.
			CoerceValue();
			
			UpdateSpinButtonEnabled();
			base.UpdateTextFromValue();
		}

		void UpdateSpinButtonEnabled()
		{
			// A null or NaN bound leaves that direction enabled. With Maximum 10 and Value 10,
			// CanIncrement is false; a NaN Value also disables any direction whose bound is set,
			// since its comparison is false.
			CanIncrement = Maximum.HasValue is false || Double.IsNaN(Maximum.Value) || Value < Maximum;
			CanDecrement = Minimum.HasValue is false || Double.IsNaN(Minimum.Value) || Value > Minimum;
		}
	}
}
