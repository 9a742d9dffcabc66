/*
 * Converters that let a property grid show ribbon, gallery, visibility and toggle settings as
 * localized text and read that text back into values, plus an editor that picks a help topic from
 * a XAML file. Each dropdown converter fills the inherited valueList with its choices in its
 * constructor. ConvertTo builds a resource key from a prefix plus the enum member name and looks
 * it up in LocalAPIResources. ConvertFrom compares the incoming string with each looked-up text
 * and otherwise defers to the base class, so both directions must use the same keys for a value to
 * round-trip. The help-file editor returns either the chosen path or "path:topicId", and a
 * separate converter maps localized true/false text to 1 and 0.
 */
namespace Autodesk.AutoCAD.Customization {
    using Autodesk.AutoCAD.Cui;
    using System;
    using System.Data;
    using System.Reflection;
    using System.ComponentModel;
    using System.Windows.Forms;
    using System.Windows.Forms.Design;
    using System.Drawing.Design;
    using System.Xml;
    using System.Globalization;
    using System.Windows.Controls;
    using System.Windows;
    using Autodesk.AutoCAD.Windows;
    using System.IO;
    using System.Linq;
    using SearchOption = System.IO.SearchOption;

    /// <summary>
    /// Shows RibbonImageSize as one of three localized choices, with keys of the form "PROP_Value_"
    /// plus the member name.
    /// </summary>
    public class RibbonImageSizeConverter : DropdownListConvert {
        public RibbonImageSizeConverter() {
            // Fills the inherited valueList with the allowed choices in this order.
            this.valueList.Add(RibbonImageSize.None);
            this.valueList.Add(RibbonImageSize.Standard);
            this.valueList.Add(RibbonImageSize.Large);
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) {
            // Example: RibbonImageSize.Large becomes the key "PROP_Value_Large", and the localized
            // text for that key is returned. Any other value or destination type is passed to the
            // base converter.
            if (destinationType == typeof(string) && value is RibbonImageSize) {
                return LocalAPIResources.GetString("PROP_Value_" + ((RibbonImageSize)value).ToString());
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) {
            // value must not be null, because GetType is called on it before any check. Only an
            // exact string type takes this branch.
            if (value.GetType() == typeof(string)) {
                // The comparison is exact and case-sensitive. Text that matches no resource string
                // falls through to the base converter rather than returning a default.
                if ((string)value == LocalAPIResources.GetString("PROP_Value_None")) {
                    return RibbonImageSize.None;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_Standard")) {
                    return RibbonImageSize.Standard;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_Large")) {
                    return RibbonImageSize.Large;
                }
            }

            return base.ConvertFrom(context, culture, value);
        }
    }

    /// <summary>
    /// Offers the five split-button behaviors, using the same "PROP_Value_" key prefix as the
    /// image-size converter.
    /// </summary>
    public class RibbonSplitButtonBehaviorConverter : DropdownListConvert {
        public RibbonSplitButtonBehaviorConverter() {
            this.valueList.Add(RibbonSplitButtonBehavior.DropDownFollow);
            this.valueList.Add(RibbonSplitButtonBehavior.DropDownNoFollow);
            this.valueList.Add(RibbonSplitButtonBehavior.SplitFollow);
            this.valueList.Add(RibbonSplitButtonBehavior.SplitNoFollow);
            this.valueList.Add(RibbonSplitButtonBehavior.SplitFollowStaticText);
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) {
            // Example: SplitNoFollow maps to the key "PROP_Value_SplitNoFollow", the same key that
            // ConvertFrom checks for that member.
            if (destinationType == typeof(string) && value is RibbonSplitButtonBehavior) {
                return LocalAPIResources.GetString("PROP_Value_" + ((RibbonSplitButtonBehavior)value).ToString());
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) {
            // Checks run in order, so if two resource texts were identical, the earlier member in
            // this chain would win.
            if (value.GetType() == typeof(string)) {
                if ((string)value == LocalAPIResources.GetString("PROP_Value_DropDownFollow")) {
                    return RibbonSplitButtonBehavior.DropDownFollow;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_DropDownNoFollow")) {
                    return RibbonSplitButtonBehavior.DropDownNoFollow;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_SplitFollow")) {
                    return RibbonSplitButtonBehavior.SplitFollow;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_SplitNoFollow")) {
                    return RibbonSplitButtonBehavior.SplitNoFollow;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_SplitFollowStaticText")) {
                    return RibbonSplitButtonBehavior.SplitFollowStaticText;
                }
            }

            return base.ConvertFrom(context, culture, value);
        }
    }

    /// <summary>
    /// Offers four button styles. The keys are the member names behind "PROP_Value_".
    /// </summary>
    public class RibbonButtonStyleConverter : DropdownListConvert {
        public RibbonButtonStyleConverter() {
            this.valueList.Add(RibbonButtonStyle.LargeWithText);
            this.valueList.Add(RibbonButtonStyle.LargeWithHorizontalText);
            this.valueList.Add(RibbonButtonStyle.SmallWithText);
            this.valueList.Add(RibbonButtonStyle.SmallWithoutText);
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) {
            // Example: SmallWithoutText is shown as the text for "PROP_Value_SmallWithoutText".
            if (destinationType == typeof(string) && value is RibbonButtonStyle) {
                return LocalAPIResources.GetString("PROP_Value_" + ((RibbonButtonStyle)value).ToString());
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) {
            // Only the four styles added in the constructor are recognized. Any other string goes
            // to the base converter.
            if (value.GetType() == typeof(string)) {
                if ((string)value == LocalAPIResources.GetString("PROP_Value_LargeWithText")) {
                    return RibbonButtonStyle.LargeWithText;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_LargeWithHorizontalText")) {
                    return RibbonButtonStyle.LargeWithHorizontalText;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_SmallWithText")) {
                    return RibbonButtonStyle.SmallWithText;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_SmallWithoutText")) {
                    return RibbonButtonStyle.SmallWithoutText;
                }
            }

            return base.ConvertFrom(context, culture, value);
        }
    }

    /// <summary>
    /// Offers the four gallery display modes, with keys of the form "PROP_Value_" plus the member
    /// name.
    /// </summary>
    public class GalleryDisplayModeConverter : DropdownListConvert {
        public GalleryDisplayModeConverter() {
            this.valueList.Add(GalleryDisplayMode.Window);
            this.valueList.Add(GalleryDisplayMode.ComboBox);
            this.valueList.Add(GalleryDisplayMode.LargeButton);
            this.valueList.Add(GalleryDisplayMode.StandardButton);
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) {
            // Example: ComboBox is shown as the localized text for "PROP_Value_ComboBox".
            if (destinationType == typeof(string) && value is GalleryDisplayMode) {
                return LocalAPIResources.GetString("PROP_Value_" + ((GalleryDisplayMode)value).ToString());
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) {
            if (value.GetType() == typeof(string)) {
                if ((string)value == LocalAPIResources.GetString("PROP_Value_Window")) {
                    return GalleryDisplayMode.Window;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_ComboBox")) {
                    return GalleryDisplayMode.ComboBox;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_LargeButton")) {
                    return GalleryDisplayMode.LargeButton;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_StandardButton")) {
                    return GalleryDisplayMode.StandardButton;
                }
            }

            return base.ConvertFrom(context, culture, value);
        }
    }

    /// <summary>
    /// Converts the WPF Visibility enum. Its keys carry the extra "Visibility_" segment, for
    /// example "PROP_Value_Visibility_Hidden".
    /// </summary>
    public class VisibilityConverter : DropdownListConvert {
        public VisibilityConverter() {
            this.valueList.Add(Visibility.Collapsed);
            this.valueList.Add(Visibility.Hidden);
            this.valueList.Add(Visibility.Visible);
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) {
            if (destinationType == typeof(string) && value is Visibility) {
                return LocalAPIResources.GetString("PROP_Value_Visibility_" + ((Visibility)value).ToString());
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) {
            if (value.GetType() == typeof(string)) {
                // These are separate if statements rather than an else-if chain, but each one
                // returns, so the effect is the same: the first matching text wins.
                if ((string)value == LocalAPIResources.GetString("PROP_Value_Visibility_Collapsed")) {
                    return Visibility.Collapsed;
                }
                if ((string)value == LocalAPIResources.GetString("PROP_Value_Visibility_Hidden")) {
                    return Visibility.Hidden;
                }
                if ((string)value == LocalAPIResources.GetString("PROP_Value_Visibility_Visible")) {
                    return Visibility.Visible;
                }
            }

            return base.ConvertFrom(context, culture, value);
        }
    }

    /// <summary>
    /// Offers three panel resize styles, with keys prefixed "PROP_Value_RibbonPanelResizeStyle_".
    /// </summary>
    public class RibbonPanelResizeStyleConverter : DropdownListConvert {
        public RibbonPanelResizeStyleConverter() {
            this.valueList.Add(RibbonPanelResizeStyle.Default);
            this.valueList.Add(RibbonPanelResizeStyle.NoCollapse);
            this.valueList.Add(RibbonPanelResizeStyle.CollapseLast);
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) {
            if (destinationType == typeof(string) && value is RibbonPanelResizeStyle) {
                return LocalAPIResources.GetString("PROP_Value_RibbonPanelResizeStyle_" + ((RibbonPanelResizeStyle)value).ToString());
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) {
            if (value.GetType() == typeof(string)) {
                // The checks run in a different order from valueList. CollapseLast is tested
                // first, so it wins if its text equals another member's text.
                if ((string)value == LocalAPIResources.GetString("PROP_Value_RibbonPanelResizeStyle_CollapseLast")) {
                    return RibbonPanelResizeStyle.CollapseLast;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_RibbonPanelResizeStyle_Default")) {
                    return RibbonPanelResizeStyle.Default;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_RibbonPanelResizeStyle_NoCollapse")) {
                    return RibbonPanelResizeStyle.NoCollapse;
                }
            }

            return base.ConvertFrom(context, culture, value);
        }
    }

    /// <summary>
    /// Generic converter for any enum type. It lists every defined value and labels each by a
    /// DescriptionAttribute resource key, or by the member name when the member has no such
    /// attribute.
    /// </summary>
    public class CommonEnumConverter<TEnum> : DropdownListConvert {
        public CommonEnumConverter() {
            // Enum.GetValues returns the members in ascending order of their underlying values, so
            // that is the order in which choices appear.
            foreach (object v in Enum.GetValues(typeof(TEnum))) {
                this.valueList.Add(v);
            }
        }
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) {
            if (destinationType == typeof(string) && value is TEnum) {
                // Enum.GetName returns null for a value that matches no defined member, such as a
                // combination of flags. In that case no field matches and the base converter
                // handles the value.
                foreach (var v in value.GetType().GetFields()) {
                    if (v.Name == Enum.GetName(typeof(TEnum), value)) {
                        // The Description text is used as a resource key, not as display text.
                        // Example: a member marked Description("PROP_X") is shown as
                        // LocalAPIResources.GetString("PROP_X").
                        var attrs = v.GetCustomAttributes(typeof(DescriptionAttribute), false);
                        string str = v.Name;
                        if (attrs.Length > 0) {
                            str = LocalAPIResources.GetString((attrs[0] as DescriptionAttribute).Description);
                        }
                        return str;
                    }
                }
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) {
            if (value.GetType() == typeof(string)) {
                string name = string.Empty;
                // Scans the fields for the first one whose localized description, or whose name
                // when it has no attribute, equals the input. A member that has the attribute is
                // matched only by its localized text, not by its name.
                foreach (var v in typeof(TEnum).GetFields()) {
                    var attrs = v.GetCustomAttributes(typeof(DescriptionAttribute), false);
                    if (attrs.Length > 0) {
                        string str = LocalAPIResources.GetString((attrs[0] as DescriptionAttribute).Description);
                        if (str == value.ToString()) {
                            name = v.Name;
                            break;
                        }
                    }
                    else {
                        if (v.Name == value.ToString()) {
                            name = v.Name;
                            break;
                        }
                    }
                }
                // An empty name means nothing matched, so the base converter gets the value.
                if (!string.IsNullOrEmpty(name)) {
                    // The enum value is rebuilt from the matched member name.
                    return Enum.Parse(typeof(TEnum), name);
                }
            }

            return base.ConvertFrom(context, culture, value);
        }
    }

    /// <summary>
    /// Converts YesNoIgnoreToggle, whose members are lowercase. The keys take the form
    /// "PROP_Value_YesNoIgnoreToggle_yes".
    /// </summary>
    public class YesNoIgnoreToggleConverter : DropdownListConvert {
        public YesNoIgnoreToggleConverter() {
            this.valueList.Add(YesNoIgnoreToggle.yes);
            this.valueList.Add(YesNoIgnoreToggle.no);
            this.valueList.Add(YesNoIgnoreToggle.ignore);
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) {
            if (destinationType == typeof(string) && value is YesNoIgnoreToggle) {
                return LocalAPIResources.GetString("PROP_Value_YesNoIgnoreToggle_" + ((YesNoIgnoreToggle)value).ToString());
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) {
            if (value.GetType() == typeof(string)) {
                // As in the other converters, each comparison is exact and case-sensitive, and
                // unmatched text goes to the base converter.
                if ((string)value == LocalAPIResources.GetString("PROP_Value_YesNoIgnoreToggle_ignore")) {
                    return YesNoIgnoreToggle.ignore;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_YesNoIgnoreToggle_no")) {
                    return YesNoIgnoreToggle.no;
                }
                else if ((string)value == LocalAPIResources.GetString("PROP_Value_YesNoIgnoreToggle_yes")) {
                    return YesNoIgnoreToggle.yes;
                }
            }

            return base.ConvertFrom(context, culture, value);
        }
    }

    /// <summary>
    /// Type editor for Extended Help File which uses general purpose dialog to choose xaml file,
    /// than it opens dialog similar to HelpIdConverter for selecting specific help topic id within the xaml file
    /// </summary>
    internal class ExtendedHelpFileEditor : UITypeEditor {
        /// <summary>
        /// Fetched again on each EditValue call. Here it only decides whether the selection flow
        /// runs at all.
        /// </summary>
        private IWindowsFormsEditorService _Service = null;

        /// <summary>
        /// Opens a modal dialog only when the grid supplies a context with an instance. Otherwise
        /// the base style is used.
        /// </summary>
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context) {
            if (context != null && context.Instance != null) {
                return UITypeEditorEditStyle.Modal;
            }

            return base.GetEditStyle(context);
        }

        /// <summary>
        /// Returns the base result when the user cancels, the service is missing, or anything
        /// throws. Returns the file path alone when the XAML root is not a ResourceDictionary, and
        /// "file:topicId" when a topic is chosen, for example "topics.xaml:Topic1".
        /// </summary>
        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value) {
            // A non-null prev means the wait cursor is showing and must be restored in finally.
            Cursor prev = null;
            System.Xml.XmlTextReader reader = null;
            try {
                // A null provider throws here. The empty catch swallows the exception, so the base
                // result is returned.
                _Service = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));

                if (_Service != null) {
                    Autodesk.AutoCAD.Windows.OpenFileDialog fdlg = new Autodesk.AutoCAD.Windows.OpenFileDialog(
						LocalAPIResources.GetString("DLG_Select_Extended_Help_File"), 
                        "*.xaml",
						"XAML",
						string.Empty, Autodesk.AutoCAD.Windows.OpenFileDialog.OpenFileDialogFlags.SearchPath);
                    // On cancel, the method returns before the cursor changes or a reader is
                    // opened, so finally has nothing to undo.
                    if (DialogResult.OK != fdlg.ShowDialog()) {
                        return base.EditValue(context, provider, value);
                    }

                    prev = System.Windows.Forms.Cursor.Current;
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

                    string s = fdlg.Filename;
                    // The Uri object is discarded. If the path cannot be parsed as a URI, the
                    // exception reaches the empty catch and the base result is returned.
                    new Uri(s);
                    reader = new System.Xml.XmlTextReader(s);
                    // Setting XmlResolver to null stops the reader from fetching external
                    // resources such as DTDs while the XAML is parsed.
                    reader.XmlResolver = null;
                    // Any parse error here also ends in the empty catch.
                    object obj = System.Windows.Markup.XamlReader.Load(reader);
                    System.Windows.ResourceDictionary dic = obj as System.Windows.ResourceDictionary;

                    // A file whose root is not a ResourceDictionary yields just its path, with no
                    // topic id. The reader is still closed in finally.
                    if (null == dic) {
                        return (s);
                    }

                    // The dialog receives the dictionary and its keys, and the user picks a topic
                    // from them.
                    UIExtendedHelpFile frm = new UIExtendedHelpFile(dic, dic.Keys);
                    // Give the cursor back to the dialog
                    System.Windows.Forms.Cursor.Current = prev;
                    // Clearing prev keeps finally from resetting the cursor again after the dialog
                    // has taken over.
                    prev = null;

                    // If the user cancels this topic dialog, control falls through to the base
                    // result.
                    if (DialogResult.OK == Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)) {
                        return s + ":" + frm.HelpId;
                    }
                }
            }
            catch {
            }
            finally {
                // Set the cursor back to what it was
                if (prev != null) {
                    // Runs on every exit path, including returns and swallowed exceptions, so the
                    // wait cursor is never left on screen.
                    System.Windows.Forms.Cursor.Current = prev;
                }
                if (reader != null) {
                    reader.Close();
                }
            }

            // Reached when the service is missing, the topic dialog is not confirmed, or an
            // exception was swallowed.
            return base.EditValue(context, provider, value);
        }
    }

    /// <summary>
    /// Reports that it can convert neither from nor to any type.
    /// </summary>
    internal class DefaultGroupConverter : TypeConverter {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) {
            return false;
        }

        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType) {
            return false;
        }

        public override string ToString() {
            // ToString returns DefaultGroupEditor.DefaultGroup instead of the type name.
            return DefaultGroupEditor.DefaultGroup;
        }
    }

    /// <summary>
    /// This class Provides a localized Boolean Converter
    /// </summary>
    public class LocalizedBooleanIntConverter : LocalizedBooleanConverter {
        /// <summary>
        /// Converts from string of localized True / False
        /// to standard representation
        /// </summary>
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) {
            // Maps localized boolean text to the integers 1 and 0 instead of a bool. Example: "
            // True " is trimmed and matched without regard to case against the inherited
            // TrueString, giving 1.
            if (value is string) {
                string trimmedString = ((string)value).Trim();
                // string.Compare takes culture into account here, and a null culture means the
                // current culture is used.
                if (string.Compare(trimmedString, TrueString, /*ignoreCase=*/true, culture) == 0) {
                    return 1;
                }
                if (string.Compare(trimmedString, FalseString, /*ignoreCase=*/true, culture) == 0) {
                    return 0;
                }
                // Unlike the enum converters, unrecognized text throws a FormatException with a
                // localized message instead of deferring to the base converter.
                throw new FormatException(LocalResources.GetString("MSG_InvalidBooleanValue"));
            }

            // Only values that are not strings reach the inherited converter.
            return base.ConvertFrom(context, culture, value);
        }
    }
}
