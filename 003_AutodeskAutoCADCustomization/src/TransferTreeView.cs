/*
 * A user control for one side of the customization transfer view. It combines a New/Open/Save
 * toolbar, a most-recently-used file combo box, a tree of the loaded customization file and a
 * status label. It holds one Document, and mLeftToRight decides which MainForm panel is
 * repopulated from that document. Opening, creating or picking a file first offers to save a
 * modified document, then has MainForm close the old one, swaps mDocument, repopulates and
 * refreshes the MRU list. The MRU list is static, shared by all instances, and persisted through
 * Preferences under the CustomizeDialog key.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

using Autodesk.AutoCAD.Customization;
using Autodesk.AutoCAD.Interop.Common;

namespace Autodesk.AutoCAD.Customization
{
  /// <summary>
  /// Summary description for TreeView.
  /// </summary>
  public class TransferTreeView : UserControl
  {
    public const string CustomizeDialog = "CustomizeDialog";

    /// <summary>
    /// Registry subkey for the MRU entries, which are named MRUFile1, MRUFile2 and so on through
    /// the MRUFile format.
    /// </summary>
    private const string MRU = "MRUFiles";
    private const string MRUFile = "MRUFile{0}";

    /// <summary>
    /// Static, so every instance shares one list. It is loaded from the registry only while it is
    /// empty.
    /// </summary>
    private static ArrayList mMRUFiles = new ArrayList();

    private ToolBar ToolBar;
    private SeparatorComboBox FileNavList;
    private TreeViewControl TreeviewControl;
    private ImageList NewOpenSaveToolbarImageList;
    private ToolBarButton NewButton;
    private ToolBarButton OpenButton;
    private ToolBarButton SaveButton;
    private Label statusBar;
    private System.ComponentModel.IContainer components;

    // track tool type to determine which side of the dialog the Transfer Utility document resides
    // true: resides on left panel
    // false: resides on right panel
    private bool mLeftToRight = true;

    private Autodesk.Internal.Windows.ControlToolTip toolTip;
    private Document mDocument;


    public TransferTreeView()
    {
      InitializeComponent();

      AddGlobalIcon(NewOpenSaveToolbarImageList, "newCustomizationFile_16");
      AddGlobalIcon(NewOpenSaveToolbarImageList, "openCustomizationFile_16");
      AddGlobalIcon(NewOpenSaveToolbarImageList, "saveCustomizationFile_16");

      statusbarNoSelection();

      // handle status bar text
      TreeviewControl.ItemSelected += new TreeViewControl.TVCItemSelectedArgsEventHandler(TreeviewControl_ItemSelected);

      toolTip = new Autodesk.Internal.Windows.ControlToolTip();
      toolTip.SetToolTipForChildItems(ToolBar);
    }

    /// <summary>
    /// Add icons to the specified global image list
    /// </summary>
    /// <param name="im">The global imagelist to add to</param>
    /// <param name="rcname">The key to retrieve the icon object from the global resource file</param>
    private void AddGlobalIcon(ImageList im, string rcname)
    {
      Icon ico = (Icon)GlobalResources.GetObject(rcname);
      // An icon missing from the resources is skipped, which leaves the image list shorter.
      if (null != ico)
      {
        im.Images.Add(ico);
        ico.Dispose();
      }
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        if (components != null) 
        {
          components.Dispose();
        }
      }
      base.Dispose(disposing);
    }

    protected override void OnLoad (EventArgs e)
    {
      base.OnLoad (e);
      // A later instance reuses the list already in memory instead of rereading the registry.
      if (TransferTreeView.mMRUFiles.Count == 0)
      {
        LoadMRUFromRegistry();
      }
      // Forwards expansion to container nodes so they handle their own expansion. Other node types
      // are ignored.
      this.TreeViewControl.TreeView.BeforeExpand += new TreeViewCancelEventHandler( TreeView_BeforeExpand );
    }

    void TreeView_BeforeExpand(object sender, TreeViewCancelEventArgs e)
    {
      CUIContainerTreeNode cuiTree = e.Node as CUIContainerTreeNode;
      if (cuiTree != null)
      {
        cuiTree.OnBeforeExpand(e);
      }
    }

    public TreeViewControl TreeViewControl
    {
      get
      {
        return TreeviewControl;
      }
    }

    /// <summary>
    /// Return the CustomizationSection of the current document in this panel
    /// </summary>
    public CustomizationSection MainCUIFile
    {
      get
      {
        // Requires a document to have been assigned first, because mDocument starts null.
        return mDocument.CUIFile;
      }
    }
    
    /// <summary>
    /// Track the Transfer Utility document side
    /// true : if the Transfer Utility document resides on the left panel
    /// false: if the Transfer Utility document resides on the right panel
    /// </summary>
    [
    Category("Appearance"),
    Description("Control on Left Panel"),
    DefaultValue(true)
    ]
    public bool TransferLeftToRight
    {
      get 
      {
        return this.mLeftToRight;
      }
      set
      {
        this.mLeftToRight = value;
      }
    }

    public Document Document
    {
      get
      {
        return this.mDocument;
      }
    }
    #region Component Designer generated code
    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TransferTreeView));
      this.ToolBar = new System.Windows.Forms.ToolBar();
      this.NewButton = new System.Windows.Forms.ToolBarButton();
      this.OpenButton = new System.Windows.Forms.ToolBarButton();
      this.SaveButton = new System.Windows.Forms.ToolBarButton();
      this.NewOpenSaveToolbarImageList = new System.Windows.Forms.ImageList(this.components);
      this.FileNavList = new Autodesk.AutoCAD.Customization.SeparatorComboBox();
      this.TreeviewControl = new Autodesk.AutoCAD.Customization.TreeViewControl();
      this.statusBar = new System.Windows.Forms.Label();
      this.SuspendLayout();
      // 
      // ToolBar
      // 
      resources.ApplyResources(this.ToolBar, "ToolBar");
      this.ToolBar.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.NewButton,
            this.OpenButton,
            this.SaveButton});
      this.ToolBar.Divider = false;
      this.ToolBar.ImageList = this.NewOpenSaveToolbarImageList;
      this.ToolBar.Name = "ToolBar";
      this.ToolBar.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.ToolBar_ButtonClick);
      // 
      // NewButton
      // 
      resources.ApplyResources(this.NewButton, "NewButton");
      // 
      // OpenButton
      // 
      resources.ApplyResources(this.OpenButton, "OpenButton");
      // 
      // SaveButton
      // 
      resources.ApplyResources(this.SaveButton, "SaveButton");
      // 
      // NewOpenSaveToolbarImageList
      // 
      this.NewOpenSaveToolbarImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
      resources.ApplyResources(this.NewOpenSaveToolbarImageList, "NewOpenSaveToolbarImageList");
      this.NewOpenSaveToolbarImageList.TransparentColor = System.Drawing.Color.Transparent;
      // 
      // FileNavList
      // 
      resources.ApplyResources(this.FileNavList, "FileNavList");
      this.FileNavList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
      this.FileNavList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.FileNavList.Name = "FileNavList";
      this.FileNavList.SelectionChangeCommitted += new System.EventHandler(this.FileNavList_SelectionChangeCommitted);
      // 
      // TreeviewControl
      // 
      this.TreeviewControl.AllowDrop = true;
      resources.ApplyResources(this.TreeviewControl, "TreeviewControl");
      this.TreeviewControl.Cursor = System.Windows.Forms.Cursors.Arrow;
      this.TreeviewControl.Name = "TreeviewControl";
      // 
      // statusBar
      // 
      resources.ApplyResources(this.statusBar, "statusBar");
      this.statusBar.Name = "statusBar";
      // 
      // TransferTreeView
      // 
      this.Controls.Add(this.statusBar);
      this.Controls.Add(this.TreeviewControl);
      this.Controls.Add(this.ToolBar);
      this.Controls.Add(this.FileNavList);
      this.Name = "TransferTreeView";
      resources.ApplyResources(this, "$this");
      this.ResumeLayout(false);

    }
    #endregion

    private void OnOpen()
    {
      // clear MRU keys for removing display of empty new files in the combobox
      Document doc = this.mDocument;
      // A modified document must be saved first. If SaveDocument returns false, the open is
      // abandoned and the current document stays.
      if (doc.IsModified && !MainForm.SaveDocument(doc, true))
      {
        return;
      }
      Document opened = Document.OpenFileForXferTab(mLeftToRight);
      if (opened != null)
      {
        MainForm tab = MainForm.mainTab;
        // The old document is closed only after a new one has been opened, so cancelling the file
        // dialog leaves the panel unchanged.
        tab.CloseTransferDocument(doc, false);

        // remove new file entries that's the result of first switching to transfer tab.
        if (null == doc.CUIFile.CUIFileName)
        {
          MainForm.RemoveMRUEmptyDoc(this.FileNavList);
        }

        mDocument = opened;

        // repopulate
        if (mLeftToRight)
        {
          tab.PopulateTransferLeftPanelFromCUI(mDocument);
        }
        else
        {
          tab.PopulateTransferRightPanelFromCUI(mDocument);
        }
        addToMRU(opened);
      }
    }

    private void OnSave()
    {
      MainForm.SaveDocument(this.mDocument, false);
      MainForm form = this.FindForm() as MainForm;
      if (form != null)
      {
        form.Activate();
      }
    }

    private void OnNew()
    {
      MainForm tab = MainForm.mainTab;
      // Unlike OnOpen, SaveDocument is called here whether or not the document is modified.
      if (!MainForm.SaveDocument(this.mDocument, true))
      {
        return;
      }
      // The document is replaced only if MainForm agreed to close the current one.
      if (tab.CloseTransferDocument(this.mDocument, false))
      {
        this.mDocument = tab.NewTransferDocument(mLeftToRight);        
        addToMRU(this.mDocument);
      }
    }

    internal void OnNewFile()
    {
      MainForm tab = MainForm.mainTab;
      // Fills the tree directly from the new file instead of going through MainForm's panel
      // population.
      this.mDocument = new Document();
      this.mDocument.CUIFile.EnsureMenuHasDefaults();
      TreeviewControl.PopulateAsTransferCUIFile(this.mDocument.CUIFile);
      addToMRU(this.mDocument);
    }
    
    internal void OnOpenMainCUI()
    {
      MainForm tab = MainForm.mainTab;
      // mDocument takes whatever the open returns. When that is null, nothing is repopulated or
      // added to the MRU list.
      mDocument = Document.OpenFileForXferTab(MainForm.MainCUIPath, mLeftToRight);
      if (mDocument != null)
      {
        if (mLeftToRight)
        {
          tab.PopulateTransferLeftPanelFromCUI(mDocument);
        }
        else
        {
          tab.PopulateTransferRightPanelFromCUI(mDocument);
        }

        addToMRU(mDocument);
      }
    }

    internal void OnRepopulate()
    {
      // Uses the hosting form, unlike the other handlers, which use MainForm.mainTab.
      MainForm form = this.FindForm() as MainForm;

      if (mLeftToRight)
      {
        form.PopulateTransferLeftPanelFromCUI(this.mDocument);
      }
      else
      {
        form.PopulateTransferRightPanelFromCUI(this.mDocument);
      }
    }
    
    private void ToolBar_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
    {
      if (e.Button == OpenButton)
      {
        OnOpen();
      }
      else if (e.Button == SaveButton)
      {
        OnSave();
        // The MRU list is refreshed after saving so the saved file name appears in the combo box.
        addToMRU(mDocument);
      }
      else if (e.Button == NewButton)
      {
        OnNew();
      }
    }

    private void FileNavList_SelectionChangeCommitted(object sender, EventArgs e)
    {
      MainForm tab = MainForm.mainTab;
      DataRowView selItem = this.FileNavList.SelectedItem as DataRowView;
      if (selItem == null)
        return;

      // Column 0 holds the entry's text and column 1 its file path. Command entries are recognized
      // by comparing the text with localized strings.
      string command = selItem.Row.ItemArray[0] as string;
      string filePath = selItem.Row.ItemArray[1] as string;
      if (command == LocalResources.GetString("DLG_New"))
      {
        OnNew();
        return;
      }
      else if (command == LocalResources.GetString("DLG_Open"))
      {
        OnOpen();
        return;
      }
      else if (command == LocalResources.GetString("DLG_SaveAs"))
      {
        MainForm.SaveDocumentAs(mDocument);
        addToMRU(mDocument);
        return;
      }

      // file was not changed so do not read it again from disk
      if (mDocument != null)
      {
        // Case-sensitive comparison. Picking the file that is already loaded does nothing.
        if (string.Compare(filePath, mDocument.Filename, false) == 0)
          return;

        if (mDocument.IsModified && MainForm.SaveDocument(mDocument, true) == false)
        {
          // The combo box is reset to the current file, because the switch was cancelled.
          MainForm.SelectMRU(this.FileNavList, mDocument.Filename);
          return;
        }
      }
      Document netDoc = Document.OpenFileForXferTab(filePath, mLeftToRight);

      // remove new file entries that's the result of first switching to transfer tab.
      if (mDocument != null && null == mDocument.CUIFile.CUIFileName)
      {
        MainForm.RemoveMRUEmptyDoc(this.FileNavList);
      }

      if (netDoc == null)
      {
        // The open failed, so the selection goes back to the current document's entry, or to none.
        MainForm.SelectMRU(this.FileNavList, mDocument != null ? mDocument.Filename : null);
        return;
      }
      
      if (netDoc != null)
      {
        // The previous document is closed only once the new one has loaded.
        tab.CloseTransferDocument(mDocument, false);
        this.mDocument = netDoc;

        MainForm.SelectMRU(this.FileNavList, mDocument.Filename);

        // repopulate
        if (mLeftToRight)
        {
          tab.PopulateTransferLeftPanelFromCUI(mDocument);
        }
        else
        {
          tab.PopulateTransferRightPanelFromCUI(mDocument);
        }
      }
    }

    public static ArrayList MRUFiles
    {
      get
      {
        return mMRUFiles;
      }
    }

    private void addToMRU(Document doc)
    {
      bool savedNew = true;
      // Only documents with a non-blank file name enter the list, which is capped at 5 entries. An
      // unnamed document instead sets savedNew, which is passed to the drop-down builder.
      if (doc.Filename != null && doc.Filename.Trim() != String.Empty)
      {
        MainForm.AddMRUFile(TransferTreeView.mMRUFiles, doc, 5);
        savedNew = false;
      }
      MainForm.InitMRUDropDownList(
        this.FileNavList, true, true, TransferTreeView.mMRUFiles, false, savedNew);
      MainForm.SelectMRU(this.FileNavList, doc.Filename);

      // Every MRU change is written to the registry at once.
      StoreMRUToRegistry();
    }

    public static void LoadMRUFromRegistry()
    {
      using (Preferences pref = new Preferences(CustomizeDialog))
      {
        // Entries are numbered from 1. Reading stops at the first empty or missing value or at any
        // exception. For example, if MRUFile1 and MRUFile2 exist but MRUFile3 does not, the empty
        // default is returned and the list holds two files.
        int i = 1;
        TransferTreeView.mMRUFiles.Clear();
        while (true)
        {
          try
          {
            string str = String.Empty;
            str = (string)pref.ReadProperty(MRU, String.Format(MRUFile, i++), str);
            if (str.Length == 0)
            {
              break;
            }
            TransferTreeView.mMRUFiles.Add(str);
          }
          catch (Exception)
          {
            break;
          }
        }
      }
    }

    public static void StoreMRUToRegistry()
    {
      using (Preferences pref = new Preferences(CustomizeDialog))
      {
        int i = 1;
        foreach (string mruFile in TransferTreeView.mMRUFiles)
        {
          // Entries are written as MRUFile1 to MRUFileN in list order, matching the numbering
          // LoadMRUFromRegistry expects.
          pref.WriteProperty(MRU, String.Format(MRUFile, i++), mruFile);
        }
      }
    }
    
    private void statusbarNoSelection()
    {
      statusBar.Text = LocalResources.GetString("DLG_InitialSelectStatusBar");
    }

    private void TreeviewControl_ItemSelected(object sender, TVCItemSelectedArgs e)
    {
      // An empty selection restores the initial prompt.
      if (e.TreeNodes.Count == 0)
      {
        statusbarNoSelection();
        return;
      }
      string status = string.Empty;
      CUITreeNode firstNode = e.TreeNodes[0] as CUITreeNode;
      Debug.Assert(null != firstNode);
      // The message is built for the first node only. The flag tells it whether several nodes are
      // selected.
      string selectStatus = TreeviewControl.TreeView.getSelectedMsgFor(e.TreeNodes[0], e.TreeNodes.Count > 1);
      // The first node decides transferability for the whole selection.
      if( !firstNode.IsStartDragAllowed() || selectStatus == string.Empty )
      {
        // assume to be not transferable if selectStatus is empty
        status = LocalResources.GetString("DLG_NoTransferStatusBar");
      }
      else
      {
        if (e.TreeNodes.Count == 1) 
        {
          status = selectStatus;
        }
        else 
        {
          // For a multiple selection the message is a format string, so selecting 3 nodes puts 3
          // into its placeholder.
          status = String.Format(selectStatus, e.TreeNodes.Count);
        }
      }
      statusBar.Text = status;
    }   
  }
}
