/*
 * A TextBox that filters typed input. Each text input is accepted only if it exactly equals one of
 * the supported symbols or consists only of digits, and the Space key is swallowed in preview.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Globalization;

namespace Autodesk.Gis.Map.PointCloud.UI.UserControls
{
  public class NumericTextBox : TextBox
  {
    /// <summary>
    /// Read from the current culture when the control is built; the negative sign is not among
    /// them, so typing it is rejected.
    /// </summary>
    private readonly string[] DefaultSupportedSymbols =
      new string[]
      {
        NumberFormatInfo.CurrentInfo.NumberDecimalSeparator,
        NumberFormatInfo.CurrentInfo.NumberGroupSeparator,
        NumberFormatInfo.CurrentInfo.PercentDecimalSeparator,
        NumberFormatInfo.CurrentInfo.PercentGroupSeparator,
        NumberFormatInfo.CurrentInfo.PercentSymbol,
        NumberFormatInfo.CurrentInfo.PerMilleSymbol,
        NumberFormatInfo.CurrentInfo.PositiveInfinitySymbol,
        NumberFormatInfo.CurrentInfo.PositiveSign
      };

    public NumericTextBox()
    {
      SupportedSymbols = DefaultSupportedSymbols;

      this.PreviewKeyDown += NumericTextBox_PreviewKeyDown;
      this.PreviewTextInput += NumericTextBox_PreviewTextInput;
    }

    private void NumericTextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
    {
      e.Handled = !AreAllValidNumericChars(e.Text);

      base.OnPreviewTextInput(e);
    }

    private void NumericTextBox_PreviewKeyDown(object sender, KeyEventArgs e)
    {
      if (e.Key == Key.Space)
      {
        // To prevent false input with key [Space]
        e.Handled = true;
      }

      base.OnPreviewKeyDown(e);
    }

    public virtual string[] SupportedSymbols
    {
      get;
      set;
    }

    private bool AreAllValidNumericChars(string str)
    {
      bool ret = true;

      foreach (string symbol in SupportedSymbols)
      {
        if (str == symbol)
        {
          return ret;
        }
      }

      // Symbols must match the whole input, so composite input such as "1." fails the digit check;
      // an empty string passes.
      int len = str.Length;
      for (int i = 0; i < len; i++)
      {
        char ch = str[i];
        ret &= (char.IsDigit(ch));
      }
      return ret;
    }
  }
}
