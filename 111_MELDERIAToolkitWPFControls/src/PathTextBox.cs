/*
 * Text boxes for a file path that is typed in or chosen through a standard open or save dialog,
 * with the path checked by validation rules. The abstract base holds the shared properties and the
 * extension check. The generic layer binds the template's inner text box to this control's Text
 * through the given rules and opens a dialog of the given type from the browse button. Each rule
 * finds the control through the binding, reads its Text, and writes IsPathValid as a side effect
 * before returning its result. The open variant checks existence and extension; the save variant
 * runs four rules in sequence.
 */
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;

namespace MELDERIA.Toolkit.WPF.Controls
{
    [TemplatePart(Name = PART_Header, Type = typeof(ContentPresenter))]
    [TemplatePart(Name = PART_Text, Type = typeof(TextBox))]
    public abstract class PathTextBox : TextBox
    {
        /// <summary>
        /// Template element names; PART_Text and PART_BrowseButton are looked up in the generic
        /// class's OnApplyTemplate, and a missing element leaves that feature unwired.
        /// </summary>
        protected const string PART_BrowseButton = "PART_BrowseButton";
        protected const string PART_Header = "PART_Header";
        protected const string PART_Text = "PART_Text";

        /// <summary>
        /// Inner text box found in the template; null until OnApplyTemplate runs, or if the
        /// template has none.
        /// </summary>
        protected TextBox TextBox;

        /// <summary>
        /// Label of the Browse Button
        /// </summary>
        public static readonly DependencyProperty BrowseButtonLabelProperty = DependencyProperty.Register(nameof(BrowseButtonLabel), typeof(object), typeof(PathTextBox), new PropertyMetadata("Durchsuchen..."));

        /// <summary>
        /// This is a plain CLR property, so it cannot be bound or styled; FileExtensionRule
        /// consults it on every validation.
        /// </summary>
        [Category("Common"), Description("Don't throw error if extension of selected file doesn't match FileDialogFilter")]
        public bool AllowInvalidExtension { get; set; }

        /// <summary>
        /// Filter items alternate between label and pattern, so odd positions hold the patterns,
        /// and each may list several patterns separated by semicolons. Text
        /// (*.txt)|*.txt|Images|*.png;*.jpg gives *.txt, *.png and *.jpg.
        /// </summary>
        public IEnumerable<string> AllowedExtensions => FileDialogFilter.Split('|').Where((ext, i) => i % 2 == 1).SelectMany(ext => ext.Split(';')).Select(ext => ext.Trim());

        /// <summary>
        /// Label of the Browse Button
        /// </summary>
        [System.ComponentModel.Category("Common")]
        [System.ComponentModel.Description("Label of the Browse Button")]
        public object BrowseButtonLabel
        {
            get => GetValue(BrowseButtonLabelProperty);
            set => SetValue(BrowseButtonLabelProperty, value);
        }

        /// <summary>
        /// The Width of the Label
        /// </summary>
        public static readonly DependencyProperty BrowseButtonWidthProperty = DependencyProperty.Register(nameof(BrowseButtonWidth), typeof(double), typeof(PathTextBox), new PropertyMetadata(90.0));

        /// <summary>
        /// The Width of the Label
        /// </summary>
        [System.ComponentModel.Category("Layout")]
        [System.ComponentModel.Description("The Width of the Label")]
        [System.ComponentModel.TypeConverter(typeof(LengthConverter))]
        public double BrowseButtonWidth
        {
            get => (double)GetValue(BrowseButtonWidthProperty);
            set => SetValue(BrowseButtonWidthProperty, value);
        }

        /// <summary>
        /// Filter string that determines what types of files are displayed from the FileDialog
        /// </summary>
        public static readonly DependencyProperty FileDialogFilterProperty = DependencyProperty.Register(nameof(FileDialogFilter), typeof(string), typeof(PathTextBox), new PropertyMetadata("Alle Dateien (*.*)|*.*"));

        /// <summary>
        /// Filter string that determines what types of files are displayed from the FileDialog
        /// </summary>
        [System.ComponentModel.Category("Common")]
        [System.ComponentModel.Description("Filter string that determines what types of files are displayed from the FileDialog")]
        public string FileDialogFilter
        {
            get => (string)GetValue(FileDialogFilterProperty);
            set
            {
                // A filter needs labels and patterns in pairs, so Text|*.txt|Extra splits into
                // three parts and is rejected. Only assignments through this property are checked;
                // bindings and styles write the dependency property directly.
                var filterComponents = value.Split('|');
                if (filterComponents.Length % 2 != 0)
                    throw new ArgumentException(Properties.Resources.FileDialogInvalidFilter);
                SetValue(FileDialogFilterProperty, value);
            }
        }

        /// <summary>
        /// Beschreibung der Datei
        /// </summary>
        public static readonly DependencyProperty HeaderProperty = DependencyProperty.Register(nameof(Header), typeof(object), typeof(PathTextBox), new PropertyMetadata(string.Empty));

        /// <summary>
        /// Beschreibung der Datei
        /// </summary>
        [System.ComponentModel.Category("Common")]
        [System.ComponentModel.Description("Pfad zu ...")]
        public object Header
        {
            get => GetValue(HeaderProperty);
            set => SetValue(HeaderProperty, value);
        }

        /// <summary>
        /// The Width of the Header
        /// </summary>
        public static readonly DependencyProperty HeaderWidthProperty = DependencyProperty.Register(nameof(HeaderWidth), typeof(double), typeof(PathTextBox), new PropertyMetadata(Double.NaN));

        /// <summary>
        /// The Width of the Header
        /// </summary>
        [System.ComponentModel.Category("Layout")]
        [System.ComponentModel.Description("The Width of the Header")]
        [System.ComponentModel.TypeConverter(typeof(LengthConverter))]
        public double HeaderWidth
        {
            // The default is NaN, which layout treats as automatic width.
            get => (double)GetValue(HeaderWidthProperty);
            set => SetValue(HeaderWidthProperty, value);
        }

        /// <summary>
        /// Is the entered Path valid
        /// </summary>
        public static readonly DependencyProperty IsPathValidProperty = DependencyProperty.Register(nameof(IsPathValid), typeof(bool), typeof(PathTextBox), new PropertyMetadata(true));

        /// <summary>
        /// Is the entered Path valid
        /// </summary>
        [System.ComponentModel.Category("Common")]
        [System.ComponentModel.Description("Is the entered Path valid")]
        [System.ComponentModel.ReadOnly(true)]
        public bool IsPathValid
        {
            get => (bool)GetValue(IsPathValidProperty);
            set
            {
                // The rules assign this on every validation; an equal result writes no local
                // value.
                if ((bool)GetValue(IsPathValidProperty) != value)
                    SetValue(IsPathValidProperty, value);
            }
        }

        /// <summary>
        /// Location of the Header
        /// </summary>
        public static readonly DependencyProperty OrientationProperty = DependencyProperty.Register(nameof(Orientation), typeof(Orientation), typeof(PathTextBox), new PropertyMetadata(Orientation.Horizontal));

        /// <summary>
        /// Location of the Header
        /// </summary>
        [System.ComponentModel.Category("Layout")]
        public Orientation Orientation
        {
            get => (Orientation)GetValue(OrientationProperty);
            set => SetValue(OrientationProperty, value);
        }

        static PathTextBox()
        {
            FrameworkElement.DefaultStyleKeyProperty.OverrideMetadata(typeof(PathTextBox), new FrameworkPropertyMetadata(typeof(PathTextBox)));
        }

        public bool checkExtension(string filepath)
        {
            // "*.txt" becomes the case-insensitive regex "^.*\.txt$". "*.*" accepts any path that
            // contains a dot.
            return AllowedExtensions.Any(ext => Regex.Match(filepath, "^" + ext.Replace(".", "\\.").Replace("*", ".*") + "$", RegexOptions.IgnoreCase).Success);
        }
    }

    /// <summary>
    /// The dialog type needs a public parameterless constructor so a fresh dialog can be created on
    /// each browse click.
    /// </summary>
    public abstract class PathTextBox<FileDialogType> : PathTextBox where FileDialogType : FileDialog, new()
    {
        /// <summary>
        /// Rules in the order given to the constructor, which is also the order they are added to
        /// the binding.
        /// </summary>
        public readonly IEnumerable<ValidationRule> PathValidationRules;

        /// <summary>
        /// Plain CLR property, read only when the dialog opens.
        /// </summary>
        [System.ComponentModel.Category("Common")]
        [System.ComponentModel.Description("Text that appears in the title bar of the file dialog")]
        public string DialogTitle { get; set; }

        public PathTextBox(params ValidationRule[] pathValidationRules)
        {
            PathValidationRules = pathValidationRules;
            // Focus landing on this outer control is passed to the inner text box, which
            // OnApplyTemplate assigns.
            GotFocus += (s, e) => TextBox.Focus();
        }

        /// <summary>
        /// Binds the template's text box to Text through the path rules, so each rule sees this
        /// control as the binding's source, and hooks the browse button.
        /// </summary>
        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

            TextBox = GetTemplateChild(PART_Text) as TextBox;
            if (TextBox != null)
            {
                // With the control itself as Source, each rule receives a BindingExpression whose
                // ResolvedSource is this control. PropertyChanged pushes and validates the text on
                // every keystroke rather than on focus loss.
                var binding = new Binding(nameof(Text)) { Source = this, Mode = BindingMode.TwoWay, UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged };
                foreach (var rule in PathValidationRules)
                    binding.ValidationRules.Add(rule);
                TextBox.SetBinding(TextBox.TextProperty, binding);
            }

            if (GetTemplateChild(PART_BrowseButton) is ButtonBase browseButton)
                browseButton.Click += OnBrowseButtonClick;
        }

        private void OnBrowseButtonClick(object s, RoutedEventArgs e)
        {
            // Path.GetDirectoryName drops the file name, so the dialog starts in the folder of the
            // current path; a blank Text leaves InitialDirectory empty.
            var fileDialog = new FileDialogType
            {
                Title = this.DialogTitle,
                Filter = this.FileDialogFilter,
                InitialDirectory = string.IsNullOrWhiteSpace(this.Text) ? "" : Path.GetDirectoryName(this.Text),
            };
            // ShowDialog returns a nullable bool; null and false both count as cancel and leave
            // Text unchanged.
            if (fileDialog.ShowDialog().GetValueOrDefault())
            {
                // Setting Text updates the inner box through the two-way binding, and because the
                // rules also validate on target updates, the chosen file is checked as well.
                Text = fileDialog.FileName;
            }
        }

    }

    public class OpenFilePathTextBox : PathTextBox<OpenFileDialog>
    {
        /// <summary>
        /// The rules run in this order: the file must exist, then its extension must match the
        /// filter unless AllowInvalidExtension is set.
        /// </summary>
        public OpenFilePathTextBox() : base(new FileExistsRule(), new FileExtensionRule())
        {
        }

        static OpenFilePathTextBox()
        {
            // Each subclass overrides the style key again so its own theme style applies instead
            // of the base class's.
            FrameworkElement.DefaultStyleKeyProperty.OverrideMetadata(typeof(OpenFilePathTextBox), new FrameworkPropertyMetadata(typeof(OpenFilePathTextBox)));
        }
    }

    public class SaveFilePathTextBox : PathTextBox<SaveFileDialog>
    {
        /// <summary>
        /// Unlike the open variant, this one makes no existence check; the path goes through these
        /// four rules in the order listed.
        /// </summary>
        public SaveFilePathTextBox() : base(new EmptyPathRule(), new InvalidCharRule(), new FileExtensionRule(), new OverwriteFileRule())
        {
        }

        static SaveFilePathTextBox()
        {
            FrameworkElement.DefaultStyleKeyProperty.OverrideMetadata(typeof(SaveFilePathTextBox), new FrameworkPropertyMetadata(typeof(SaveFilePathTextBox)));
        }
    }

    public abstract class FilepathValidationRule : ValidationRule
    {
        /// <summary>
        /// UpdatedValue makes a rule run after the new text has reached this control's Text, and at
        /// that step WPF passes the BindingExpression as the value instead of the raw text, which
        /// is why the rules cast it. ValidatesOnTargetUpdated also runs the rules when Text changes
        /// from code, such as after a browse.
        /// </summary>
        public FilepathValidationRule(ValidationStep validationStep = ValidationStep.UpdatedValue, bool validatesOnTargetUpdated = true)
        {
            ValidationStep = validationStep;
            ValidatesOnTargetUpdated = validatesOnTargetUpdated;
        }
    }

    class FileExistsRule : FilepathValidationRule
    {
        public override ValidationResult Validate(object value, System.Globalization.CultureInfo cultureInfo)
        {
            // The rule reads Text from the control rather than from the value argument, relying on
            // the update step set in the base constructor.
            var pathTextBox = ((BindingExpression)value).ResolvedSource as PathTextBox;
            string path = pathTextBox.Text;
            // File.Exists returns false for an empty, malformed or inaccessible path instead of
            // throwing, so all of those fail this rule.
            if (File.Exists(path))
                return new ValidationResult(pathTextBox.IsPathValid = true, null);
            return new ValidationResult(pathTextBox.IsPathValid = false, Properties.Resources.ErrorFileNotExists);
        }
    }

    class FileExtensionRule : FilepathValidationRule
    {
        public override ValidationResult Validate(object value, System.Globalization.CultureInfo cultureInfo)
        {
            var pathTextBox = ((BindingExpression)value).ResolvedSource as PathTextBox;
            string path = pathTextBox.Text;
            // With the default filter *.* this accepts any path containing a dot;
            // AllowInvalidExtension skips the check, so the rule always passes.
            if (!pathTextBox.AllowInvalidExtension && !pathTextBox.checkExtension(path))
                return new ValidationResult(pathTextBox.IsPathValid = false, Properties.Resources.ErrorFileExtension);
            return new ValidationResult(pathTextBox.IsPathValid = true, null);
        }
    }

    class InvalidCharRule : FilepathValidationRule
    {
        public override ValidationResult Validate(object value, System.Globalization.CultureInfo cultureInfo)
        {
            var pathTextBox = ((BindingExpression)value).ResolvedSource as PathTextBox;
            // Only characters in Path.GetInvalidPathChars are rejected; that set is narrower than
            // the one for file names.
            if (pathTextBox.Text.IndexOfAny(Path.GetInvalidPathChars()) >= 0)
                return new ValidationResult(pathTextBox.IsPathValid = false, Properties.Resources.ErrorPathInvalidChars);
            return new ValidationResult(pathTextBox.IsPathValid = true, null);
        }
    }
}
