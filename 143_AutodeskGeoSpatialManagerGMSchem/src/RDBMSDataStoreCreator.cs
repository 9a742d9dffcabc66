/*
 * Collects the settings for a new data store in a modal Windows Forms dialog: name, password,
 * description, coordinate system, extents, resolution, tablespace and an FDO-enabled-schema flag.
 * A static factory per backend reuses one shared form, sets its title and coordinate-system mode,
 * then calls the matching Initialize...DataValues method to fill and enable or disable the
 * controls. OK runs ValidateDataValues and closes with DialogResult.OK only when every check
 * passes; the caller then reads the public properties. The _isSRIDAllowed flag splits
 * coordinate-system handling: when set, names must come from a supplied list and are picked with
 * OracleCSPicker; otherwise the SelectCoordSystemClick event supplies a string that CoordSysHelper
 * checks and turns into WKT.
 */
using System;
using System.Windows.Forms;
using System.Collections;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class RDBMSDataStoreCreator : Form
    {
        private System.ComponentModel.Container components = null;
        private System.Windows.Forms.Label lblDataStoreName;
        private System.Windows.Forms.TextBox EditName;
        private System.Windows.Forms.Label lblPasswd;
        private System.Windows.Forms.Label lblConfirmPasswd;
        private System.Windows.Forms.Label lblDescription;
        private System.Windows.Forms.TextBox EditDescription;
        private System.Windows.Forms.Label lblCS;
        private System.Windows.Forms.TextBox EditMinX;
        private System.Windows.Forms.TextBox EditMinY;
        private System.Windows.Forms.TextBox EditMaxX;
        private System.Windows.Forms.TextBox EditMaxY;
        private System.Windows.Forms.Label lblX;
        private System.Windows.Forms.Label lblY;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label lblResolution;
        private System.Windows.Forms.TextBox EditResolution;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.MaskedTextBox EditPassword;
        private System.Windows.Forms.MaskedTextBox EditConfirmPassword;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel4;
        /// <summary>
        /// True only after OracleInstance; it decides how CSName, ValidateDataValues and
        /// btnCSPicker_Click treat the coordinate-system text box.
        /// </summary>
        private bool _isSRIDAllowed;
        private System.Collections.ArrayList _lstSRID;
        /// <summary>
        /// Names accepted in SRID mode; ValidateDataValues uses a name's index here to read the
        /// same position in _lstWkt, so the two lists are expected to line up.
        /// </summary>
        private System.Collections.ArrayList _lstCSName;
        private System.Collections.ArrayList _lstWkt;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel3;
        private System.Windows.Forms.TextBox csName;
        private System.Windows.Forms.Label lblExtents;
        private System.Windows.Forms.Button btnCSPicker;
        private System.Windows.Forms.ComboBox cmbTableSpace;
        private System.Windows.Forms.Button btnHelp;
        private System.Windows.Forms.Label lblMinimum;
        private System.Windows.Forms.Label lblMaximum;
        private System.Windows.Forms.CheckBox checkBoxFdoEnabledSchema;

        // Delegate method for handling SelectCoordSystemClick event.
        public delegate string SelectCoordSystemClickHandler();
        /// <summary>
        /// Raised by btnCSPicker_Click only outside SRID mode; a null or empty return means nothing
        /// was chosen, and with several handlers attached only the last handler's return value is
        /// used.
        /// </summary>
        public event SelectCoordSystemClickHandler SelectCoordSystemClick;

        public string DataStoreName { get { return EditName.Text; } }
        public string Passwd { get { return EditPassword.Text; } }
        public string Description { get { return EditDescription.Text; } }
        /// <summary>
        /// Returns "" when nothing is selected, which is always the case for the non-Oracle setups
        /// because they clear the combo box.
        /// </summary>
        public string TableSpace
        {
            get
            {
                if (cmbTableSpace.SelectedItem == null)
                {
                    return "";
                }
                else
                {
                    return (string) cmbTableSpace.SelectedItem;
                }
            }
        }
        /// <summary>
        /// A blank or whitespace-only box yields 0; other text goes through Double.Parse with the
        /// current culture, which throws on a non-number, so the value is meant to be read after
        /// ValidateDataValues has accepted it. MinY, MaxX and MaxY below follow the same rule.
        /// </summary>
        public double MinX
        {
            get
            {
                if (EditMinX.Text.Trim() != String.Empty)
                {
                    return Double.Parse(EditMinX.Text);
                }
                else return 0;
            }
        }
        public double MinY
        {
            get
            {
                if (EditMinY.Text.Trim() != String.Empty)
                {
                    return Double.Parse(EditMinY.Text);
                }
                else return 0;
            }
        }
        public double MaxX
        {
            get
            {
                if (EditMaxX.Text.Trim() != String.Empty)
                {
                    return Double.Parse(EditMaxX.Text);
                }
                else return 0;
            }
        }
        public double MaxY
        {
            get
            {
                if (EditMaxY.Text.Trim() != String.Empty)
                {
                    return Double.Parse(EditMaxY.Text);
                }
                else return 0;
            }
        }
        /// <summary>
        /// In SRID mode, returns the text only if it equals an entry of _lstCSName, else "".
        /// Otherwise, text that CoordSysHelper rejects gives "", text that already looks like WKT
        /// is returned as is, and any other supported text is converted to WKT.
        /// </summary>
        public string CSName
        {
            get
            {
                if (_isSRIDAllowed)
                {
                    return _lstCSName.Contains(csName.Text) ? csName.Text : "";
                }
                else
                {
                    if (CoordSysHelper.CheckForSupportedWktBasedCoordsys(csName.Text, false))
                    {
                        if (CoordSysHelper.IsPossiblyWkt(csName.Text))
                        {
                            return csName.Text;
                        }
                        else
                        {
                            return CoordSysHelper.ConvertCSToWkt(csName.Text);
                        }
                    }
                    else
                    {
                        return "";
                    }

                }
            }
        }
        /// <summary>
        /// The raw text box contents, with no list check or WKT conversion.
        /// </summary>
        public string CSNameShort
        {
            get { return csName.Text; }
        }
        public bool IsFdoEnabled
        {
            get { return checkBoxFdoEnabledSchema.Checked; }
        }
        /// <summary>
        /// Parses the text directly with no blank check, unlike the extent properties.
        /// </summary>
        public double Resolution
        {
            get { return double.Parse(EditResolution.Text); }
        }

        /// <summary>
        /// Finds the highest number following the localized prefix among existing names and returns
        /// the prefix plus one more. The prefix match is case-insensitive and must start at index
        /// 0; a suffix that int.Parse rejects counts as 0. Example with prefix P and names P3, p7,
        /// Pabc, Other: 3, 7 and 0 are found, Other is skipped, so the result is P8; an empty list
        /// gives P1.
        /// </summary>
        public string DefaultDSName(ArrayList lstDataStore)
        {
            int maxIndex = 0;
            string defaultDSName = LocalizedStrings.GetString("DSCreator.DefaultDSPrefix");
            string lowerDefaultDSName = defaultDSName.ToLower();

            foreach (string dsName in lstDataStore)
            {
                int dsIndex = 0;
                if (dsName.ToLower().IndexOf(lowerDefaultDSName) == 0)
                {
                    try
                    {
                        dsIndex = int.Parse(dsName.Substring(defaultDSName.Length));
                    }
                    catch (Exception)
                    {
                        dsIndex = 0;
                    }
                    if (dsIndex > maxIndex)
                    {
                        maxIndex = dsIndex;
                    }
                }
            }
            return defaultDSName + (maxIndex + 1).ToString();
        }
        /// <summary>
        /// One form instance is shared by every factory and created on first use; each factory
        /// overwrites the title, the mode and the coordinate-system lists before refilling the
        /// controls, so earlier values are replaced rather than kept.
        /// </summary>
        private static RDBMSDataStoreCreator _creator = null;
        private ArrayList _lstDataStore;
        /// <summary>
        /// The only factory that turns SRID mode on and keeps the SRID, name and WKT lists; the
        /// name and WKT lists are later read together by index.
        /// </summary>
        public static RDBMSDataStoreCreator OracleInstance(string storeName, string passwd, string description, string tableSpace, ArrayList lstDataStore, ArrayList lstTableSpace, ArrayList lstSRID, ArrayList lstCSNames, ArrayList lstWktString, string csName,ArrayList lstExtents,double xyTolerance)
        {
            if (_creator == null)
            {
                _creator = new RDBMSDataStoreCreator();
            }
            _creator.Text = LocalizedStrings.GetString("DSCreator.CreateOracleDS");
            _creator._isSRIDAllowed = true;
            _creator._lstSRID = lstSRID;
            _creator._lstCSName = lstCSNames;
            _creator._lstWkt = lstWktString;

            _creator.InitializeOracleDataValues(storeName, passwd, description, tableSpace, lstDataStore, lstTableSpace, csName,lstExtents,xyTolerance);
            return _creator;
        }
        /// <summary>
        /// The first argument is passed on as the store name, and all three coordinate-system lists
        /// are cleared, so WKT rules apply.
        /// </summary>
        public static RDBMSDataStoreCreator MySQLInstance(string fileName, string description, ArrayList lstDataStore, string csName, ArrayList lstExtents, double xyTolerance)
        {
            if (_creator == null)
            {
                _creator = new RDBMSDataStoreCreator();
            }
            _creator.Text = LocalizedStrings.GetString("DSCreator.CreateMysqlDS");
            _creator._isSRIDAllowed = false;
            _creator._lstSRID = null;
            _creator._lstCSName = null;
            _creator._lstWkt = null;
                     
            _creator.InitializeMySQLDataValues(fileName, description, lstDataStore, csName, lstExtents, xyTolerance);
            return _creator;
        }
        public static RDBMSDataStoreCreator SQLServerInstance(string storeName, string description, ArrayList lstDataStore, string csName, ArrayList lstExtents, double xyTolerance)
        {
            if (_creator == null)
            {
                _creator = new RDBMSDataStoreCreator();
            }
            _creator.Text = LocalizedStrings.GetString("DSCreator.CreateSqlServerDS");
            _creator._isSRIDAllowed = false;
            _creator._lstSRID = null;
            _creator._lstCSName = null;
            _creator._lstWkt = null;

            _creator.InitializeSQLServerDataValues(storeName, description, lstDataStore, csName, lstExtents, xyTolerance);
            return _creator;
        }
        

        /// <summary>
        /// Whitespace-only store names are replaced by DefaultDSName. Both password boxes are
        /// cleared and disabled, which makes ValidateDataValues skip its password checks. The
        /// tablespace combo is emptied and disabled, and the FDO check box is hidden after being
        /// reset to unchecked.
        /// </summary>
        private void InitializeSQLServerDataValues(string storeName, string description, ArrayList lstDataStore,
            string csName, System.Collections.ArrayList lstExtents, double xyTolerance)
        {
            checkBoxFdoEnabledSchema.Checked = false;
            checkBoxFdoEnabledSchema.Enabled= true;
            lblDataStoreName.Text = LocalizedStrings.GetString("DSCreator.DSSQLNameText");
            if (storeName.Trim().Length > 0)
            {
                this.EditName.Text = storeName;
            }
            else
            {
                this.EditName.Text = DefaultDSName(lstDataStore);
            }
            this.EditPassword.Text = "";
            this.EditPassword.Enabled = false;
            this.EditConfirmPassword.Text = "";
            this.EditConfirmPassword.Enabled = false;
            this.EditDescription.Text = description;
            this.csName.Text = csName;

            // Any non-empty list is read as exactly four doubles in the order MinX, MinY, MaxX,
            // MaxY; an empty list blanks all four boxes, which the getters then report as 0.
            if (lstExtents.Count > 0)
            {
                this.EditMinX.Text = ((double)lstExtents[0]).ToString();
                this.EditMinY.Text = ((double)lstExtents[1]).ToString();
                this.EditMaxX.Text = ((double)lstExtents[2]).ToString();
                this.EditMaxY.Text = ((double)lstExtents[3]).ToString();
            }
            else
            {
                this.EditMinX.Text = "";
                this.EditMinY.Text = "";
                this.EditMaxX.Text = "";
                this.EditMaxY.Text = "";
            }
            this.EditResolution.Text = xyTolerance.ToString();
            this.cmbTableSpace.Items.Clear();
            this.cmbTableSpace.Enabled = false;
            this.cmbTableSpace.Text = string.Empty;
            _lstDataStore = lstDataStore;
            checkBoxFdoEnabledSchema.Visible = false;
        }

        /// <summary>
        /// The only factory that passes a caller value for the FDO-enabled flag into the form.
        /// </summary>
        public static RDBMSDataStoreCreator SQLServerSpatialInstance(string storeName, string description, ArrayList lstDataStore, string csName, ArrayList lstExtents, double xyTolerance, bool IsFdoEnabled)
        {
            if (_creator == null)
            {
                _creator = new RDBMSDataStoreCreator();
            }
            _creator.Text = LocalizedStrings.GetString("DSCreator.CreateSqlServerSpatialDS");
            _creator._isSRIDAllowed = false;
            _creator._lstSRID = null;
            _creator._lstCSName = null;
            _creator._lstWkt = null;

            _creator.InitializeSQLServerSpatialDataValues(storeName, description, lstDataStore, csName, lstExtents, xyTolerance, IsFdoEnabled);
            return _creator;
        }

        public static RDBMSDataStoreCreator PostGISInstance(string storeName, string description, ArrayList lstDataStore, string csName, ArrayList lstExtents, double xyTolerance)
        {
            if (_creator == null)
            {
                _creator = new RDBMSDataStoreCreator();
            }
            _creator.Text = LocalizedStrings.GetString("DSCreator.CreatePostGISDS");
            _creator._isSRIDAllowed = false;
            _creator._lstSRID = null;
            _creator._lstCSName = null;
            _creator._lstWkt = null;

            _creator.InitializePostGISDataValues(storeName, description, lstDataStore, csName, lstExtents, xyTolerance);
            return _creator;
        }

        /// <summary>
        /// Same filling as the SQL Server path, except that the FDO check box is left visible and
        /// takes the caller's IsFdoEnabled value last, overriding the earlier reset.
        /// </summary>
        private void InitializeSQLServerSpatialDataValues(string storeName, string description, ArrayList lstDataStore,
            string csName, System.Collections.ArrayList lstExtents, double xyTolerance, bool IsFdoEnabled)
        {
            checkBoxFdoEnabledSchema.Checked = false;
            checkBoxFdoEnabledSchema.Enabled = true;
            lblDataStoreName.Text = LocalizedStrings.GetString("DSCreator.DSSQLSpatialNameText");
            if (storeName.Trim().Length > 0)
            {
                this.EditName.Text = storeName;
            }
            else
            {
                this.EditName.Text = DefaultDSName(lstDataStore);
            }
            this.EditPassword.Text = "";
            this.EditPassword.Enabled = false;
            this.EditConfirmPassword.Text = "";
            this.EditConfirmPassword.Enabled = false;
            this.EditDescription.Text = description;
            this.csName.Text = csName;

            if (lstExtents.Count > 0)
            {
                this.EditMinX.Text = ((double)lstExtents[0]).ToString();
                this.EditMinY.Text = ((double)lstExtents[1]).ToString();
                this.EditMaxX.Text = ((double)lstExtents[2]).ToString();
                this.EditMaxY.Text = ((double)lstExtents[3]).ToString();
            }
            else
            {
                this.EditMinX.Text = "";
                this.EditMinY.Text = "";
                this.EditMaxX.Text = "";
                this.EditMaxY.Text = "";
            }
            this.EditResolution.Text = xyTolerance.ToString();
            this.cmbTableSpace.Items.Clear();
            this.cmbTableSpace.Enabled = false;
            this.cmbTableSpace.Text = string.Empty;
            _lstDataStore = lstDataStore;
            checkBoxFdoEnabledSchema.Visible = true;
            checkBoxFdoEnabledSchema.Checked = IsFdoEnabled;
        }

        /// <summary>
        /// Same filling as the SQL Server path, but the FDO check box ends disabled, hidden and
        /// unchecked, so IsFdoEnabled reports false.
        /// </summary>
        private void InitializePostGISDataValues(string storeName, string description, ArrayList lstDataStore, string csName, System.Collections.ArrayList lstExtents, double xyTolerance)
        {
            checkBoxFdoEnabledSchema.Checked = false;
            checkBoxFdoEnabledSchema.Enabled = false;
            lblDataStoreName.Text = LocalizedStrings.GetString("DSCreator.DSPostGISNameText");
            if (storeName.Trim().Length > 0)
            {
                this.EditName.Text = storeName;
            }
            else
            {
                this.EditName.Text = DefaultDSName(lstDataStore);
            }
            this.EditPassword.Text = "";
            this.EditPassword.Enabled = false;
            this.EditConfirmPassword.Text = "";
            this.EditConfirmPassword.Enabled = false;
            this.EditDescription.Text = description;
            this.csName.Text = csName;

            if (lstExtents.Count > 0)
            {
                this.EditMinX.Text = ((double)lstExtents[0]).ToString();
                this.EditMinY.Text = ((double)lstExtents[1]).ToString();
                this.EditMaxX.Text = ((double)lstExtents[2]).ToString();
                this.EditMaxY.Text = ((double)lstExtents[3]).ToString();
            }
            else
            {
                this.EditMinX.Text = "";
                this.EditMinY.Text = "";
                this.EditMaxX.Text = "";
                this.EditMaxY.Text = "";
            }
            this.EditResolution.Text = xyTolerance.ToString();
            this.cmbTableSpace.Items.Clear();
            this.cmbTableSpace.Enabled = false;
            this.cmbTableSpace.Text = string.Empty;
            _lstDataStore = lstDataStore;
            checkBoxFdoEnabledSchema.Visible = false;
            checkBoxFdoEnabledSchema.Checked = false;
        }


        /// <summary>
        /// Unlike the other initializers, this one does not set the FDO check box's Checked or
        /// Enabled state; it only hides the box, so IsFdoEnabled keeps whatever state the shared
        /// form already had.
        /// </summary>
        private void InitializeMySQLDataValues(string storeName, string description, ArrayList lstDataStore, string csName, System.Collections.ArrayList lstExtents, double xyTolerance)
        {
            lblDataStoreName.Text = LocalizedStrings.GetString("DSCreator.DSMysqlNameText");
            if (storeName.Trim().Length > 0)
            {
                this.EditName.Text = storeName;
            }
            else
            {
                this.EditName.Text = DefaultDSName(lstDataStore);
            }
            this.EditPassword.Text = "";
            this.EditPassword.Enabled = false;
            this.EditConfirmPassword.Text = "";
            this.EditConfirmPassword.Enabled = false;
            this.EditDescription.Text = description;
            this.csName.Text = csName;

            if (lstExtents.Count > 0)
            {
                this.EditMinX.Text = ((double)lstExtents[0]).ToString();
                this.EditMinY.Text = ((double)lstExtents[1]).ToString();
                this.EditMaxX.Text = ((double)lstExtents[2]).ToString();
                this.EditMaxY.Text = ((double)lstExtents[3]).ToString();
            }
            else
            {
                this.EditMinX.Text = "";
                this.EditMinY.Text = "";
                this.EditMaxX.Text = "";
                this.EditMaxY.Text = "";
            }
            this.EditResolution.Text = xyTolerance.ToString();
            this.cmbTableSpace.Items.Clear();
            this.cmbTableSpace.Enabled = false;
            this.cmbTableSpace.Text = string.Empty;
            _lstDataStore = lstDataStore;
            checkBoxFdoEnabledSchema.Visible = false;
        }
        /// <summary>
        /// The FDO box is forced checked, disabled and hidden, so IsFdoEnabled reports true. The
        /// given password fills both boxes so the match check passes until the user edits one of
        /// them.
        /// </summary>
        private void InitializeOracleDataValues(string storeName, string passwd, string description, string tableSpace, ArrayList lstDataStore, ArrayList lstTableSpace, string csName, ArrayList lstExtents, double xyTolerance)
        {
            checkBoxFdoEnabledSchema.Checked = true;
            checkBoxFdoEnabledSchema.Enabled = false;
            lblDataStoreName.Text = LocalizedStrings.GetString("DSCreator.DSOracleNameText");
            if (storeName.Trim().Length > 0)
            {
                this.EditName.Text = storeName;
            }
            else
            {
                this.EditName.Text = DefaultDSName(lstDataStore);
            }
            // Enabling the password boxes is what turns on the empty and mismatch checks in
            // ValidateDataValues.
            this.EditPassword.Enabled = true;
            this.EditPassword.Text = passwd;
            this.EditConfirmPassword.Enabled = true;
            this.EditConfirmPassword.Text = passwd;
            this.EditDescription.Text = description;
            this.csName.Text = csName;

            if (lstExtents.Count > 0)
            {
                this.EditMinX.Text = ((double)lstExtents[0]).ToString();
                this.EditMinY.Text = ((double)lstExtents[1]).ToString();
                this.EditMaxX.Text = ((double)lstExtents[2]).ToString();
                this.EditMaxY.Text = ((double)lstExtents[3]).ToString();
            }
            else
            {
                this.EditMinX.Text = "";
                this.EditMinY.Text = "";
                this.EditMaxX.Text = "";
                this.EditMaxY.Text = "";
            }
            this.EditResolution.Text = xyTolerance.ToString();
            this.cmbTableSpace.Enabled = true;
            this.cmbTableSpace.Items.Clear();
            this.cmbTableSpace.Text = string.Empty;
            // Each tablespace is added, and one is selected when it matches the requested name
            // ignoring case via ToUpper. If several match, the last one stays selected; if none
            // match, nothing is selected and TableSpace returns "".
            foreach (string tb in lstTableSpace)
            {
                int index = this.cmbTableSpace.Items.Add(tb);
                if (tb.ToUpper().Equals(tableSpace.ToUpper()))
                {
                    this.cmbTableSpace.SelectedIndex = index;
                }
            }
            _lstDataStore = lstDataStore;
            checkBoxFdoEnabledSchema.Visible = false;
        }
        

        /// <summary>
        /// Private so instances come only from the static factories, which also fill the controls.
        /// </summary>
        private RDBMSDataStoreCreator()
        {
            InitializeComponent();
            // Return in the open list takes the entry (Mono's list leaves it to OK); its character, which Mono's list
            // hands on to its text box, does not clear the entry taken.
            cmbTableSpace.PreviewKeyDown += (s, e) => e.IsInputKey |= e.KeyCode == Keys.Return && cmbTableSpace.DroppedDown;
            cmbTableSpace.KeyPress += (s, e) => e.Handled |= e.KeyChar == '\r';
        }
        /// <summary>
        /// Checks run in a fixed order and stop at the first failure: name, description, password,
        /// coordinate system, then extents and resolution. Each failure shows a localized message
        /// and returns false, and the name, description and password failures also move focus to
        /// that box. The name-too-long text inserts 30 and the trimmed length, e.g. 30 and 35 for a
        /// 35-character name; the limit itself is decided inside ValidateName.
        /// </summary>
        private bool ValidateDataValues()
        {
            // A throwaway data store used only for its ValidateName and ValidateDesc rules.
            DataStore tempDS = new DataStore(null, "temp", "temp", null, false, false);
            if (NameValidatingError.ErrEmpty == tempDS.ValidateName(this.EditName.Text))
            {
                GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("DSCreator.EmptyDSName"));
                this.EditName.Focus();
                return false;
            }
            else if (NameValidatingError.ErrSpecialCharacter == tempDS.ValidateName(this.EditName.Text))
            {
                GMErrorHandler.Instance().HandleError(this, LocalizedStrings.GetString("DSCreator.InvalidDSName"));

                this.EditName.Focus();
                return false;
            }
            else if (NameValidatingError.ErrTooLong == tempDS.ValidateName(this.EditName.Text))
            {
                string message = LocalizedStrings.GetString("DSCreator.NameTooLong");
                message = message.Replace("$(MAXVALUE)", 30.ToString());
                message = message.Replace("$(CURRENTVALUE)", EditName.Text.Trim().Length.ToString());
                GMErrorHandler.Instance().HandleWarning(this, message);
                this.EditName.Focus();
                return false;
            }
            // The description message inserts 255 and the trimmed description length.
            if (DescValidatingError.ErrTooLong == tempDS.ValidateDesc(this.EditDescription.Text))
            {
                string message = LocalizedStrings.GetString("DSCreator.DescTooLong");
                message = message.Replace("$(MAXVALUE)", 255.ToString());
                message = message.Replace("$(CURRENTVALUE)", EditDescription.Text.Trim().Length.ToString());
                GMErrorHandler.Instance().HandleWarning(this, message);
                this.EditDescription.Focus();
                return false;
            }
            // Password rules apply only when the box is enabled, which only the Oracle initializer
            // does. An empty password is rejected first, then any difference between the two
            // boxes.
            if (this.EditPassword.Enabled)
            {
                if (this.EditPassword.Text == "")
                {
                    GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("DSCreator.EmptyPassword"));
                    this.EditPassword.Focus();
                    return false;
                }
                else
                {
                    if (this.EditPassword.Text != this.EditConfirmPassword.Text)
                    {
                        GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("DSCreator.IncoordinatePassword"));
                        this.EditPassword.Focus();
                        return false;
                    }
                }
            }
            // SRID mode needs an exact entry from the supplied name list; otherwise CoordSysHelper
            // must accept the text. A failure here shows a message but does not move focus.
            if (_isSRIDAllowed)
            {
                if (!_lstCSName.Contains(this.csName.Text))
                {
                    GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("DSCreator.IncorrectCoordinateSystem"));
                    return false;
                }
                else
                {
                    int idxCs = _lstCSName.IndexOf(this.csName.Text);
                    string strWkt = (string)_lstWkt[idxCs];
                }
            }
            else
            {
                if ( !CoordSysHelper.CheckForSupportedWktBasedCoordsys(csName.Text, false))
                {
                    GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("DSCreator.IncorrectCoordinateSystem"));
                    return false;
                }
            }

            // A blank extent or resolution box is allowed, and the extent getters then return 0;
            // non-blank text must parse as a double.
            if (this.EditMinX.Text.Trim() != String.Empty && !ValidateDouble(this.EditMinX.Text))
            {
                GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("DSCreator.IncorrectMinXFormat"));
                return false;
            }
            if (this.EditMinY.Text.Trim() != String.Empty && !ValidateDouble(this.EditMinY.Text))
            {
                GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("DSCreator.IncorrectMinYFormat"));
                return false;
            }
            if (this.EditMaxX.Text.Trim() != String.Empty && !ValidateDouble(this.EditMaxX.Text))
            {
                GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("DSCreator.IncorrectMaxXFormat"));
                return false;
            }
            if (this.EditMaxY.Text.Trim() != String.Empty && !ValidateDouble(this.EditMaxY.Text))
            {
                GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("DSCreator.IncorrectMaxYFormat"));
                return false;
            }
            if (this.EditResolution.Text.Trim() != String.Empty && !ValidateDouble(this.EditResolution.Text))
            {
                GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("DSCreator.IncorrectResolutionFormat"));
                return false;
            }

            return true;
        }
        /// <summary>
        /// Uses the same Double.Parse call as the property getters, so text accepted here will
        /// parse there too; any exception, including one for null, gives false.
        /// </summary>
        private bool ValidateDouble(string value)
        {
            try
            {
                Double.Parse(value);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// On a failed check the dialog stays open, because ValidateDataValues has already shown
        /// its message.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            if (ValidateDataValues())
            {
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
        }
        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// Outside SRID mode the button raises SelectCoordSystemClick, and nothing happens if no
        /// handler is attached or the handler returns an empty string. A returned string replaces
        /// the text box contents, and the extent boxes are overwritten only when GetCoordsysLimits
        /// succeeds and minX differs from maxX. In SRID mode the list-based picker is shown
        /// instead.
        /// </summary>
        private void btnCSPicker_Click(object sender, EventArgs e)
        {
            if (!_isSRIDAllowed)
            {
                // Use the Autocad Command interface to browse for a coordinate system.
                if (SelectCoordSystemClick != null)
                {
                    string wellKnownCrs = SelectCoordSystemClick();

                    if (!String.IsNullOrEmpty(wellKnownCrs))
                    {
                        // Set the text box so GMSE has the ability to easily create a FDO compatible string
                        // based on the user selection.
                        csName.Text = wellKnownCrs;

                        // also try to get the extents of the coordinate system and set them in the text boxes
                        double minX;
                        double minY;
                        double maxX;
                        double maxY;

                        // If the limits cannot be found, the extent boxes keep their current
                        // values.
                        if (CoordSysHelper.GetCoordsysLimits(wellKnownCrs, out minX, out minY, out maxX, out maxY))
                        {
                            if (minX != maxX)    // skip it if it is a null extent
                            {
                                EditMinX.Text = minX.ToString();
                                EditMinY.Text = minY.ToString();
                                EditMaxX.Text = maxX.ToString();
                                EditMaxY.Text = maxY.ToString();
                            }
                        }
                    }
                }
            }
            else
            {
                SelectOracleCS();
            }
        }

        /// <summary>
        /// The picker is given the accepted name list, and its CSIndex on OK indexes that same
        /// list, so the text box always receives a name that passes the SRID-mode check. The using
        /// block disposes the picker whether or not OK was chosen.
        /// </summary>
        private void SelectOracleCS()
        {
            using (OracleCSPicker csPicker = new OracleCSPicker(_lstCSName))
            {
                DialogResult result = csPicker.ShowDialog();
                if (result == DialogResult.OK)
                {
                    csName.Text = (string)_lstCSName[csPicker.CSIndex];
                }
            }
        }

        /// <summary> Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The designer component container is disposed only on an explicit Dispose, not from
            // the finalizer path.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #region Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RDBMSDataStoreCreator));
            this.lblDataStoreName = new System.Windows.Forms.Label();
            this.EditName = new System.Windows.Forms.TextBox();
            this.lblPasswd = new System.Windows.Forms.Label();
            this.lblConfirmPasswd = new System.Windows.Forms.Label();
            this.lblDescription = new System.Windows.Forms.Label();
            this.EditDescription = new System.Windows.Forms.TextBox();
            this.lblCS = new System.Windows.Forms.Label();
            this.EditMinX = new System.Windows.Forms.TextBox();
            this.EditMinY = new System.Windows.Forms.TextBox();
            this.EditMaxX = new System.Windows.Forms.TextBox();
            this.EditMaxY = new System.Windows.Forms.TextBox();
            this.lblX = new System.Windows.Forms.Label();
            this.lblY = new System.Windows.Forms.Label();
            this.tableLayoutPanel4 = new System.Windows.Forms.TableLayoutPanel();
            this.label11 = new System.Windows.Forms.Label();
            this.EditResolution = new System.Windows.Forms.TextBox();
            this.lblResolution = new System.Windows.Forms.Label();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.lblMinimum = new System.Windows.Forms.Label();
            this.lblMaximum = new System.Windows.Forms.Label();
            this.EditConfirmPassword = new System.Windows.Forms.MaskedTextBox();
            this.EditPassword = new System.Windows.Forms.MaskedTextBox();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this.csName = new System.Windows.Forms.TextBox();
            this.btnCSPicker = new System.Windows.Forms.Button();
            this.lblExtents = new System.Windows.Forms.Label();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnHelp = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.cmbTableSpace = new System.Windows.Forms.ComboBox();
            this.checkBoxFdoEnabledSchema = new System.Windows.Forms.CheckBox();
            this.tableLayoutPanel4.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblDataStoreName
            // 
            resources.ApplyResources(this.lblDataStoreName, "lblDataStoreName");
            this.lblDataStoreName.Name = "lblDataStoreName";
            // 
            // EditName
            // 
            resources.ApplyResources(this.EditName, "EditName");
            this.EditName.Name = "EditName";
            // 
            // lblPasswd
            // 
            resources.ApplyResources(this.lblPasswd, "lblPasswd");
            this.lblPasswd.Name = "lblPasswd";
            // 
            // lblConfirmPasswd
            // 
            resources.ApplyResources(this.lblConfirmPasswd, "lblConfirmPasswd");
            this.lblConfirmPasswd.Name = "lblConfirmPasswd";
            // 
            // lblDescription
            // 
            resources.ApplyResources(this.lblDescription, "lblDescription");
            this.lblDescription.Name = "lblDescription";
            // 
            // EditDescription
            // 
            resources.ApplyResources(this.EditDescription, "EditDescription");
            this.EditDescription.Name = "EditDescription";

            // 
            // lblCS
            // 
            resources.ApplyResources(this.lblCS, "lblCS");
            this.lblCS.Name = "lblCS";
            // 
            // EditMinX
            // 
            resources.ApplyResources(this.EditMinX, "EditMinX");
            this.EditMinX.Name = "EditMinX";
            // 
            // EditMinY
            // 
            resources.ApplyResources(this.EditMinY, "EditMinY");
            this.EditMinY.Name = "EditMinY";
            // 
            // EditMaxX
            // 
            resources.ApplyResources(this.EditMaxX, "EditMaxX");
            this.EditMaxX.Name = "EditMaxX";
            // 
            // EditMaxY
            // 
            resources.ApplyResources(this.EditMaxY, "EditMaxY");
            this.EditMaxY.Name = "EditMaxY";
            // 
            // lblX
            // 
            resources.ApplyResources(this.lblX, "lblX");
            this.lblX.Name = "lblX";
            // 
            // lblY
            // 
            resources.ApplyResources(this.lblY, "lblY");
            this.lblY.Name = "lblY";
            // 
            // tableLayoutPanel4
            // 
            resources.ApplyResources(this.tableLayoutPanel4, "tableLayoutPanel4");
            this.tableLayoutPanel4.Controls.Add(this.label11, 1, 16);
            this.tableLayoutPanel4.Controls.Add(this.EditResolution, 1, 15);
            this.tableLayoutPanel4.Controls.Add(this.lblResolution, 1, 14);
            this.tableLayoutPanel4.Controls.Add(this.tableLayoutPanel2, 1, 13);
            this.tableLayoutPanel4.Controls.Add(this.lblCS, 1, 10);
            this.tableLayoutPanel4.Controls.Add(this.EditDescription, 1, 8);
            this.tableLayoutPanel4.Controls.Add(this.lblDescription, 1, 7);
            this.tableLayoutPanel4.Controls.Add(this.EditConfirmPassword, 1, 6);
            this.tableLayoutPanel4.Controls.Add(this.lblConfirmPasswd, 1, 5);
            this.tableLayoutPanel4.Controls.Add(this.EditPassword, 1, 4);
            this.tableLayoutPanel4.Controls.Add(this.lblPasswd, 1, 3);
            this.tableLayoutPanel4.Controls.Add(this.EditName, 1, 2);
            this.tableLayoutPanel4.Controls.Add(this.lblDataStoreName, 1, 1);
            this.tableLayoutPanel4.Controls.Add(this.tableLayoutPanel3, 1, 11);
            this.tableLayoutPanel4.Controls.Add(this.lblExtents, 1, 12);
            this.tableLayoutPanel4.Controls.Add(this.tableLayoutPanel1, 1, 19);

            this.tableLayoutPanel4.Controls.Add(this.cmbTableSpace, 1, 17);
            this.tableLayoutPanel4.Controls.Add(this.checkBoxFdoEnabledSchema, 1, 18);
            this.tableLayoutPanel4.Name = "tableLayoutPanel4";
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // EditResolution
            // 
            resources.ApplyResources(this.EditResolution, "EditResolution");
            this.EditResolution.Name = "EditResolution";
            // 
            // lblResolution
            // 
            resources.ApplyResources(this.lblResolution, "lblResolution");
            this.lblResolution.Name = "lblResolution";
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.lblX, 1, 0);
            this.tableLayoutPanel2.Controls.Add(this.lblY, 2, 0);
            this.tableLayoutPanel2.Controls.Add(this.EditMaxY, 2, 2);
            this.tableLayoutPanel2.Controls.Add(this.EditMinX, 1, 1);
            this.tableLayoutPanel2.Controls.Add(this.EditMaxX, 1, 2);
            this.tableLayoutPanel2.Controls.Add(this.EditMinY, 2, 1);
            this.tableLayoutPanel2.Controls.Add(this.lblMinimum, 0, 1);
            this.tableLayoutPanel2.Controls.Add(this.lblMaximum, 0, 2);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // lblMinimum
            // 
            resources.ApplyResources(this.lblMinimum, "lblMinimum");
            this.lblMinimum.Name = "lblMinimum";
            // 
            // lblMaximum
            // 
            resources.ApplyResources(this.lblMaximum, "lblMaximum");
            this.lblMaximum.Name = "lblMaximum";
            // 
            // EditConfirmPassword
            // 
            resources.ApplyResources(this.EditConfirmPassword, "EditConfirmPassword");
            this.EditConfirmPassword.Name = "EditConfirmPassword";
            this.EditConfirmPassword.PasswordChar = '*';
            // 
            // EditPassword
            // 
            resources.ApplyResources(this.EditPassword, "EditPassword");
            this.EditPassword.Name = "EditPassword";
            this.EditPassword.PasswordChar = '*';
            // 
            // tableLayoutPanel3
            // 
            resources.ApplyResources(this.tableLayoutPanel3, "tableLayoutPanel3");
            this.tableLayoutPanel3.Controls.Add(this.csName, 0, 0);
            this.tableLayoutPanel3.Controls.Add(this.btnCSPicker, 1, 0);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            // 
            // csName
            // 
            resources.ApplyResources(this.csName, "csName");
            this.csName.Name = "csName";
            // 
            // btnCSPicker
            // 
            resources.ApplyResources(this.btnCSPicker, "btnCSPicker");
            this.btnCSPicker.Name = "btnCSPicker";
            this.btnCSPicker.UseVisualStyleBackColor = true;
            this.btnCSPicker.Click += new System.EventHandler(this.btnCSPicker_Click);
            // 
            // lblExtents
            // 
            resources.ApplyResources(this.lblExtents, "lblExtents");
            this.lblExtents.Name = "lblExtents";
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.btnOK, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.btnHelp, 2, 0);
            this.tableLayoutPanel1.Controls.Add(this.btnCancel, 1, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnHelp
            // 
            resources.ApplyResources(this.btnHelp, "btnHelp");
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // cmbTableSpace
            // 
            resources.ApplyResources(this.cmbTableSpace, "cmbTableSpace");
            this.cmbTableSpace.FormattingEnabled = true;
            this.cmbTableSpace.Name = "cmbTableSpace";
            // 
            // checkBoxFdoEnabledSchema
            // 
            resources.ApplyResources(this.checkBoxFdoEnabledSchema, "checkBoxFdoEnabledSchema");
            this.checkBoxFdoEnabledSchema.Checked = true;
            this.checkBoxFdoEnabledSchema.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxFdoEnabledSchema.Name = "checkBoxFdoEnabledSchema";
            this.checkBoxFdoEnabledSchema.UseVisualStyleBackColor = true;
            // 
            // RDBMSDataStoreCreator
            // 

            this.AcceptButton = this.btnOK;
            resources.ApplyResources(this, "$this");

            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.tableLayoutPanel4);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "RDBMSDataStoreCreator";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.tableLayoutPanel4.ResumeLayout(false);
            this.tableLayoutPanel4.PerformLayout();
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.tableLayoutPanel3.ResumeLayout(false);
            this.tableLayoutPanel3.PerformLayout();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
