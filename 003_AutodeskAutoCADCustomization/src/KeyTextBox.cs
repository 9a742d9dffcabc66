/*
 * Read-only text box that captures a key combination and shows its text in place of typed
 * characters. Preview key-down events, plus Escape from ProcessDialogKey, are turned into
 * KeyEventArgs and passed to OnKeyDown_. That method asks KeyClassifier for the display text,
 * using ForAccelerator and a static scan code shared by all instances. WndProc drops the raw
 * key-down messages and OnKeyPress marks characters handled, so the native edit control never
 * inserts typed text. The localized modifier names are loaded lazily into static fields.
 */
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
  public class KeyTextBox : TextBox
  {
    /// <summary>
    /// Calls init_constants when read before any instance has been created.
    /// </summary>
    public static string kShift
    {
      get
      {
        if (m_kShift == null)
        {
          init_constants();
        }
        return m_kShift;
      }
    }

    private const int WM_KEYDOWN = 0x100;
    private const int WM_SYSKEYDOWN = 0x104;

    /// <summary>
    /// Passed to KeyClassifier.GetValidKeyText; ForOverride is simply its negation.
    /// </summary>
    public bool ForAccelerator = true;
    //--------------------------------------------------------------------------(
    private static void init_constants()
    {
      // A check on m_kAlt is enough because all three names are assigned together in this block.
      if (null == m_kAlt)
      {
        m_kAlt = LocalResources.GetString("JT_Key_Alt");
        m_kCtrl = LocalResources.GetString("JT_Key_Ctrl");
        m_kShift = LocalResources.GetString("JT_Key_Shift");
      }
    }

    private bool ForOverride { get { return !ForAccelerator; } }
    //--------------------------------------------------------------------------(
    public KeyTextBox()
      : base()
    {
      init_constants();
      System.Drawing.Color c = BackColor;  // remember colors (ReadOnly overwrites them)
      ReadOnly = true;
      BackColor = c;
    }
    //--------------------------------------------------------------------------(
    protected void OnKeyDown_(KeyEventArgs e)
    {
      Keys key = e.KeyData;
      // Do not display an "Enter" to the user.  [We trap this later and do an
      // OK instead.]
      if (Keys.Return != key)
      {
        // m_scancode is static and passed by ref, so the classifier's state is shared across every
        // KeyTextBox.
        Text = KeyClassifier.GetValidKeyText(e, ForAccelerator, ref m_scancode);
      }
      if (Keys.Back == key || Keys.Delete == key)
      {
        e.Handled = true;  //don't allow the text to be changed
      }
      else
      {
        // The key is marked handled only when the classifier produced text; empty text lets it
        // pass on.
        e.Handled = (Text.Length > 0);
      }
      base.OnKeyDown(e);
    }
    //--------------------------------------------------------------------------(
    protected override bool ProcessDialogKey(Keys keyData)
    {
      // Returning true keeps the form from handling Escape as a dialog key, so Escape can be
      // captured like any other key.
      if (keyData == Keys.Escape)
      {
        KeyEventArgs e = new KeyEventArgs(keyData);
        OnKeyDown_(e);
        return true;
      }
      return base.ProcessDialogKey(keyData);
    }
    //
    // This is the main method of key input.  It is invoked many times in preference
    // to OnKeyDown() / OnKeyUp().
    //
    protected override void OnPreviewKeyDown(PreviewKeyDownEventArgs ea)
    {
      // Rebuilds the KeyData form: Ctrl+A becomes Keys.A | Keys.Control.
      KeyEventArgs e = new KeyEventArgs((Keys)(ea.KeyValue | (int)(ea.Modifiers)));
      OnKeyDown_(e);
      base.OnPreviewKeyDown(ea);
    }
    //--------------------------------------------------------------------------(
    //--------------------------------------------------------------------------(
    protected override void WndProc(ref Message m)
    {
      // With these messages dropped, keys reach this control only through the preview and
      // dialog-key paths above.
      if ((m.Msg == WM_KEYDOWN) || (m.Msg == WM_SYSKEYDOWN))
      {
        return;
      }
      base.WndProc(ref m);
    }
    //--------------------------------------------------------------------------(
    // here to disable typing anything into the edit box
    protected override void OnKeyPress(KeyPressEventArgs e)
    {
      base.OnKeyPress(e);
      e.Handled = true;	// eat the entered key!
    }
    //----------------------------------------------------------------(
    private static string m_kAlt = null;
    private static string m_kCtrl = null;
    private static string m_kShift = null;
    //----------------------------------------------------------------(
    private static uint m_scancode = 0;
    //--------------------------------------------------------------------------(
  }
}
