/*
 * A user control with one text field for distance resolution, one for bearing resolution, and
 * three editable drop-down lists for bearing unit, reference direction and reference meridian. It
 * reports two kinds of activity to whoever hosts it. When one of the five inputs gains focus, it
 * raises DescriptorEvent with a fixed key naming that field. When an input's text changes, it
 * raises SaveChange with that input control as sender, so the host can read the new value from it.
 * The constructor fills the three lists from localized strings after InitializeComponent has
 * created the controls.
 */
namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;
    using Autodesk.Map.Metadata.FGDC.Custom;

    /// <summary>
    /// Component for horizontal distance and bearing editing
    /// </summary>
    public class FGDCHorizontalDistance : System.Windows.Forms.UserControl
    {
        #region Controls
        /// <summary>
        /// Container that Dispose releases when disposing is true; Dispose checks it for null
        /// before use.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label labeldistres;
        private System.Windows.Forms.Label labelbearunit;
        private System.Windows.Forms.Label labelbearrefm;
        private System.Windows.Forms.Label labelbearrefd;
        private System.Windows.Forms.Label labelbearres;
        private System.Windows.Forms.TextBox textBoxdistres;
        private System.Windows.Forms.TextBox textBoxbearres;
        /// <summary>
        /// The last three textBox fields are ComboBox instances. Their TextChanged events, not
        /// selection events, drive SaveChange, so both picking an item and typing report a change.
        /// </summary>
        private System.Windows.Forms.ComboBox textBoxbearunit;
        private System.Windows.Forms.ComboBox textBoxbearrefd;
        private System.Windows.Forms.ComboBox textBoxbearrefm;
         #endregion
        /// <summary>
        /// Delegates for pass descriptor event
        /// </summary>
        public System.EventHandler<DescriptorEventArgs> DescriptorEvent;

            /// <summary>
            /// Backing delegate for the SaveChange event. The explicit add/remove accessors only
            /// combine into it. The TextChanged handlers invoke this field, because an event with
            /// custom accessors cannot be invoked by its own name.
            /// </summary>
            private System.EventHandler _saveChange;
        /// <summary>
        /// Dispose method - release user control resource
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            // Managed cleanup runs only on the explicit Dispose path; the finalizer path
            // (disposing false) goes straight to the base class.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FGDCHorizontalDistance));
            this.labeldistres = new System.Windows.Forms.Label();
            this.labelbearunit = new System.Windows.Forms.Label();
            this.labelbearrefm = new System.Windows.Forms.Label();
            this.labelbearrefd = new System.Windows.Forms.Label();
            this.labelbearres = new System.Windows.Forms.Label();
            this.textBoxdistres = new System.Windows.Forms.TextBox();
            this.textBoxbearres = new System.Windows.Forms.TextBox();
            this.textBoxbearunit = new System.Windows.Forms.ComboBox();
            this.textBoxbearrefd = new System.Windows.Forms.ComboBox();
            this.textBoxbearrefm = new System.Windows.Forms.ComboBox();
            this.SuspendLayout();
            // 
            // labeldistres
            // 
            resources.ApplyResources(this.labeldistres, "labeldistres");
            this.labeldistres.Name = "labeldistres";
            // 
            // labelbearunit
            // 
            resources.ApplyResources(this.labelbearunit, "labelbearunit");
            this.labelbearunit.Name = "labelbearunit";
            // 
            // labelbearrefm
            // 
            resources.ApplyResources(this.labelbearrefm, "labelbearrefm");
            this.labelbearrefm.Name = "labelbearrefm";
            // 
            // labelbearrefd
            // 
            resources.ApplyResources(this.labelbearrefd, "labelbearrefd");
            this.labelbearrefd.Name = "labelbearrefd";
            // 
            // labelbearres
            // 
            resources.ApplyResources(this.labelbearres, "labelbearres");
            this.labelbearres.Name = "labelbearres";
            // 
            // textBoxdistres
            // 
            resources.ApplyResources(this.textBoxdistres, "textBoxdistres");
            this.textBoxdistres.Name = "textBoxdistres";
            this.textBoxdistres.TextChanged += new System.EventHandler(this.textBoxdistres_TextChanged);
            // 
            // textBoxbearres
            // 
            resources.ApplyResources(this.textBoxbearres, "textBoxbearres");
            this.textBoxbearres.Name = "textBoxbearres";
            this.textBoxbearres.TextChanged += new System.EventHandler(this.textBoxbearres_TextChanged);
            // 
            // textBoxbearunit
            // 
            this.textBoxbearunit.FormattingEnabled = true;
            resources.ApplyResources(this.textBoxbearunit, "textBoxbearunit");
            this.textBoxbearunit.Name = "textBoxbearunit";
            this.textBoxbearunit.TextChanged += new System.EventHandler(this.textBoxbearunit_TextChanged);
            // 
            // textBoxbearrefd
            // 
            this.textBoxbearrefd.FormattingEnabled = true;
            resources.ApplyResources(this.textBoxbearrefd, "textBoxbearrefd");
            this.textBoxbearrefd.Name = "textBoxbearrefd";
            this.textBoxbearrefd.TextChanged += new System.EventHandler(this.textBoxbearrefd_TextChanged);
            // 
            // textBoxbearrefm
            // 
            this.textBoxbearrefm.FormattingEnabled = true;
            resources.ApplyResources(this.textBoxbearrefm, "textBoxbearrefm");
            this.textBoxbearrefm.Name = "textBoxbearrefm";
            this.textBoxbearrefm.TextChanged += new System.EventHandler(this.textBoxbearrefm_TextChanged);
            // 
            // FGDCHorizontalDistance
            // 
            this.Controls.Add(this.labelbearunit);
            this.Controls.Add(this.labelbearrefm);
            this.Controls.Add(this.labelbearrefd);
            this.Controls.Add(this.labelbearres);
            this.Controls.Add(this.textBoxdistres);
            this.Controls.Add(this.textBoxbearres);
            this.Controls.Add(this.textBoxbearunit);
            this.Controls.Add(this.labeldistres);
            this.Controls.Add(this.textBoxbearrefd);
            this.Controls.Add(this.textBoxbearrefm);
            this.Name = "FGDCHorizontalDistance";
            resources.ApplyResources(this, "$this");
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
        #region constructor
        /// <summary>
        /// Constructor 
        /// </summary>
        public FGDCHorizontalDistance()
        {
            // Must run first: it creates the combo boxes that the following lines fill, so calling
            // Items before it would hit null fields.
            InitializeComponent();

            //Load combobox data
            this.textBoxbearunit.BeginUpdate();
            // Clearing first means the list holds exactly the localized entries added below,
            // whatever ApplyResources may have put there.
            this.textBoxbearunit.Items.Clear();
            // The order of these Add calls fixes each item's index, from decimal degrees at 0
            // through grads at 6. If a key has no resource entry, GetString yields an empty
            // string, so a blank item is added rather than an exception thrown.
            this.textBoxbearunit.Items.Add(ResourceMgr.Instance.GetString("HorizontalGeographic_DecimalDegrees"));
            this.textBoxbearunit.Items.Add(ResourceMgr.Instance.GetString("HorizontalGeographic_DecimalMinutes"));
            this.textBoxbearunit.Items.Add(ResourceMgr.Instance.GetString("HorizontalGeographic_DecimalSeconds"));
            this.textBoxbearunit.Items.Add(ResourceMgr.Instance.GetString("HorizontalGeographic_DegreesAndDecimalMinutes"));
            this.textBoxbearunit.Items.Add(ResourceMgr.Instance.GetString("HorizontalGeographic_DegreesMinutesAndDecimalSeconds"));
            this.textBoxbearunit.Items.Add(ResourceMgr.Instance.GetString("HorizontalGeograhpic_Radians"));
            this.textBoxbearunit.Items.Add(ResourceMgr.Instance.GetString("HorizontalGeograhpic_Grads"));
            // Paired with BeginUpdate so the list repaints once after all seven items are in.
            this.textBoxbearunit.EndUpdate();

            this.textBoxbearrefd.BeginUpdate();
            this.textBoxbearrefd.Items.Clear();
            // Two entries, so the reference direction indices run 0 and 1.
            this.textBoxbearrefd.Items.Add(ResourceMgr.Instance.GetString("HorizontalDistance_North"));
            this.textBoxbearrefd.Items.Add(ResourceMgr.Instance.GetString("HorizontalDistance_South"));
            this.textBoxbearrefd.EndUpdate();

            this.textBoxbearrefm.BeginUpdate();
            this.textBoxbearrefm.Items.Clear();
            // Five meridian entries, indices 0 to 4, in the order added.
            this.textBoxbearrefm.Items.Add(ResourceMgr.Instance.GetString("HorizontalDistance_Assumed"));
            this.textBoxbearrefm.Items.Add(ResourceMgr.Instance.GetString("HorizontalDistance_Grid"));
            this.textBoxbearrefm.Items.Add(ResourceMgr.Instance.GetString("HorizontalDistance_Magnetic"));
            this.textBoxbearrefm.Items.Add(ResourceMgr.Instance.GetString("HorizontalDistance_Astronmic"));
            this.textBoxbearrefm.Items.Add(ResourceMgr.Instance.GetString("HorizontalDistance_Geodetic"));
            this.textBoxbearrefm.EndUpdate();

            //register events.
            this.textBoxbearrefd.Enter += new System.EventHandler(this.textBoxbearrefd_Enter);
            // Enter fires when a control receives focus. With these registrations, tabbing or
            // clicking into any input raises DescriptorEvent once, carrying that field's key.
            this.textBoxbearrefm.Enter += new System.EventHandler(this.textBoxbearrefm_Enter);
            this.textBoxbearres.Enter += new System.EventHandler(this.textBoxbearres_Enter);
            this.textBoxbearunit.Enter += new System.EventHandler(this.textBoxbearunit_Enter);
            this.textBoxdistres.Enter += new System.EventHandler(this.textBoxdistres_Enter);


        }
        #endregion
        #region pass descriptor event
        /// <summary>
        /// distres textbox enter event handler
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxdistres_Enter(object sender, EventArgs e)
        {
            // The host gets the focused control as sender and the string key distres in the args.
            // The key, not the control, is what identifies the field.
            DescriptorEventArgs de = new DescriptorEventArgs("distres");
            // With no subscriber the delegate is null, and invoking it would throw
            // NullReferenceException. The other four Enter handlers repeat this guard.
            if (DescriptorEvent != null)
            {
                DescriptorEvent(sender, de);
            }
        }
        /// <summary>
        /// Bearing unit textbox enter event handler
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxbearunit_Enter(object sender, EventArgs e)
        {
            // Same pattern with the key bearunit; each handler differs only in its key string.
            DescriptorEventArgs de = new DescriptorEventArgs("bearunit");
            if (DescriptorEvent != null)
            {
                DescriptorEvent(sender, de);
            }
        }
        /// <summary>
        /// Bearing resolution textbox event handler
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxbearres_Enter(object sender, EventArgs e)
        {
            DescriptorEventArgs de = new DescriptorEventArgs("bearres");
            if (DescriptorEvent != null)
            {
                DescriptorEvent(sender, de);
            }
        }
        /// <summary>
        /// Bearing reference meridian textbox enter event handler
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxbearrefm_Enter(object sender, EventArgs e)
        {
            DescriptorEventArgs de = new DescriptorEventArgs("bearrefm");
            if (DescriptorEvent != null)
            {
                DescriptorEvent(sender, de);
            }
        }
        /// <summary>
        /// Bearing Reference Direction textbox enter event handler
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxbearrefd_Enter(object sender, EventArgs e)
        {
            DescriptorEventArgs de = new DescriptorEventArgs("bearrefd");
            if (DescriptorEvent != null)
            {
                DescriptorEvent(sender, de);
            }
        }  
        #endregion
        
        #region User Input changed data save back event handler
        /// <summary>
        /// Save user input back. 
        /// </summary>
        public event EventHandler SaveChange
        {
            // Subscriptions are merged into _saveChange with delegate combine, so several hosts
            // can listen and each is called in subscription order.
            add { _saveChange += value; }
            remove { _saveChange -= value; }
        }
        /// <summary>
        /// Save Distance Represenation back notification.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxdistres_TextChanged(object sender, EventArgs e)
        {
            // Passes the text box itself as sender and forwards e unchanged. TextChanged also
            // fires when code sets Text, so a host loading values into these controls will receive
            // SaveChange calls too.
            if ((null != _saveChange))
                _saveChange(this.textBoxdistres, e);
        }
        /// <summary>
        /// Save bearing distance representation 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxbearres_TextChanged(object sender, EventArgs e)
        {
            // Same forwarding for the bearing resolution field.
            if ((null != _saveChange))
                _saveChange(this.textBoxbearres, e);
        }
        /// <summary>
        /// Save Bearing unit changed data
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxbearunit_TextChanged(object sender, EventArgs e)
        {
            // Fires whether the unit was typed or chosen from the list, since both change Text.
            if ((null != _saveChange))
                _saveChange(this.textBoxbearunit, e);
        }
        /// <summary>
        /// Save Bearing data for Reference direction. 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxbearrefd_TextChanged(object sender, EventArgs e)
        {
            // Forwards reference direction changes with the combo box as sender.
            if ((null != _saveChange))
                _saveChange(this.textBoxbearrefd, e);
        }
        /// <summary>
        /// Save bearing reference meridian 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxbearrefm_TextChanged(object sender, EventArgs e)
        {
            // Forwards reference meridian changes with the combo box as sender.
            if ((null != _saveChange))
                _saveChange(this.textBoxbearrefm, e);
        }
        #endregion

       


    }
}
