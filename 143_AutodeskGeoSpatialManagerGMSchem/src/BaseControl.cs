/*
 * Base editor panel that holds a source item, an optional target item, the owning
 * SchemaEditorForm, and commit and rollback delegates for subclasses to use. Commit first asks the
 * overridable CheckValidated and then runs the overridable DoCommit. It turns WarningException and
 * ErrorException into messages on the main form and routes any other exception to GMErrorHandler.
 * Subclasses expose their buttons through AcceptButton and CancelButton, and the change setters
 * enable or disable the accept button. Clone copies the shared references from another panel,
 * reloads values through InitializeDataValue and carries over the logical change flag.
 */
using System;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class BaseControl : UserControl
    {
        #region private members
        private Item m_sourceItem;

        private Item m_targetItem;

        private SchemaEditorForm m_mainForm;

        private Action.RollbackHandler m_rollback;

        private Action.CommitHandler m_commit;

        /// <summary>
        /// Records only the logical change state; physical mapping changes are tracked in the next
        /// field, and both start false.
        /// </summary>
        private bool m_isChanged = false;
        private bool m_isPhysicalMappingChanged = false;

        /// <summary>
        /// Leaves the items, the form and both handlers null until Clone copies them from another
        /// panel.
        /// </summary>
        internal BaseControl()
        { 
        }
        #endregion

        #region public methods

        public BaseControl(SchemaEditorForm mainForm, Item sourceItem, Item targetItem, Action.RollbackHandler rollback, Action.CommitHandler commit)
        {
            m_sourceItem = sourceItem;
            m_targetItem = targetItem;
            m_mainForm = mainForm;
            m_rollback = rollback;
            m_commit = commit;
        }

        public bool IsChanged
        {
            get
            {
                return m_isChanged;
            }
        }
    
        /// <summary>
        /// IsChanged keeps only the logical flag, but the accept button is enabled when either flag
        /// is true: SetLogicalOrPhysicalChanged(false, true) leaves IsChanged false and still
        /// enables the button. No button is touched when the subclass does not override
        /// AcceptButton.
        /// </summary>
        public void SetLogicalOrPhysicalChanged(bool isLogicalChanged, bool isPhysicalChanged)
        {
            m_isChanged = isLogicalChanged;
            if (AcceptButton != null)
            {
                AcceptButton.Enabled = (isLogicalChanged || isPhysicalChanged);
            }
        }

        public bool IsPhysicalMappingChanged
        {
            get
            {
                return m_isPhysicalMappingChanged;
            }
            set
            {
                m_isPhysicalMappingChanged = value;
            }
        }

        /// <summary>
        /// Enables the accept button from the physical flag alone, without consulting IsChanged,
        /// and stores the flag that IsPhysicalMappingChanged returns.
        /// </summary>
        public void SetPhysicalMappingChanged(bool isPhysicalMappingChanged)
        {
            m_isPhysicalMappingChanged = isPhysicalMappingChanged;
            if (AcceptButton != null)
            {
                AcceptButton.Enabled = m_isPhysicalMappingChanged;
            }
        }
        /// <summary>
        /// Returns false without any message when validation fails; otherwise the result is
        /// whatever DoCommit returns, or false when it throws.
        /// </summary>
        public bool Commit()
        {
            bool resutl = false;

            if (!CheckValidated())
            { 
                return false;
            }

            try
            {
                resutl =  DoCommit();
            }
            catch (WarningException we)
            {
                MainForm.DisplayWarningMessage(we.Message);
                resutl = false;
            }
            catch (ErrorException ee)
            {
                MainForm.DisplayErrorMessage(ee.Message);
                resutl = false;
            }
            catch (Exception e)
            {
                resutl = false;
                // Any other exception is handed to the GMErrorHandler singleton with this panel as
                // the source.
                GMErrorHandler.Instance().HandleException(this, e);
            }
            return resutl;
        }

        /// <summary>
        /// Always reports true; the rollback delegate runs only when one is set.
        /// </summary>
        public bool Cancel()
        {
            if (null != m_rollback)
            {
                m_rollback();
            }

            return true;
        }

        /// <summary>
        /// Copies the form, items and handlers by reference but not the physical mapping flag.
        /// InitializeDataValue runs after the copy so overrides can read the new items, and the
        /// change flags are then restored with the physical flag set to false.
        /// </summary>
        public virtual void Clone(BaseControl control)
        {
            this.m_mainForm = control.m_mainForm;
            this.m_sourceItem = control.m_sourceItem;
            this.m_targetItem = control.m_targetItem;
            this.m_rollback = control.m_rollback;
            this.m_commit = control.m_commit;
            this.InitializeDataValue();
            this.SetLogicalOrPhysicalChanged(control.IsChanged, false);
        }

        #endregion
        #region protected methods

        /// <summary>
        /// The base version commits nothing and reports failure, so a panel that does not override
        /// it always makes Commit return false.
        /// </summary>
        protected virtual bool DoCommit()
        {
            return false;
        }

        /// <summary>
        /// Every panel passes validation unless a subclass overrides this.
        /// </summary>
        protected virtual bool CheckValidated()
        {
            return true;
        }

        protected virtual void InitializeDataValue()
        {
        }
        #endregion
        #region properties

        /// <summary>
        /// Null means the change-flag setters have no button to enable; subclasses override this
        /// and CancelButton to expose their own buttons.
        /// </summary>
        public virtual Button AcceptButton
        {
            get
            {
                return null;
            }
        }
        public virtual Button CancelButton
        {
            get
            {
                return null;
            }
        }

        public Item SourceItem
        {
            get
            {
                return this.m_sourceItem;
            }
            set
            {
                m_sourceItem = value;
            }
        }

        /// <summary>
        /// Set only by the constructor or by Clone; there is no setter.
        /// </summary>
        public Item TargetItem
        {
            get
            {
                return this.m_targetItem;
            }
        }

        protected SchemaEditorForm MainForm
        {
            get
            {
                return this.m_mainForm;
            }
        }

        public Action.CommitHandler CommitHandle
        {
            get
            {
                return this.m_commit;
            }
            set
            {
                this.m_commit = value;
            }

        }

        public Action.RollbackHandler RollbackHandle
        {
            get
            {
                return this.m_rollback;
            }
            set
            {
                this.m_rollback = value;
            }
        }
        #endregion

        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // BaseControl
            // 
            this.Name = "BaseControl";
            this.ResumeLayout(false);

        }
    }
}
