/*
 * Keeps each section's in-memory state: its menu group, file version, header, change flags, file
 * names, a UIDTable and the CustWrap that performs the actual save.
 */
using System.CodeDom;
using System.CodeDom.Compiler;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
  public partial class CustomizationSection
  {
    #region DLL data - not persisted to/from CUI
    private MenuGroup _menuGroup;
    private FileVersion _fileVersion;
    /// <summary>
    /// Stores the header section, which holds the Workspaces of a CUI customization section
    /// </summary>
    private HeaderSection _header;
    /// <summary>
    /// Set by SetHeaderSectionIsModified and MarkAllPartsModified, cleared by makeClean, and
    /// combined into IsModified.
    /// </summary>
    private bool _headerSectionIsModified = false;
    private bool _workspacesAreModified = false;
    private bool _mnrRebuildRequired = false;
    /// <summary>
    /// Once true it stays true, because ReadOnly_Internal ignores later writes; PostProcess sets it
    /// when the file's minor version is newer.
    /// </summary>
    private bool _readOnly = false;
    private string _fileName = null;
    private string _originalFilename = null;
    private string _basefileName = null;
    private UIDTable uidTable = new UIDTable();
    #endregion

    #region implementation
    private CustWrap mImpl = null;
    internal CustomizationModification[] mDiffs = null;
    #endregion
  }

}
