using System;
using System.Collections;
using System.Linq;
using System.Windows.Forms;
using Autodesk.Gis.GeoSpatialPlatform.UI;
using FS = Autodesk.Gis.ObjectModels.FeatureSource;

namespace Autodesk.Gis.Map.UI.DataExtension
{
    /// <summary>
    /// The join dialog's members that its designer code and the commands name:
    /// the command forms of append and edit (by extension name, saving on OK), the secondary table
    /// choice, and OK, which writes the join (attribute relate) into the extension.
    /// </summary>
    public partial class JoinsForm
    {
        /// <summary>Appends a join to the feature source's extension of that name (MapAppendJoin).</summary>
        public unsafe void InitializeToAppend(string SelectedFeatureSource, string SelectedExtension)
        {
            InitializeToAppend(SelectedFeatureSource, NativeMethods.FindExtension(SelectedFeatureSource, SelectedExtension));
            m_bRequiresCommit = true;
        }

        /// <summary>Edits the join of the feature source's extension (MapEditJoin).</summary>
        public unsafe void InitializeToEdit(string SelectedFeatureSource, string SelectedExtension, string SelectedJoin)
        {
            InitializeToEdit(SelectedFeatureSource, NativeMethods.FindExtension(SelectedFeatureSource, SelectedExtension), SelectedJoin);
            m_bRequiresCommit = true;
        }

        /// <summary>A secondary table was chosen: the key grid starts anew with the primary and the
        /// chosen class.</summary>
        private unsafe void ComboBox_SelChanged(object sender, EventArgs e)
        {
            SecondaryTableName = SecondaryDataTableComboBoxTree.SelectedDataName as DataTableDataName;
            if (SecondaryTableName != null && PrimaryTableName != null)
            {
                ClassDefinitionDictionary primaryClasses = new ClassDefinitionDictionary();
                OSGeo.FDO.Schema.ClassDefinition primaryClass = StaticFunctions.GetJoinSecondaryClass(PrimaryTableName.FeatureSource, PrimaryTableName.Schema, PrimaryTableName.DataTable);
                if (primaryClass != null)
                    primaryClasses.Add(primaryClass.Name, primaryClass);
                JoinSecondaryKeyComboBoxGrid.PrimaryClasses = primaryClasses;
                JoinSecondaryKeyComboBoxGrid.SecondaryClass = StaticFunctions.GetJoinSecondaryClass(SecondaryTableName.FeatureSource, SecondaryTableName.Schema, SecondaryTableName.DataTable);
                JoinSecondaryKeyComboBoxGrid.Reset();
            }
            m_bChangeRequiringConfirm = true;
            EnableDisableControls();
        }

        /// <summary>
        /// Writes the join: into the extension given (or the primary class's extension, "class" +
        /// "Extension", made when there is none), a new join named after the secondary class (numbered
        /// when taken) or the join edited: the secondary feature source and class, the key pairs, inner
        /// or left outer, one-to-one or one-to-many. A changed join that layers show asks first. The
        /// feature source is saved when the dialog was opened by a command.
        /// </summary>
        private unsafe void btnOK_Click(object sender, EventArgs e)
        {
            if (!CreateJoin && m_bChangeRequiringConfirm && pExtension != null
                && !ConfirmUi.ModifyJoin(PrimaryTableName.FeatureSource, pExtension->Model.Name, JoinName))
            {
                DialogResult = DialogResult.None;
                return;
            }
            if (pExtension == null)
                pExtension = StaticFunctions.AddStaticExtensionIfNeccessary(PrimaryTableName.FeatureSource, PrimaryTableName.DataTable + "Extension");
            FS.Extension extension = pExtension->Model;
            if (string.IsNullOrEmpty(extension.FeatureClass))
                extension.FeatureClass = PrimaryTableName.Schema + ":" + PrimaryTableName.DataTable;

            FS.AttributeRelate relate = CreateJoin ? null : extension.AttributeRelates.FirstOrDefault(r => r.Name == JoinName);
            if (relate == null)
            {
                string name = SecondaryTableName.DataTable;
                for (int n = 2; extension.AttributeRelates.Any(r => r.Name == name); n++)
                    name = SecondaryTableName.DataTable + n;
                relate = new FS.AttributeRelate { Name = name };
                extension.AttributeRelates.Add(relate);
                JoinName = name;
            }
            relate.ResourceId = NativeMethods.FindFeatureSource(SecondaryTableName.FeatureSource).ToString();
            relate.AttributeClass = SecondaryTableName.Schema + ":" + SecondaryTableName.DataTable;
            relate.RelateType = LeftOuterJoinRadioButton.Checked ? FS.RelateTypeEnum.LeftOuter : FS.RelateTypeEnum.Inner;
            relate.ForceOneToOne = OneToOneRadioButton.Checked;
            relate.RelatePropertys.Clear();
            foreach (string[] pair in JoinSecondaryKeyComboBoxGrid.SelectedAttributesPairs ?? new ArrayList())
                relate.RelatePropertys.Add(new FS.RelateProperty { FeatureClassProperty = pair[0], AttributeClassProperty = pair[1] });

            if (m_bRequiresCommit)
                NativeMethods.SaveFeatureSource(PrimaryTableName.FeatureSource);
            DialogResult = DialogResult.OK;
        }

        private void ShowHelpForThisDialog()
        {
            Help.ShowHelp(this, HelpFile, HelpNavigator.Topic, HelpTopic);
        }
    }

    /// <summary>The program's help file (the CAD stand-in's support folder).</summary>
    internal static unsafe class HelpBuild
    {
        public static char* QuadatorHelpFile()
        {
            return MdfModel.Cells.Chars(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "support", "quadator.chm"));
        }
    }
}
