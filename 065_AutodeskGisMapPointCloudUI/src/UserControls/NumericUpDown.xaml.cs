using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Animation;

namespace Autodesk.Gis.Map.PointCloud.UI.UserControls
{
  /// <summary>
  /// Interaction logic for NumericUpDown.xaml
  /// </summary>
  public partial class NumericUpDown : NumericTextBox
  {
    /// <summary>
    /// With 12 characters, longer values are cut or shown in exponent form by FormatText.
    /// </summary>
    private const int DefaultMaxLen = 12;
    private const string NumericFormat = "E03";
    private const string Dot = ".";

    public NumericUpDown()
    {
      InitializeComponent();

      this.MaxLength = DefaultMaxLen;
      this.MinValue = 0;
      this.MaxValue = double.MaxValue;
      this.KeepDecimal = false;
      this.Loaded += new RoutedEventHandler(NumericUpDown_Loaded);
    }

    public double MinValue
    {
      get;
      set;
    }

    public double MaxValue
    {
      get;
      set;
    }

    public bool KeepDecimal
    {
      get;
      set;
    }

    /// <summary>
    /// Text set before loading is reformatted once so an over-long value fits MaxLength.
    /// </summary>
    private void NumericUpDown_Loaded(object sender, RoutedEventArgs e)
    {
      // As the format changed, so need to update the format for current value.
      Text = FormatText(Text);
    }

    private void IncreaseButton_Click(object sender, RoutedEventArgs e)
    {
      ChangeNumber(true);
    }

    private void DecreaseButton_Click(object sender, RoutedEventArgs e)
    {
      ChangeNumber(false);
    }

    private void ChangeNumber(bool increase)
    {
      // Unparsable text counts as 0, so a step from "abc" yields 1 or -1 before clamping.
      double d = 0;
      double.TryParse(Text, out d);
      d += increase ? 1 : -1;
      if (d < MinValue)
      {
        d = MinValue;
      }
      else if (d > MaxValue)
      {
        d = MaxValue;
      }

      if (KeepDecimal)
      {
        Text = FormatText(d.ToString());
      }
      else
      {
        // Math.Truncate rounds toward zero, so 2.7 steps to 3.7 and shows "3".
        Text = FormatText(Math.Truncate(d).ToString());
      }
    }

    private string FormatText(string input)
    {
      string text = input;
      if (input.Length > MaxLength)
      {
        // When a dot falls inside the limit and the text has no exponent, plain truncation keeps
        // a readable value, e.g. "1234567.891234" becomes "1234567.8912".
        int pos = input.IndexOf(Dot);
        if (pos != -1 && pos < MaxLength && -1 == input.IndexOfAny(new char[] { 'E', 'e' }))
        {
          try
          {
            text = input.Substring(0, MaxLength);
          }
          catch { }
        }
        else
        {
          double d = 0;
          double.TryParse(input, out d);
          // Otherwise the value is shown in exponent form, e.g. 1234567890123 gives "1.235E+012".
          text = d.ToString(NumericFormat);
        }
      }
      return text;
    }
  }
}
