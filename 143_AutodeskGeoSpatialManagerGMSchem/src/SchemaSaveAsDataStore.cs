/*
 * Panel that lists the given data stores in a drop-down and commits the chosen one through the
 * commit handler. The list is filled on Load in the same order as m_lstDataStore, so a drop-down
 * index is also a list index. Choosing any entry marks the panel as logically changed and enables
 * the commit button. Committing passes the chosen store's key path, joined with '.', to the
 * handler.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public partial class SchemaSaveAsDataStore : BaseControl
    {
        List<DataStore> m_lstDataStore;
        Schema _schema;

        /// <summary>
        /// The schema is the source item, and there is no target item.
        /// </summary>
        public SchemaSaveAsDataStore(SchemaEditorForm mainForm, Schema schema, Action.RollbackHandler rollback, Action.CommitHandler commit, List<DataStore> lstDataStore)

            : base(mainForm, schema, null, rollback, commit)
        {
            this._schema = schema;
            this.m_lstDataStore = lstDataStore;
            InitializeComponent();
            // The physical flag is still false at this point, so the commit button starts disabled
            // until a store is picked.
            SetLogicalOrPhysicalChanged(false, IsPhysicalMappingChanged);
        }

        public override Button AcceptButton
        {
            get
            {
                return btnCommit;
            }
        }

        public override Button CancelButton
        {
            get
            {
                return btnRollback;
            }
        }

        /// <summary>
        /// CheckValidated has already ensured a selection, so index is at least 0. The drop-down
        /// shows GetPath text, but the handler receives GetKeyPath.
        /// </summary>
        protected override bool DoCommit()
        {
            int index = lstDataStore.SelectedIndex;
            DataStore store = m_lstDataStore[index];
            string strStore = store.GetKeyPath('.');

            return CommitHandle(strStore);
        }

        protected override bool CheckValidated()
        {
            if (lstDataStore.SelectedItem == null)
            {
                return false;
            }
            return true;
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            this.Commit();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Cancel();
        }

        private void SchemaSaveAsDataStore_Load(object sender, EventArgs e)
        {
            foreach (DataStore store in m_lstDataStore)
            {
                lstDataStore.Items.Add(store.GetPath('.'));
            }
        }

        private void btnCancel_Click_1(object sender, EventArgs e)
        {
            this.Cancel();
        }

        /// <summary>
        /// Any selection counts as a logical change, which sets IsChanged and enables the commit
        /// button.
        /// </summary>
        private void lstDataStore_SelectedIndexChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }
    }
}
