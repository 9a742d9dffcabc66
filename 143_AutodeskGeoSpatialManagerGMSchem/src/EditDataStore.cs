/*
 * Editor panel for a DataStore. The constructor copies the store's fields into text boxes, and any
 * edit sets the changed flag. On commit, the name and password are validated and the numeric boxes
 * are parsed. All values, plus the parent service's connection name, then go to CommitHandle. The
 * commit and rollback buttons are exposed through AcceptButton and CancelButton and are wired to
 * the base Commit and Cancel. CheckValidated guards the name and password, and DoCommit refuses
 * extents or a resolution that are not numbers.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public partial class EditDataStore : BaseControl
    {
        /// <summary>
        /// Store being edited. It is set in the constructor, replaced by Clone, and read by
        /// InitializeDataValue and DoCommit.
        /// </summary>
        private DataStore _store = null;

        public override System.Windows.Forms.Button AcceptButton
        {
            get
            {
                return this.btnCommit;
            }
        }

        public override System.Windows.Forms.Button CancelButton
        {
            get
            {
                return this.btnRollback;
            }
        }

        public EditDataStore(SchemaEditorForm mainForm, DataStore store, Action.RollbackHandler rollback, 
                            Action.CommitHandler commit, bool isChanged)
            : base(mainForm, store, null, rollback, commit)
        {
            _store = store;

            // Controls must exist before InitializeDataValue writes into them.
            InitializeComponent();
            InitializeDataValue();

            // Filling the boxes fires their TextChanged handlers, and each handler sets the
            // changed flag to true. This call runs last so that the flag reflects the caller's
            // isChanged instead.
            SetLogicalOrPhysicalChanged(isChanged, IsPhysicalMappingChanged);
        }

        public override void Clone(BaseControl control)
        {
            // The cast throws if control is not an EditDataStore. The store is taken over before
            // the base copies its own state.
            _store = ((EditDataStore)control)._store;
            base.Clone(control);
        }

        // Initialize the data values of the controls
        protected override void InitializeDataValue()
        {
            string name = _store.Name;
            string pass = _store.Password;
            string desc = _store.Description;
            string coord = _store.CoordinateSystem;
            int minx = _store.MinX;
            int miny = _store.MinY;
            int maxx = _store.MaxX;
            int maxy = _store.MaxY;
            double resolution = _store.Resolution;
            string tableSpace = _store.TableSpace;


            this.EditName.Text = name;
            this.EditPassword.Text = pass;
            // The confirm box starts equal to the password, so an untouched form passes the match
            // check in CheckValidated.
            this.EditConfirmPassword.Text = pass;
            this.EditDescription.Text = desc;
            this.EditCoordinate.Text = coord;
                
            // Extents are integers and the resolution is a double, turned into text with the
            // current culture. DoCommit parses them back the same way.
            this.EditMinX.Text = minx.ToString();
            this.EditMinY.Text = miny.ToString();
            this.EditMaxX.Text = maxx.ToString();
            this.EditMaxY.Text = maxy.ToString();
            this.EditResolution.Text = resolution.ToString();
            this.EditTableSpace.Text = tableSpace;

            // The limit applies to typing only, so a longer name already loaded above stays in
            // full.
            this.EditName.MaxLength = 30;
        }

        // Check the vaildation of the EditBox
        protected override bool CheckValidated()
        {
            // Checks run in order and stop at the first failure, showing a warning and focusing
            // the field to fix. A name of only spaces counts as blank, but the password is not
            // trimmed, so a single space passes.
            if (this.EditName.Text.Trim() == "")
            { 
                GMErrorHandler.Instance().HandleWarning(this, "DataStore Name should NOT be blank");
                EditName.Focus(); 
                return false; 
            }
            if (this.EditPassword.Text == "")
            { 
                GMErrorHandler.Instance().HandleWarning(this, "Password should NOT be blank");
                EditPassword.Focus(); 
                return false; 
            }
            if (this.EditConfirmPassword.Text!= this.EditPassword.Text)
            { 
                GMErrorHandler.Instance().HandleWarning(this, "Password and confirm are not same");
                // A mismatch puts focus on the password box, not the confirm box.
                EditPassword.Focus(); 
                return false;
            }
        
            return true;
        }

        // Ok button event handler
        protected override bool DoCommit()
        {
            string name = this.EditName.Text;
            string pass = this.EditPassword.Text;
            string desc = this.EditDescription.Text;
            string coord = this.EditCoordinate.Text;
            int minx, miny, maxx, maxy;
            double resolution;
            // The chain short-circuits, so the first box that fails to parse ends it. Extents
            // accept whole numbers only, so a MinX of "10.5" fails and nothing is committed, while
            // a resolution of "0.5" parses as a double.
            if (!int.TryParse(this.EditMinX.Text, out minx) || !int.TryParse(this.EditMinY.Text, out miny)
                || !int.TryParse(this.EditMaxX.Text, out maxx) || !int.TryParse(this.EditMaxY.Text, out maxy)
                || !double.TryParse(this.EditResolution.Text, out resolution))
            {
                GMErrorHandler.Instance().HandleWarning(this, "Extents and resolution should be valid numbers");
                return false;
            }
            string tablespace = this.EditTableSpace.Text;
           // The store's parent must be a Service, or this cast throws. Its connection name is
           // passed along with the edited values.
           string service = ((Service)_store.Parent).ConnectionName;


           // The result of CommitHandle becomes the commit result.
           return CommitHandle(name, pass, desc, coord, minx, miny, maxx, maxy, resolution, tablespace, service);
        }

        private void button1_Click(object sender, EventArgs e)
        {
            // Click handler of btnCommit, attached in InitializeComponent.
            Commit();
        }

        private void button2_Click(object sender, EventArgs e)
        {
            // Click handler of btnRollback, attached in InitializeComponent.
            Cancel();
        }

        private void EditName_TextChanged(object sender, EventArgs e)
        {
            // Each edit box, including both password boxes, marks the logical side as changed and
            // passes the current physical mapping flag through as it is.
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void EditDescription_TextChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void EditMinX_TextChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void EditMinY_TextChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void EditMaxX_TextChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void EditMaxY_TextChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void EditResolution_TextChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void EditTableSpace_TextChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void EditCoordinate_TextChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void EditPassword_TextChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void EditConfirmPassword_TextChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }


        //Clean up any resources being used.
        protected override void Dispose(bool disposing)
        {
            // components is never assigned in this class, so it is disposed only when set.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
