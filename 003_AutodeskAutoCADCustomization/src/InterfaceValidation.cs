/*
 * Checks proposed ribbon fold-panel size edits, gives a script-file picker for property grids, and
 * carries the data for property-change events. The validator puts the edited value in place of one
 * of the panel's current minimum, maximum and default sizes, then checks the three together. The
 * file editor points its dialog at the menu file's folder, but only on the first dialog shown in
 * the process. The event args pair an action with a section and uid.
 */
using System;
using System.Windows;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.Customization
{
    internal class RibbonFoldSizeValidator : IValidator
    {
        #region IValidator Members
        /// <summary>
        /// Returns false when the args are not PropertySpecEventArgs. Any exception in the body
        /// also gives false, such as a tree node that is not a fold-panel node or a value that
        /// cannot be cast to a size.
        /// </summary>
        public bool isValid(EventArgs e)
        {
            PropertySpecEventArgs arg = e as PropertySpecEventArgs;
            if (arg == null)
                return false;
            try
            {
                var curNode = arg.Bag.TreeNode as CUIRibbonFoldPanelNode;
                RibbonFoldPanel plnRibbon = curNode.FoldPanel;
                RibbonFoldPanelItemSize minSize = plnRibbon.MinimumSize;
                RibbonFoldPanelItemSize maxSize = plnRibbon.MaximumSize;
                RibbonFoldPanelItemSize defSize = plnRibbon.DefaultSize;
                // Only the edited size is replaced; the other two keep the panel's current values,
                // so the check sees the state after the edit. A property name that matches none of
                // the three checks the current sizes unchanged.
                if (arg.Property.Name == LocalAPIResources.GetString("PROP_Name_MinimumSize"))
                    minSize = (RibbonFoldPanelItemSize)arg.Value;
                else if (arg.Property.Name == LocalAPIResources.GetString("PROP_Name_DefaultSize"))
                    defSize = (RibbonFoldPanelItemSize)arg.Value;
                else if (arg.Property.Name == LocalAPIResources.GetString("PROP_Name_MaximumSize"))
                    maxSize = (RibbonFoldPanelItemSize)arg.Value;

                return RibbonFoldPanel.ValidateMinMaxDefaultSize(minSize, maxSize, defSize);
            }
            catch
            {
                return false;
            }
        }
        #endregion IValidator Members
    }

    /// <summary>
    /// FileNameEditor with Scripts default filter 
    /// </summary>
    public class ScriptFileNameEditor : System.Windows.Forms.Design.FileNameEditor
    {
        protected override void InitializeDialog(System.Windows.Forms.OpenFileDialog openFileDialog)
        {
            openFileDialog.Filter = "SCR(*.scr)|*.SCR";
            openFileDialog.Title = LocalResources.GetString("DLG_Get_Script_File_Title");
            // initDialog is static and shared by all instances, so later dialogs skip this block.
            if (initDialog)
            {
                Autodesk.AutoCAD.Interop.QuadatorPreferences iQuadatorPreferences =
                    (Autodesk.AutoCAD.Interop.QuadatorPreferences)Autodesk.AutoCAD.ApplicationServices.Application.Preferences;
                string menufullpath = iQuadatorPreferences.Files.MenuFile;
                if (!Util.IsEmpty(menufullpath) && menufullpath != ".")
                {
                    string tempfolder = menufullpath; //init
                    // Example: "C:\menus\acad.cuix" is cut at its last backslash to give
                    // "C:\menus". If no backslash is found, or it is at index 0, the full path is
                    // used.
                    int index = menufullpath.LastIndexOf("\\");
                    if (index > 0)
                        tempfolder = menufullpath.Remove(index); //get the folder         
                    openFileDialog.InitialDirectory = tempfolder;
                }
                initDialog = false;
            }

            return;
        }
        private static bool initDialog = true;
    }

    public class PropertyEventArgs : EventArgs
    {
        //Private member variables
        private PropertyEventAction m_action;//Action type
        private UidPair m_uidPair;
        /// <summary>
        /// Wraps the section and uid in a single UidPair, which is read through the UidPair
        /// property.
        /// </summary>
        public PropertyEventArgs(PropertyEventAction action, CustomizationSection resolver, string uid)
        {
            m_action = action; m_uidPair = new UidPair(resolver, uid);
        }

        //Public properties required
        public PropertyEventAction Action
        {
            get { return m_action; }
        }
        public UidPair UidPair
        {
            get { return m_uidPair; }
        }

        /// <summary>
        /// Returns only the action's name; the uid pair is left out.
        /// </summary>
        public override string ToString()
        {
            return m_action.ToString();
        }
    }
}
