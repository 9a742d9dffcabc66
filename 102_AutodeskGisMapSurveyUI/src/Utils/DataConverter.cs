using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using Autodesk.Gis.Map.Survey.Resources;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Autodesk.Gis.Map.Survey.ImportExport;
using Autodesk.Gis.Map.ToolUtils;
using System.Drawing;
using System.Globalization;
using Autodesk.Gis.Map.Shared.Controls;
using System.Security.Permissions;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
    /// <summary>
    /// Provides an integer converter class for generic data type properties. 
    /// </summary>
    [HostProtection(SecurityAction.LinkDemand, SharedState = true)]
    public class IntDataConverter : System.ComponentModel.Int32Converter
    {
        /// <summary>
        /// Initializes a new instance of the IntDataConverter class. 
        /// </summary>
        public IntDataConverter() : base() { }

        /// <inheritdoc />
        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            // Stays null for a blank entry, the localized null marker, a null value or any value
            // that is not a string. Each of these yields an empty SurveyProperty instead of a
            // parsed one.
            SurveyProperty sP = null;

            if (value != null && value is string)
            {
                string nullValue = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("NullUIString");
                // Only the trimmed copy is tested for blank or the null marker; the untrimmed text
                // is what reaches the base parser. The marker comparison is exact and
                // case-sensitive, so the marker typed in another case is parsed as a number and
                // not treated as null.
                string newValue = ((string)value).Trim();
                // Check for non empty value or a null value
                if (newValue.Length != 0 && newValue != nullValue)
                    sP = new SurveyProperty(false, base.ConvertFrom(context, culture, value));
            }
            // Create an empty survey property if the value is nul
            if (sP == null)
                sP = new SurveyProperty();
            return sP;
        }

        /// <inheritdoc />
        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            if (value == null)
                return null;
            object retVal = null;

            // A SurveyProperty target goes back through ConvertFrom, so only string input gives a
            // filled property. A null value gives null, not an empty SurveyProperty.
            if (destinationType.Equals(typeof(String)))
                retVal = value.ToString();
            else if (destinationType.Equals(typeof(SurveyProperty)))
                retVal = ConvertFrom(context, culture, value);
            else
                retVal = base.ConvertTo(context, culture, value, destinationType);

            return retVal;
        }
    }

    /// <summary>
    /// Provides a Short converter class for generic data type properties.  
    /// </summary>
    [HostProtection(SecurityAction.LinkDemand, SharedState = true)]
    public class ShortDataConverter : System.ComponentModel.Int16Converter
    {
        /// <summary>
        /// Initializes a new instance of the ShortDataConverter class. 
        /// </summary>
        public ShortDataConverter() : base() { }

        /// <inheritdoc />
        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            // Same rules as IntDataConverter.ConvertFrom: blank, the null marker, null or
            // non-string input becomes an empty SurveyProperty.
            SurveyProperty sP = null;

            if (value != null && value is string)
            {
                string nullValue = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("NullUIString");
                string newValue = ((string)value).Trim();
                // Check for non empty value or a null value
                if (newValue.Length != 0 && newValue != nullValue)
                    sP = new SurveyProperty(false, base.ConvertFrom(context, culture, value));
            }
            // Create an empty survey property if the value is nul
            if (sP == null)
                sP = new SurveyProperty();
            return sP;
        }

        /// <inheritdoc />
        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            if (value == null)
                return null;
            object retVal = null;

            if (destinationType.Equals(typeof(String)))
                retVal = value.ToString();
            else if (destinationType.Equals(typeof(SurveyProperty)))
                retVal = ConvertFrom(context, culture, value);
            else
                retVal = base.ConvertTo(context, culture, value, destinationType);

            return retVal;
        }
    }

    /// <summary>
    /// Provides a double converter class for generic data type properties.  
    /// </summary>
    [HostProtection(SecurityAction.LinkDemand, SharedState = true)]
    public class DoubleDataConverter : System.ComponentModel.DoubleConverter
    {
        /// <summary>
        /// Initializes a new instance of the DoubleDataConverter class. 
        /// </summary>
        public DoubleDataConverter() : base() { }

        /// <inheritdoc />
        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            // Same rules as IntDataConverter.ConvertFrom: blank, the null marker, null or
            // non-string input becomes an empty SurveyProperty.
            SurveyProperty sP = null;

            if (value != null && value is string)
            {
                string nullValue = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("NullUIString");
                string newValue = ((string)value).Trim();
                // Check for non empty value or a null value
                if (newValue.Length != 0 && newValue != nullValue)
                    sP = new SurveyProperty(false, base.ConvertFrom(context, culture, value));
            }
            // Create an empty survey property if the value is nul
            if (sP == null)
                sP = new SurveyProperty();
            return sP;
        }

        /// <inheritdoc />
        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            if (value == null)
                return null;
            object retVal = null;

            if (destinationType.Equals(typeof(String)))
                retVal = value.ToString();
            else if (destinationType.Equals(typeof(SurveyProperty)))
                retVal = ConvertFrom(context, culture, value);
            else
                retVal = base.ConvertTo(context, culture, value, destinationType);

            return retVal;
        }
    }

    /// <summary>
    /// Provides a Datetime converter class for generic data type properties.  
    /// </summary>
    [HostProtection(SecurityAction.LinkDemand, SharedState = true)]
    public class DateTimeDataConverter : System.ComponentModel.DateTimeConverter
    {
        /// <summary>
        /// Initializes a new instance of the DateTimeDataConverter class. 
        /// </summary>
        public DateTimeDataConverter() : base() { }

        /// <inheritdoc />
        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            // Same rules as IntDataConverter.ConvertFrom: blank, the null marker, null or
            // non-string input becomes an empty SurveyProperty.
            SurveyProperty sP = null;

            if (value != null && value is string)
            {
                string nullValue = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("NullUIString");
                string newValue = ((string)value).Trim();
                // Check for non empty value or a null value
                if (newValue.Length != 0 && newValue != nullValue)
                    sP = new SurveyProperty(false, base.ConvertFrom(context, culture, value));
            }
            // Create an empty survey property if the value is nul
            if (sP == null)
                sP = new SurveyProperty();
            return sP;
        }

        /// <inheritdoc />
        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            if (value == null)
                return null;
            object retVal = null;

            if (destinationType.Equals(typeof(String)))
                retVal = value.ToString();
            else if (destinationType.Equals(typeof(SurveyProperty)))
                retVal = ConvertFrom(context, culture, value);
            else
                retVal = base.ConvertTo(context, culture, value, destinationType);

            return retVal;
        }
    }

    /// <summary>
    /// Provides a String converter class for generic data type properties.  
    /// </summary>
    [HostProtection(SecurityAction.LinkDemand, SharedState = true)]
    public class StringDataConverter : System.ComponentModel.StringConverter
    {
        /// <summary>
        /// Initializes a new instance of the StringDataConverter class. 
        /// </summary>
        public StringDataConverter() : base() { }

        /// <inheritdoc />
        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            // Same rules as IntDataConverter.ConvertFrom. A blank string therefore cannot be
            // stored as a value; it always becomes an empty SurveyProperty.
            SurveyProperty sP = null;

            if (value != null && value is string)
            {
                string nullValue = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("NullUIString");
                string newValue = ((string)value).Trim();
                // Check for non empty value or a null value
                if (newValue.Length != 0 && newValue != nullValue)
                    sP = new SurveyProperty(false, base.ConvertFrom(context, culture, value));
            }
            // Create an empty survey property if the value is nul
            if (sP == null)
                sP = new SurveyProperty();
            return sP;
        }

        /// <inheritdoc />
        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            if (value == null)
                return null;
            object retVal = null;

            if (destinationType.Equals(typeof(String)))
                retVal = value.ToString();
            else if (destinationType.Equals(typeof(SurveyProperty)))
                retVal = ConvertFrom(context, culture, value);
            else
                retVal = base.ConvertTo(context, culture, value, destinationType);

            return retVal;
        }
    }

    /// <summary>
    /// Provides a Boolean converter class for generic data type properties.  
    /// </summary>
    [HostProtection(SecurityAction.LinkDemand, SharedState = true)]
    public class BooleanDataConverter : System.ComponentModel.BooleanConverter
    {
        // List of values for drop down selection
        private ArrayList values = new ArrayList();

        /// <summary>
        /// Initializes a new instance of the BooleanDataConverter class. 
        /// </summary>
        public BooleanDataConverter() : base() { }

        /// <inheritdoc />
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        /// <inheritdoc />
        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            // Unlike the other converters, a null value gives null here, not an empty
            // SurveyProperty.
            if (value == null)
                return null;

            SurveyProperty sP = null;
            string nullValue = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("NullUIString");
            // Check if Null value is selected
            if (value is string && ((string)value).Trim() == nullValue)
                sP = new SurveyProperty();

            // Only the exact null marker gives an empty property. Every other value, blank text
            // included, is handed to the base boolean parser.
            if (sP == null)
                sP = new SurveyProperty(false, base.ConvertFrom(context, culture, value));
            return sP;
        }

        /// <inheritdoc />
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value,
            Type destinationType)
        {
            if (value == null)
                return null;

            object retVal = null;

            if (value != null)
            {
                if (destinationType.Equals(typeof(String)))
                    retVal = value.ToString();
                else if (destinationType.Equals(typeof(SurveyProperty)))
                    retVal = ConvertFrom(context, culture, value);
            }

            if (retVal == null)
                retVal = base.ConvertTo(context, culture, value, destinationType);

            return retVal;
        }

        /// <inheritdoc />
        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // The list is filled once per converter instance and reused. The order is the empty
            // (null) entry first, then true, then false.
            if (values.Count == 0)
            {
                values.Add(new SurveyProperty());
                values.Add(new SurveyProperty(false, true));
                values.Add(new SurveyProperty(false, false));
            }

            return new StandardValuesCollection(values);
        }
    }

    /// <summary>
    /// Provides KeyValueAttribute class for any generic properties.  
    /// </summary>
    [HostProtection(SecurityAction.LinkDemand, SharedState = true)]
    public class KeyValueAttribute : Attribute
    {
        /// <summary>
        /// Initializes a new instance of the KeyValueAttribute class. 
        /// </summary>
        /// <param name="key">The key name.</param>
        public KeyValueAttribute(string key)
        {
            this.key = key;
        }

        private string key;

       /// <summary>
        /// Gets the key name.
        /// </summary>
        public string Key
        {
            get { return key; }
        }
    } 

    /// <summary>
    /// Provides TitleValueAttribute class for any generic properties.  
    /// </summary>
    [HostProtection(SecurityAction.LinkDemand, SharedState = true)]
    public class TitleValueAttribute : Attribute
    {
        /// <summary>
        /// Initializes a new instance of the TitleValueAttribute class. 
        /// </summary>
        /// <param name="title">The value of Dialog Title.</param>
        public TitleValueAttribute(string title)
        {
            string localTitle = LocalizedStrings.GetString(title);
            // Falls back to the raw title when the lookup returns null or empty, so an unlocalized
            // key is shown as given.
            this.title = (localTitle == null || localTitle.Length == 0) ? title : localTitle;
        }

        private string title;

        /// <summary>
        /// Gets a value of Title
        /// </summary>
        public string Title
        {
            get { return title; }
        }
    }

    /// <summary>
    /// Provides a CollectionStringAttribute class which is used for adding user defined values to the drop down. 
    /// </summary>
    [HostProtection(SecurityAction.LinkDemand, SharedState = true)]
    public class CollectionStringAttribute : Attribute
    {

        /// <summary>
        /// Initializes a new instance of the CollectionStringAttribute class. 
        /// </summary>
        /// <param name="collStr">A collection of string value with c# syntax</param>
        public CollectionStringAttribute(string collStr) : this(collStr, true) { }

        //Arraylist to store the values.
        private ArrayList values = new ArrayList();

        //To decide wheter NULL value is needed
        private bool addNullValue = true;

        /// <summary>
        /// Initializes a new instance of the CollectionStringAttribute class.
        /// </summary>
        /// <param name="collStr">A collection of string value with c# syntax</param>
        /// <param name="addNullValue">whether or not to add null value</param>
        public CollectionStringAttribute(string collStr, bool addNullValue)
        {
            // Splits on commas and strips spaces and double quotes from each entry, dropping
            // entries left empty. For example "\"A\", \"B\",," gives A and B. A comma inside
            // quotes still splits the entry.
            string[] tempValues = collStr.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries);

            char[] trimchar = new char[] { ' ', '\"' };
            this.addNullValue = addNullValue;
            foreach (string str in tempValues)
            {
                string value = str.Trim(trimchar);
                if (value != null && value.Length != 0)
                    values.Add(value);
            }
        }

        /// <summary>
        /// Initializes a new instance of the CollectionStringAttribute class. 
        /// </summary>
        /// <param name="collStr">A collection of string value with c# syntax</param>
        /// <param name="custDefault">custom defined default value for the dropdown</param>
        public CollectionStringAttribute(string collStr, string custDefault)
        {
            string[] tempValues = collStr.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries);

            // The custom default is added first and unfiltered, ahead of the parsed values. This
            // constructor leaves addNullValue at its initial true.
            values.Add(custDefault);

            char[] trimchar = new char[] { ' ', '\"' };

            foreach (string str in tempValues)
            {
                string value = str.Trim(trimchar);
                if (value != null && value.Length != 0)
                    values.Add(value);
            }
        }

        /// <summary>
        /// Gets a ArrayList object.
        /// </summary>
        public ArrayList Values
        {
            get { return values; }
        }

        /// <summary>
        /// Gets a bool value
        /// </summary>
        public bool AddNullValue
        {
            get { return addNullValue; }
        }
    }

    /// <summary>
    /// Provides a DateTimeEditor class which shows a drop down dialog box for date selection. 
    /// </summary>
    [HostProtection(SecurityAction.LinkDemand, SharedState = true)]
    public class DateTimeEditor : UITypeEditor
    {
        /// <summary>
        /// Initializes a new instance of the DateTimeEditor class. 
        /// </summary>
        public DateTimeEditor() : base() { }

        /// <inheritdoc />
       [PermissionSetAttribute(SecurityAction.Demand, Name = "FullTrust")]
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.DropDown;
        }

        /// <inheritdoc />
        [PermissionSetAttribute(SecurityAction.Demand, Name = "FullTrust")]
        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            IWindowsFormsEditorService svc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));

            if (svc != null)
            {
                DateTime dt;
                // DateTime.MinValue stands for "no date" both going in and coming out, so a
                // missing value and a MinValue date are handled alike.
                SurveyProperty sp = value as SurveyProperty;
                if (sp != null)
                    dt = sp.Value is DateTime ? ((DateTime)sp.Value) : DateTime.MinValue;
                else
                    dt = value is DateTime ? ((DateTime)value) : DateTime.MinValue;

                DateTimeCtrl ctrl = new DateTimeCtrl(svc, dt);
                // Closes any drop-down already open before this control is shown. DropDownControl
                // does not return until the drop-down closes.
                svc.CloseDropDown();
                svc.DropDownControl(ctrl);
                // On Escape - return the original value.
                if (ctrl.DateTimeValue == DateTime.MinValue)
                    return value;
                // Only reached when the control reports a non-MinValue date; Escape or closing
                // without a change keeps the original value.
                return new SurveyProperty(false, ctrl.DateTimeValue);
            }
            return value;
        }
    }

    /// <summary>
    /// Provides a DateTimeCtrl class. User control for showing a Month Calendar and DatePicker control in a combo dialog. 
    /// </summary>
    [HostProtection(SecurityAction.LinkDemand, SharedState = true)]
    public class DateTimeCtrl : System.Windows.Forms.UserControl
    {
        System.ComponentModel.IContainer components = null;
        private DateTimePicker dtPicker;
        private MonthCalendar mCalendar;
        private bool escPressed = false;
        private IWindowsFormsEditorService edSvc;
        private DateTime dateTime = DateTime.MinValue;

        /// <summary>
        /// Initializes a new instance of the DateTimeCtrl class. 
        /// </summary>
        public DateTimeCtrl()
        {
            // User Control initialization
            InitializeComponent();
        }

        /// <summary>
        /// Initializes a new instance of the DateTimeCtrl class. 
        /// </summary>
        /// <param name="edSvc">An IWindowsFormsEditorService</param>
        /// <param name="dateTime">A DateTime</param>
        public DateTimeCtrl(IWindowsFormsEditorService edSvc, DateTime dateTime)
            : this()
        {
            this.edSvc = edSvc;
            // MinValue and MaxValue are kept out of the controls because they lie outside the
            // range MonthCalendar and DateTimePicker accept. Setting dtPicker.Value raises
            // ValueChanged, which fills dateTime. The reset below undoes that, so closing without
            // a change yields MinValue and the editor keeps the original value.
            if (dateTime != DateTime.MinValue && dateTime != DateTime.MaxValue)
            {
                mCalendar.SetDate(dateTime);
                dtPicker.Value = dateTime;
            }

            // Reset dateTime value.
            this.dateTime = System.DateTime.MinValue;

            // Sized to hold the calendar above the picker with one pixel to spare. For example, a
            // 178x155 calendar and a 20-high picker give 179x176.
            this.SuspendLayout();
            // Determine size based on controls
            this.Size = new System.Drawing.Size(mCalendar.Width + 1, dtPicker.Height + mCalendar.Height + 1);
            mCalendar.Location = new System.Drawing.Point(0, 0);
            dtPicker.Location = new System.Drawing.Point(0, mCalendar.Height);
            this.ResumeLayout();

        }

        /// <summary>
        ///  Dispose all resources on closing of all controls
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Initialize Date Time Picker and Month Calendar control.
        /// </summary>
        private void InitializeComponent()
        {
            this.dtPicker = new System.Windows.Forms.DateTimePicker();
            this.mCalendar = new System.Windows.Forms.MonthCalendar();
            this.SuspendLayout();
            // 
            // dtPicker
            // 
            this.dtPicker.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.dtPicker.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this.dtPicker.Location = new System.Drawing.Point(0, 158);
            this.dtPicker.Name = "dtPicker";
            this.dtPicker.ShowUpDown = true;
            this.dtPicker.Size = new System.Drawing.Size(178, 20);
            this.dtPicker.TabIndex = 1;

            this.dtPicker.ValueChanged += new EventHandler(dtPicker_ValueChanged);
            this.dtPicker.PreviewKeyDown += new PreviewKeyDownEventHandler(dtPicker_PreviewKeyDown);
            // 
            // mCalendar
            // 
            this.mCalendar.Dock = System.Windows.Forms.DockStyle.Top;
            this.mCalendar.Location = new System.Drawing.Point(0, 0);
            this.mCalendar.Name = "mCalendar";
            this.mCalendar.TabIndex = 0;
            this.mCalendar.DateSelected += new DateRangeEventHandler(mCalendar_DateSelected);
            this.mCalendar.PreviewKeyDown += new PreviewKeyDownEventHandler(mCalendar_PreviewKeyDown);

            // 
            // DateTimeCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.PreviewKeyDown += new PreviewKeyDownEventHandler(DateTimeCtrl_PreviewKeyDown);
            this.Controls.Add(this.mCalendar);
            this.Controls.Add(this.dtPicker);
            this.Name = "DateTimeCtrl";
            this.Size = new System.Drawing.Size(10, 10);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Handles if the escape key is pressed while datetimepicker control is selected.
        /// </summary>
        /// <param name="sender">The event source.</param>
        /// <param name="e">The event data.</param>
        private void DateTimeCtrl_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
        {
            // Close the Drop Down on Escape.
            if (e.KeyCode == System.Windows.Forms.Keys.Escape)
            {
                // Escape sets a flag that stays set for the life of this control. After that,
                // DateTimeValue reports MinValue whatever was picked, and the editor returns the
                // original value.
                dateTime = DateTime.MinValue;
                escPressed = true;
            }
        }

        /// <summary>
        /// Handles if the escape key is pressed while month calendar control is selected.
        /// </summary>
        /// <param name="sender">The event source.</param>
        /// <param name="e">The event data.</param>
        private void mCalendar_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
        {
            if (e.KeyCode == System.Windows.Forms.Keys.Escape)
            {
                dateTime = DateTime.MinValue;
                escPressed = true;
            }
        }

        /// <summary>
        /// Handles if the escape key is pressed while datetimepicker control is selected.
        /// </summary>
        /// <param name="sender">The event source.</param>
        /// <param name="e">The event data.</param>
        private void dtPicker_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
        {
            if (e.KeyCode == System.Windows.Forms.Keys.Escape)
            {
                dateTime = DateTime.MinValue;
                escPressed = true;
            }
        }

        /// <summary>
        /// Gets called when dates are selected from the datetimepicker control.
        /// </summary>
        /// <param name="sender">The event source</param>
        /// <param name="e">An EventArgs that contains the event data.</param>
        private void dtPicker_ValueChanged(object sender, EventArgs e)
        {
            DateTime dtpDt = dtPicker.Value;
            DateTime mcDt = mCalendar.SelectionStart;
            // Joins the calendar's day with the picker's hour, minute and second and keeps the
            // calendar's Kind; milliseconds are dropped. For example, a picker time of
            // 14:30:05.250 gives that day at 14:30:05.
            dateTime = new DateTime(mcDt.Year, mcDt.Month, mcDt.Day, dtpDt.Hour, dtpDt.Minute, dtpDt.Second, mcDt.Kind);
        }

        /// <summary>
        /// Gets called when dates are selected from the MonthCalendar control.
        /// </summary>
        /// <param name="sender">The event source</param>
        /// <param name="e">An DateRangeEventArgs that contains event data.</param>
        private void mCalendar_DateSelected(object sender, DateRangeEventArgs e)
        {
            DateTime dt = dtPicker.Value;
            dateTime = e.Start;
            // Takes the picker's current time, so the time must be set before a day is chosen.
            // Choosing a day closes the drop-down, which commits the value.
            dateTime = new DateTime(e.Start.Year, e.Start.Month, e.Start.Day, dt.Hour, dt.Minute, dt.Second,
                                    e.Start.Kind);
            // edSvc is set only by the two-argument constructor; this handler relies on it.
            edSvc.CloseDropDown();
        }

        /// <summary>
        /// Gets or sets the value of Datetime.
        /// </summary>
        public DateTime DateTimeValue
        {
            get
            {
                // Escape wins over any date chosen before or after it.
                if (!escPressed)
                    return dateTime;
                else
                    return DateTime.MinValue;
            }
            set
            {
                dateTime = value;
            }
        }
    }

    [HostProtection(SecurityAction.LinkDemand, SharedState = true)]
    internal class SaveFileDialogEditor : UITypeEditor
    {
        /// <summary>
        /// Static and shared by every editor instance. The engine and the owner must be set before
        /// a property is edited, or the dialog opens without a filter or title.
        /// </summary>
        private static SvImportExportEngine ieEngine;
        private static System.Windows.Forms.IWin32Window owner = null;

        public SaveFileDialogEditor() : base() { }

        public static SvImportExportEngine IEEngine
        {
            get { return ieEngine; }
            set { ieEngine = value; }
        }

        public static IWin32Window Owner
        {
            get { return owner; }
            set { owner = value; }
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            if (provider != null)
            {
                IWindowsFormsEditorService svc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));

                SurveyProperty sp = value as SurveyProperty;
                // A value that is not a SurveyProperty, or a missing editor service, leaves the
                // value unchanged without showing a dialog.
                if (svc == null || sp == null)
                    return value;

                using (SaveFileDetailDialog saveFileDialog = new SaveFileDetailDialog())
                {
                    // context must carry a PropertyDescriptor, since InitializeDialog reads its
                    // attributes.
                    InitializeDialog(saveFileDialog, context);                  
                    if (!sp.IsNull)
                        saveFileDialog.FileName = sp.ToString();
                    // Only OK replaces the value; cancelling returns the original property
                    // untouched.
                    if (saveFileDialog.ShowDialog(SaveFileDialogEditor.owner) == DialogResult.OK)
                        value = new SurveyProperty(false, saveFileDialog.FileName);
                }
                
            }
            return value;
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        private void InitializeDialog(SaveFileDetailDialog saveFileDialog, ITypeDescriptorContext context)
        {
            // Retrieve Attribute for key and file filter.
            KeyValueAttribute kva = context.PropertyDescriptor.Attributes[typeof(KeyValueAttribute)] as KeyValueAttribute;
            // Retrieve title of dialog
            TitleValueAttribute tva = context.PropertyDescriptor.Attributes[typeof(TitleValueAttribute)] as TitleValueAttribute;

            // All three are needed to configure the dialog; if any is missing, the dialog opens
            // with its defaults.
            if (ieEngine == null || kva == null || tva == null)
                return;

            // Initialize the dialog with filter information
            ISvIoFormat[] expFormatsForKey = ieEngine.ExportFormatsByKey(kva.Key);
            saveFileDialog.Filter = SvImportExportEngine.BuildFormatString(expFormatsForKey, false);

            saveFileDialog.Title = tva.Title;
            saveFileDialog.CheckPathExists = true;
            saveFileDialog.Icon = Icons.MapIcon;
            saveFileDialog.RestoreDirectory = true;
        }
    }

    /// <summary> 
    /// An custom editor class for string[] datatype with IEnumerable interface. 
    /// Allows you override how a collection appears within a PropertyGrid.
    /// </summary>
    [HostProtection(SecurityAction.LinkDemand, SharedState = true)]
    public class StringCollectionEditor : CollectionEditor
    {
        /// <summary>
        /// Read from the property's ReadOnlyAttribute on each edit and passed to the form, which
        /// makes its text box read-only.
        /// </summary>
        private bool isReadOnly;
        /// <summary>
        /// Initializes a new instance of the StringCollectionEditor class. 
        /// </summary>
        /// <param name="type">The type of collection for this editor</param>
        public StringCollectionEditor(Type type)
            : base(type.Equals(typeof(SurveyProperty)) ? typeof(string[]) : type)
        { }

        /// <summary>
        /// Provides a custom StringCollectionForm for the Collection form object.
        /// </summary>
        /// <returns>A System.ComponentModel.StringCollectionForm.</returns>
        protected override CollectionForm CreateCollectionForm()
        {
            return new StringCollectionForm(this, isReadOnly);
        }

        /// <summary>
        /// Edits the specified object's value using the editor style indicated by the GetEditStyle method.
        /// </summary>
        /// <param name="context">ITypeDescriptorContext</param>
        /// <param name="provider">IServiceProvider</param>
        /// <param name="value">object</param>
        /// <returns>The new value of the object</returns>
        [PermissionSetAttribute(SecurityAction.Demand, Name = "FullTrust")]
        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            SurveyProperty svProperty = value as SurveyProperty;

            // Filled from the property text split on both '\r' and '\n' with empty entries
            // removed. For example "a\r\n\r\nb" gives "a" and "b", so blank lines are never
            // carried into the editor.
            List<string> strCol = new List<string>();

            // To store the string collection on selected object. 
            //Split the whole string by '/r/n'      
            if (svProperty != null)
                strCol.AddRange(svProperty.ToString().Split(new char[] { '\n', '\r' }, StringSplitOptions.RemoveEmptyEntries));

            // to check if the object was readonly
            if (context.PropertyDescriptor != null)
            {
                ReadOnlyAttribute ra = context.PropertyDescriptor.
           Attributes[typeof(ReadOnlyAttribute)] as ReadOnlyAttribute;
                if (ra != null)
                {
                    // Reads the attribute's non-public field by name.
                    System.Reflection.FieldInfo attField = ra.GetType().GetField("isReadOnly",
                 System.Reflection.BindingFlags.NonPublic |
                 System.Reflection.BindingFlags.Instance);
                    isReadOnly = (bool)attField.GetValue(ra);
                }
            }

            // Update the string collection object
            strCol = base.EditValue(context, provider, strCol) as List<string>;

            // A read-only property is returned as it came in, whatever the form reported.
            if (isReadOnly)
                return svProperty;

            // Split the string list back to the single string by '\r\n' and store it on the original param.
            string valueStr = null;

            if (strCol != null && strCol.Count != 0)
            {
                // Lines are rejoined with "\r\n" to match the split above. For example "a" and "b"
                // give "a\r\nb".
                valueStr = string.Join("\r\n", strCol.ToArray());

                // A new, dirty property is made only when the old one was empty or the text
                // changed, so an unchanged edit keeps the original instance.
                if (svProperty.IsNull || valueStr != svProperty.ToString())
                {
                    svProperty = new SurveyProperty(false, valueStr);
                    svProperty.IsDirty = true; //Update the dirty bit
                }
            }
            else if (svProperty.Value != null) //If the user does not fill any lines, then we treat that string as NULL string.
            {
                // An empty list clears a property that held a value and marks it dirty. An
                // already-empty property is returned as is.
                svProperty = new SurveyProperty();
                svProperty.IsDirty = true; //Update the dirty bit
            }

            return svProperty;
        }

        private class StringCollectionForm : CollectionForm
        {
            private StringCollectionEditor editor;

            // Create a textbox on the custom from to display the collection;
            System.Windows.Forms.Label lblInstruction;
            System.Windows.Forms.Button btnOk;
            System.Windows.Forms.Button btnCancel;
            System.Windows.Forms.TextBox txtValues;

            public StringCollectionForm(CollectionEditor editor) : base(editor)
            {
                this.editor = (StringCollectionEditor)editor;
                this.InitializeComponent();

                this.HookEvents();
            }

            /// <summary>
            /// Specific constructor for MGRA page. sets the read only value.
            /// </summary>
            /// <param name="editor">a StringCollectionEditor</param>
            /// <param name="isReadOnly">a bool</param>
            public StringCollectionForm(CollectionEditor editor, bool isReadOnly) : base(editor)
            {
                // Used by CreateCollectionForm; the read-only flag is applied after the controls
                // exist and before the events are hooked.
                this.editor = (StringCollectionEditor)editor;
                this.InitializeComponent();

                this.txtValues.ReadOnly = isReadOnly;
                this.HookEvents();
            }


            private void Editor_keyDown(object sender, KeyEventArgs e)
            {
                if (e.KeyCode == Keys.Escape)
                {
                    // Escape acts as Cancel, whose DialogResult is Cancel, so the collection is
                    // left unchanged.
                    btnCancel.PerformClick();
                    e.Handled = true;
                }
            }

            private void HookEvents()
            {//Esc stops editing.
                // Only OK is hooked: the edited text is turned into items once, on OK, not as the
                // user types.
                this.txtValues.KeyDown += new KeyEventHandler(Editor_keyDown);
                this.btnOk.Click += new System.EventHandler(this.btnOk_click);
            }

            private void InitializeComponent()
            {
                this.lblInstruction = new System.Windows.Forms.Label();
                this.btnOk = new System.Windows.Forms.Button();
                this.btnCancel = new System.Windows.Forms.Button();
                this.txtValues = new System.Windows.Forms.TextBox();
                this.SuspendLayout();
                // 
                // lblInstruction
                // 
                this.lblInstruction.AutoSize = true;
                this.lblInstruction.Location = new System.Drawing.Point(10, 9);
                this.lblInstruction.Size = new System.Drawing.Size(227, 13);
                this.lblInstruction.TabIndex = 0;
                this.lblInstruction.Text = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("TxtEdtStringCollection");
                // 
                // btnOk
                // 
                this.btnOk.Anchor = (AnchorStyles.Bottom | AnchorStyles.Right);
                this.btnOk.Location = new System.Drawing.Point(205, 271);
                this.btnOk.Size = new System.Drawing.Size(100, 25);
                this.btnOk.TabIndex = 2;
                this.btnOk.Text = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("btnOkTxt");
                this.btnOk.UseVisualStyleBackColor = true;
                // 
                // btnCancel
                // 
                this.btnCancel.Anchor = (AnchorStyles.Bottom | AnchorStyles.Right);
                this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
                this.btnCancel.Location = new System.Drawing.Point(311, 271);
                this.btnCancel.Size = new System.Drawing.Size(100, 25);
                this.btnCancel.TabIndex = 3;
                this.btnCancel.Text = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("btnCancelTxt");
                this.btnCancel.UseVisualStyleBackColor = true;
                // 
                // txtValues
                // 
                this.txtValues.AcceptsReturn = true;
                this.txtValues.Anchor = ((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right;
                this.txtValues.Location = new System.Drawing.Point(13, 25);
                this.txtValues.Multiline = true;
                this.txtValues.ScrollBars = ScrollBars.Both;
                this.txtValues.Size = new System.Drawing.Size(398, 239);
                this.txtValues.TabIndex = 4;
                this.txtValues.WordWrap = false;
                // 
                // StringCollectionForm
                // 
                this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
                this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
                this.ClientSize = new System.Drawing.Size(423, 306);
                this.Controls.Add(this.txtValues);
                this.Controls.Add(this.btnCancel);
                this.Controls.Add(this.btnOk);
                this.Controls.Add(this.lblInstruction);
                this.MaximizeBox = false;
                this.MinimizeBox = false;
                this.MinimumSize = new System.Drawing.Size(431, 340);
                this.ShowIcon = true;
                this.Icon = Icons.MapIcon;
                this.ShowInTaskbar = false;
                this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
                this.Text = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("TxtTitleStringCollectionEditor");
                this.HelpRequested += new HelpEventHandler(StringCollectionForm_HelpRequested);
                this.ResumeLayout(false);
                this.PerformLayout();
            }

            // If we don't want to handle the property change frequently, handle it when we click OK.
            private void btnOk_click(object sender, EventArgs e)
            {

                // Splitting on '\n' and trimming '\r' accepts both "\r\n" and bare "\n" line ends.
                // Blank lines in the middle stay here but are dropped later by the split in
                // EditValue.
                char[] sep = new char[] { '\n' };
                char[] trim = new char[] { '\r' };

                // Split the textbox's contents by newline character and check against
                // the current collection            
                string[] newValues = this.txtValues.Text.Split(sep);

                // Get the collection to check for modification
                object[] currentValues = this.Items;

                // Trim the unwanted end-of-line characters
                int rows = newValues.Length;
                for (int i = 0; i < rows; i++)
                    newValues[i] = newValues[i].Trim(trim);

                // Check the if there is any modification made by the user. 
                bool modified = true;
                // The text counts as unchanged only if it has the same number of lines and each
                // line equals the current item in order. Otherwise it counts as modified.
                if (rows == currentValues.Length) //If the counts are equal, check to see the content. 
                {
                    // iterate through the entire collection to find out non-matching values
                    int i;
                    for (i = 0; i < rows; i++)
                    {
                        if (!newValues[i].Equals((string)currentValues[i]))
                            break;
                    }
                    if (i == rows) //The pair equals, meaning that no modification is made.
                        modified = false;
                }

                // If the collection contains modified values, do the following
                if (!modified) //No modification. Simply return.
                    this.DialogResult = DialogResult.Cancel;
                else
                {
                    // Only one trailing empty line is removed. For example "a\r\nb\r\n" gives the
                    // three entries "a", "b" and "", which are stored as "a" and "b".
                    if (newValues.Length > 0 && newValues[newValues.Length - 1].Length == 0) //if there is an empty last line, remove it.
                        rows = rows - 1;
                    //Values is modified, so set the new values to the item collection
                    object[] values = new object[rows];
                    for (int i = 0; i < rows; i++)
                        values[i] = newValues[i];

                    //This will update the collection
                    this.Items = values;
                    // OK tells the collection editor to take the new Items; Cancel above leaves
                    // them as they were.
                    this.DialogResult = DialogResult.OK;
                }
                this.Close();
            }


            /// <summary>
            /// Set the string that will be shown on the custom collection form.
            /// </summary>
            protected override void OnEditValueChanged()
            {
                // Get the item collections
                object[] values = this.Items;
                string strValues = string.Empty;

                // Format the values for editing
                for (int i = 0; i < values.Length; i++)
                {
                    if (values[i] is string)
                    {
                        strValues += (string)values[i];
                        // No line break follows the last item, so untouched text splits back to
                        // exactly the current items and OK reports no change.
                        if (i != values.Length - 1) // do not append \r\n after the last line 
                            strValues += "\r\n"; //used a specific string instead of Environment.Newline to avoid windows/MAC's different linebreaks. We just stick to \r\n. 
                    }
                }
                this.txtValues.Text = strValues;
            }

            private void StringCollectionForm_HelpRequested(object sender, HelpEventArgs hlpevent)
            {
                Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(null, "field_note_editor_dialog_box");
            }
        }
    }

    [HostProtection(SecurityAction.LinkDemand, SharedState = true)] 
    public class PropertySorterConverter : ExpandableObjectConverter
    {
        /// <summary>
        /// Static, so turning sorting off affects every grid using this converter until it is
        /// turned back on.
        /// </summary>
        private static bool isSortAllowed = true;

        /// <summary>
        /// Initializes a new instance of the PropertySorterConverter class. 
        /// </summary>
        public PropertySorterConverter() : base() { }

        public static bool IsSortAllowed
        {
            get { return isSortAllowed; }
            set { isSortAllowed = value; }
        }

        /// <inheritdoc />
        public override bool GetPropertiesSupported(ITypeDescriptorContext context)
        {
            return true;
        }


        /// <inheritdoc />
        public override PropertyDescriptorCollection GetProperties(ITypeDescriptorContext context, object value, Attribute[] attributes)
        {
            // With sorting off, properties keep the order TypeDescriptor returns.
            PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties(value, attributes);
            if (!isSortAllowed)
                return pdc;

            // Create an order list
            ArrayList orderList = new ArrayList();
            foreach (PropertyDescriptor pd in pdc)
            {
                // Properties without a PropertyOrderAttribute get int.MaxValue >> 1 (1073741823).
                // They sort after every property given a smaller order.
                Attribute attribute = pd.Attributes[typeof(PropertyOrderAttribute)];
                if (attribute != null)
                {
                    PropertyOrderAttribute poa = (PropertyOrderAttribute)attribute;
                    orderList.Add(new PropertyOrderPair(pd.Name, poa.Order));
                }
                else
                    orderList.Add(new PropertyOrderPair(pd.Name, int.MaxValue >> 1));
            }

            // Perform the sort
            orderList.Sort();

            // Build resultant sorted list.
            ArrayList propertyNames = new ArrayList();
            foreach (PropertyOrderPair pop in orderList)
                propertyNames.Add(pop.Name);

            // Reorders by the sorted names; the descriptors themselves are those returned above.
            return pdc.Sort((string[])propertyNames.ToArray(typeof(string)));
        }
    }    
}
