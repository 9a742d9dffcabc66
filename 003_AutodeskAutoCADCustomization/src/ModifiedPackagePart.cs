/*
 * Shows a dialog of check boxes that reflect which parts of a customization section's menu group
 * are marked modified, and lets the user mark more parts modified but never clear any. The
 * constructor creates the designer controls, pairs eighteen of the boxes with menu group item
 * kinds in a table, clears every box and then loads the current state. Three other boxes (header,
 * workspaces, MNR rebuild) map to section-level properties instead. Every box's change handler
 * forces an unchecked box back to checked, so a box stays on once set. OK writes each newly
 * checked flag into the menu group; Cancel closes without writing.
 */
namespace Autodesk.AutoCAD.Customization
{
  using System;
  using System.ComponentModel;
  using System.Drawing;
  using System.Windows.Forms;

  public class ModifiedPackagePart : System.Windows.Forms.Form
  {
    // Local records
    private CustomizationSection _cs;
    /// <summary>
    /// Pairs one check box with the menu group item kind it shows and sets, so that loading,
    /// clearing and applying can all loop over one table instead of naming each box.
    /// </summary>
    private struct MenuGroupModFlag
    {
      internal System.Windows.Forms.CheckBox Toggle;
      internal MenuGroup.ItemsCollection Item;
    };
    /// <summary>
    /// Eighteen entries in the order BuildToggleList gives them; the header, workspace and MNR
    /// boxes are not in it and are handled by name.
    /// </summary>
    private MenuGroupModFlag[] _itemslist;
    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.CheckBox header_checkbox;
    private System.Windows.Forms.CheckBox workspace_checkbox;
    private System.Windows.Forms.CheckBox macro_checkbox;
    private System.Windows.Forms.CheckBox accelerator_checkbox;
    private System.Windows.Forms.CheckBox digitizerButtons_checkbox;
    private System.Windows.Forms.CheckBox doubleClick_checkbox;
    private System.Windows.Forms.CheckBox imageMenu_checkbox;
    private System.Windows.Forms.CheckBox mouseButton_checkbox;
    private System.Windows.Forms.CheckBox override_checkbox;
    private System.Windows.Forms.CheckBox panelSet_checkbox;
    private System.Windows.Forms.CheckBox popMenu_checkbox;
    private System.Windows.Forms.CheckBox qat_checkbox;
    private System.Windows.Forms.CheckBox quickProperties_checkbox;
    private System.Windows.Forms.CheckBox ribbon_checkbox;
    private System.Windows.Forms.CheckBox rolloverTooltips_checkbox;
    private System.Windows.Forms.CheckBox screenMenu_checkbox;
    private System.Windows.Forms.CheckBox tabletMenu_checkbox;
    private System.Windows.Forms.CheckBox toolbar_checkbox;
    private System.Windows.Forms.CheckBox toolPanel_checkbox;
    private System.Windows.Forms.Button button_OK;
    private System.Windows.Forms.CheckBox lspFiles_checkbox;
    private System.Windows.Forms.CheckBox mnr_checkbox;
    private System.Windows.Forms.Button button_Cancel;
    private System.Windows.Forms.Label label1;

    /// <summary>
    /// Order matters: InitializeComponent must create the boxes before BuildToggleList copies their
    /// references, or every Toggle would be null. Clearing works here only because the new boxes
    /// already start unchecked, so setting them false raises no change event to undo. With a null
    /// section or menu group, every box stays cleared and OK writes nothing.
    /// </summary>
    public ModifiedPackagePart(CustomizationSection cs)
    {
      InitializeComponent();
      BuildToggleList();
      ClearCheckBoxes();
      _cs = cs;
      if (cs != null && cs.MenuGroup != null)
      {
        LoadPackagePartStatus(cs.MenuGroup);
      }
    }

    /// <summary>
    /// The box-to-kind mapping is fixed here and not by name; for example, the pop menu box maps to
    /// kMgpShortcutMenus and the QAT box to kMgpWorkspaceToolbars. Both struct fields must be
    /// assigned before each local is copied into the array.
    /// </summary>
    private void BuildToggleList()
    {
      MenuGroupModFlag acceleratorFlag;
      acceleratorFlag.Toggle = this.accelerator_checkbox;
      acceleratorFlag.Item = MenuGroup.ItemsCollection.kMgpAccelerators;

      MenuGroupModFlag panelSetFlag;
      panelSetFlag.Toggle = this.panelSet_checkbox;
      panelSetFlag.Item = MenuGroup.ItemsCollection.kMgpControlPanels;

      MenuGroupModFlag toolPanelFlag;
      toolPanelFlag.Toggle = this.toolPanel_checkbox;
      toolPanelFlag.Item = MenuGroup.ItemsCollection.kMgpControlPanelTools;

      MenuGroupModFlag digitizerButtonsFlag;
      digitizerButtonsFlag.Toggle = this.digitizerButtons_checkbox;
      digitizerButtonsFlag.Item = MenuGroup.ItemsCollection.kMgpDigitizerButtons;

      MenuGroupModFlag doubleClickFlag;
      doubleClickFlag.Toggle = this.doubleClick_checkbox;
      doubleClickFlag.Item = MenuGroup.ItemsCollection.kMgpDoubleClick;
      
      MenuGroupModFlag imageMenuFlag;
      imageMenuFlag.Toggle = this.imageMenu_checkbox;
      imageMenuFlag.Item = MenuGroup.ItemsCollection.kMgpImageMenus;

      MenuGroupModFlag macroFlag;
      macroFlag.Toggle = this.macro_checkbox;
      macroFlag.Item = MenuGroup.ItemsCollection.kMgpMacros;

      MenuGroupModFlag mouseButtonFlag;
      mouseButtonFlag.Toggle = this.mouseButton_checkbox;
      mouseButtonFlag.Item = MenuGroup.ItemsCollection.kMgpPointerButtons;

      MenuGroupModFlag quickPropertiesFlag;
      quickPropertiesFlag.Toggle = this.quickProperties_checkbox;
      quickPropertiesFlag.Item = MenuGroup.ItemsCollection.kMgpQuickProperties;
      
      MenuGroupModFlag rolloverTooltipsFlag;
      rolloverTooltipsFlag.Toggle = this.rolloverTooltips_checkbox;
      rolloverTooltipsFlag.Item = MenuGroup.ItemsCollection.kMgpRolloverTooltips;

      MenuGroupModFlag popMenuFlag;
      popMenuFlag.Toggle = this.popMenu_checkbox;
      popMenuFlag.Item = MenuGroup.ItemsCollection.kMgpShortcutMenus;

      MenuGroupModFlag ribbonFlag;
      ribbonFlag.Toggle = this.ribbon_checkbox;
      ribbonFlag.Item = MenuGroup.ItemsCollection.kMgpRibbons;

      MenuGroupModFlag screenMenuFlag;
      screenMenuFlag.Toggle = this.screenMenu_checkbox;
      screenMenuFlag.Item = MenuGroup.ItemsCollection.kMgpScreenMenu;

      MenuGroupModFlag tabletMenuFlag;
      tabletMenuFlag.Toggle = this.tabletMenu_checkbox;
      tabletMenuFlag.Item = MenuGroup.ItemsCollection.kMgpTabletMenus;

      MenuGroupModFlag overrideFlag;
      overrideFlag.Toggle = this.override_checkbox;
      overrideFlag.Item = MenuGroup.ItemsCollection.kMgpTemporaryOverrides;

      MenuGroupModFlag toolbarFlag;
      toolbarFlag.Toggle = this.toolbar_checkbox;
      toolbarFlag.Item = MenuGroup.ItemsCollection.kMgpToolbars;

      MenuGroupModFlag qatFlag;
      qatFlag.Toggle = this.qat_checkbox;
      qatFlag.Item = MenuGroup.ItemsCollection.kMgpWorkspaceToolbars;

      MenuGroupModFlag lspFilesFlag;
      lspFilesFlag.Toggle = this.lspFiles_checkbox;
      lspFilesFlag.Item = MenuGroup.ItemsCollection.kMgpLSP;

      _itemslist = new MenuGroupModFlag[]
      {
        acceleratorFlag,
        panelSetFlag,
        toolPanelFlag,
        digitizerButtonsFlag,
        doubleClickFlag,
        imageMenuFlag,
        macroFlag,
        mouseButtonFlag,
        quickPropertiesFlag,
        rolloverTooltipsFlag,
        popMenuFlag,
        ribbonFlag,
        screenMenuFlag,
        tabletMenuFlag,
        overrideFlag,
        toolbarFlag,
        qatFlag,
        lspFilesFlag
      };
    }
    
    /// <summary>
    /// Reads the three section-level flags from the group's CustomizationSection and asks
    /// IsModified for each table entry. Setting a box true here raises CheckedChanged, which leaves
    /// a checked box as it is.
    /// </summary>
    private void LoadPackagePartStatus(MenuGroup menuGroup)
    {
      header_checkbox.Checked = menuGroup.CustomizationSection.HeaderSectionIsModified;
      workspace_checkbox.Checked = menuGroup.CustomizationSection.WorkspacesAreModified;
      mnr_checkbox.Checked = menuGroup.CustomizationSection.MNRRebuildRequired;

      foreach (MenuGroupModFlag item in _itemslist)
      {
        item.Toggle.Checked = menuGroup.IsModified(item.Item);  
      }
    }
    
    /// <summary>
    /// Setting a checked box to false raises CheckedChanged, and Checkbox_OnChange turns it back
    /// on. So this leaves boxes cleared only when they were unchecked to begin with, which holds in
    /// the constructor.
    /// </summary>
    private void ClearCheckBoxes()
    {
      header_checkbox.Checked = false;
      workspace_checkbox.Checked = false;
      mnr_checkbox.Checked = false;
      
      foreach (MenuGroupModFlag item in _itemslist)
      {
        item.Toggle.Checked = false;
      }
    }

    /// <summary>
    /// Applies additions only: a flag is set when its box is checked and the part is not already
    /// modified, so nothing is ever cleared and no part is set twice. For example, if Ribbon loaded
    /// checked and the user checked Toolbars, only SetModifiedItems(kMgpToolbars) runs. The dialog
    /// closes even when there is no section.
    /// </summary>
    private void OKButton_Click(object sender, System.EventArgs e)
    {
      if (_cs != null && _cs.MenuGroup != null)
      {
        MenuGroup menuGroup = _cs.MenuGroup;
        
        if (header_checkbox.Checked && ! menuGroup.CustomizationSection.HeaderSectionIsModified)
        {
          menuGroup.CustomizationSection.SetHeaderSectionIsModified();
        }
        if (workspace_checkbox.Checked && ! menuGroup.CustomizationSection.WorkspacesAreModified)
        {
          menuGroup.CustomizationSection.SetWorkspacesAreModified();
        }
        if (mnr_checkbox.Checked && ! menuGroup.CustomizationSection.MNRRebuildRequired)
        {
          menuGroup.CustomizationSection.SetMNRRebuildRequired();
        }

        foreach (MenuGroupModFlag flag in _itemslist)
        {
          if (flag.Toggle.Checked  && ! menuGroup.IsModified(flag.Item))
          {
            menuGroup.SetModifiedItems(flag.Item);
          } 
        }
      }
      
      Close();
    }

    /// <summary>
    /// Closes without touching the section, so any boxes checked in the dialog are dropped.
    /// </summary>
    private void CancelButton_Click(object sender, System.EventArgs e)
    {
      Close();
    }
    
    /// <summary>
    /// Wired to every check box's CheckedChanged. Assigning true raises the event again, but the
    /// second call sees Checked as true and stops, so it does not loop.
    /// </summary>
    private void Checkbox_OnChange(object sender, System.EventArgs e)
    {
      System.Windows.Forms.CheckBox cb = sender as System.Windows.Forms.CheckBox;
      if (cb != null && ! cb.Checked)
      {
        // Force the checkbox back on; we only support setting
        cb.Checked = true;
      }
    }
    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      // The designer container is released only on the disposing path; base.Dispose then lets the
      // Form dispose its own controls.
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      this.header_checkbox = new System.Windows.Forms.CheckBox();
      this.workspace_checkbox = new System.Windows.Forms.CheckBox();
      this.macro_checkbox = new System.Windows.Forms.CheckBox();
      this.accelerator_checkbox = new System.Windows.Forms.CheckBox();
      this.digitizerButtons_checkbox = new System.Windows.Forms.CheckBox();
      this.doubleClick_checkbox = new System.Windows.Forms.CheckBox();
      this.imageMenu_checkbox = new System.Windows.Forms.CheckBox();
      this.mouseButton_checkbox = new System.Windows.Forms.CheckBox();
      this.override_checkbox = new System.Windows.Forms.CheckBox();
      this.panelSet_checkbox = new System.Windows.Forms.CheckBox();
      this.popMenu_checkbox = new System.Windows.Forms.CheckBox();
      this.qat_checkbox = new System.Windows.Forms.CheckBox();
      this.quickProperties_checkbox = new System.Windows.Forms.CheckBox();
      this.ribbon_checkbox = new System.Windows.Forms.CheckBox();
      this.rolloverTooltips_checkbox = new System.Windows.Forms.CheckBox();
      this.screenMenu_checkbox = new System.Windows.Forms.CheckBox();
      this.tabletMenu_checkbox = new System.Windows.Forms.CheckBox();
      this.toolbar_checkbox = new System.Windows.Forms.CheckBox();
      this.toolPanel_checkbox = new System.Windows.Forms.CheckBox();
      this.button_OK = new System.Windows.Forms.Button();
      this.lspFiles_checkbox = new System.Windows.Forms.CheckBox();
      this.mnr_checkbox = new System.Windows.Forms.CheckBox();
      this.button_Cancel = new System.Windows.Forms.Button();
      this.label1 = new System.Windows.Forms.Label();
      this.SuspendLayout();
      //
      // header_checkbox
      //
      this.header_checkbox.AutoSize = true;
      this.header_checkbox.Location = new System.Drawing.Point(12, 57);
      this.header_checkbox.Name = "header_checkbox";
      this.header_checkbox.Size = new System.Drawing.Size(61, 17);
      this.header_checkbox.TabIndex = 0;
      this.header_checkbox.Text = "Header";
      this.header_checkbox.UseVisualStyleBackColor = true;
      this.header_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // workspace_checkbox
      //
      this.workspace_checkbox.AutoSize = true;
      this.workspace_checkbox.Location = new System.Drawing.Point(12, 80);
      this.workspace_checkbox.Name = "workspace_checkbox";
      this.workspace_checkbox.Size = new System.Drawing.Size(86, 17);
      this.workspace_checkbox.TabIndex = 0;
      this.workspace_checkbox.Text = "Workspaces";
      this.workspace_checkbox.UseVisualStyleBackColor = true;
      this.workspace_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // macro_checkbox
      //
      this.macro_checkbox.AutoSize = true;
      this.macro_checkbox.Location = new System.Drawing.Point(12, 126);
      this.macro_checkbox.Name = "macro_checkbox";
      this.macro_checkbox.Size = new System.Drawing.Size(61, 17);
      this.macro_checkbox.TabIndex = 0;
      this.macro_checkbox.Text = "Macros";
      this.macro_checkbox.UseVisualStyleBackColor = true;
      this.macro_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // accelerator_checkbox
      //
      this.accelerator_checkbox.AutoSize = true;
      this.accelerator_checkbox.Location = new System.Drawing.Point(12, 149);
      this.accelerator_checkbox.Name = "accelerator_checkbox";
      this.accelerator_checkbox.Size = new System.Drawing.Size(160, 17);
      this.accelerator_checkbox.TabIndex = 0;
      this.accelerator_checkbox.Text = "Accelerators (Shortcut Keys)";
      this.accelerator_checkbox.UseVisualStyleBackColor = true;
      this.accelerator_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // digitizerButtons_checkbox
      //
      this.digitizerButtons_checkbox.AutoSize = true;
      this.digitizerButtons_checkbox.Location = new System.Drawing.Point(12, 172);
      this.digitizerButtons_checkbox.Name = "digitizerButtons_checkbox";
      this.digitizerButtons_checkbox.Size = new System.Drawing.Size(102, 17);
      this.digitizerButtons_checkbox.TabIndex = 0;
      this.digitizerButtons_checkbox.Text = "Digitizer Buttons";
      this.digitizerButtons_checkbox.UseVisualStyleBackColor = true;
      this.digitizerButtons_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // doubleClick_checkbox
      //
      this.doubleClick_checkbox.AutoSize = true;
      this.doubleClick_checkbox.Location = new System.Drawing.Point(12, 195);
      this.doubleClick_checkbox.Name = "doubleClick_checkbox";
      this.doubleClick_checkbox.Size = new System.Drawing.Size(86, 17);
      this.doubleClick_checkbox.TabIndex = 0;
      this.doubleClick_checkbox.Text = "Double Click";
      this.doubleClick_checkbox.UseVisualStyleBackColor = true;
      this.doubleClick_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // imageMenu_checkbox
      //
      this.imageMenu_checkbox.AutoSize = true;
      this.imageMenu_checkbox.Location = new System.Drawing.Point(12, 218);
      this.imageMenu_checkbox.Name = "imageMenu_checkbox";
      this.imageMenu_checkbox.Size = new System.Drawing.Size(90, 17);
      this.imageMenu_checkbox.TabIndex = 0;
      this.imageMenu_checkbox.Text = "Image Menus";
      this.imageMenu_checkbox.UseVisualStyleBackColor = true;
      this.imageMenu_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // mouseButton_checkbox
      //
      this.mouseButton_checkbox.AutoSize = true;
      this.mouseButton_checkbox.Location = new System.Drawing.Point(12, 241);
      this.mouseButton_checkbox.Name = "mouseButton_checkbox";
      this.mouseButton_checkbox.Size = new System.Drawing.Size(97, 17);
      this.mouseButton_checkbox.TabIndex = 0;
      this.mouseButton_checkbox.Text = "Mouse Buttons";
      this.mouseButton_checkbox.UseVisualStyleBackColor = true;
      this.mouseButton_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // override_checkbox
      //
      this.override_checkbox.AutoSize = true;
      this.override_checkbox.Location = new System.Drawing.Point(12, 264);
      this.override_checkbox.Name = "override_checkbox";
      this.override_checkbox.Size = new System.Drawing.Size(194, 17);
      this.override_checkbox.TabIndex = 0;
      this.override_checkbox.Text = "Override (Temporary Override Keys)";
      this.override_checkbox.UseVisualStyleBackColor = true;
      this.override_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // panelSet_checkbox
      //
      this.panelSet_checkbox.AutoSize = true;
      this.panelSet_checkbox.Location = new System.Drawing.Point(12, 287);
      this.panelSet_checkbox.Name = "panelSet_checkbox";
      this.panelSet_checkbox.Size = new System.Drawing.Size(77, 17);
      this.panelSet_checkbox.TabIndex = 0;
      this.panelSet_checkbox.Text = "Panel Sets";
      this.panelSet_checkbox.UseVisualStyleBackColor = true;
      this.panelSet_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // popMenu_checkbox
      //
      this.popMenu_checkbox.AutoSize = true;
      this.popMenu_checkbox.Location = new System.Drawing.Point(12, 310);
      this.popMenu_checkbox.Name = "popMenu_checkbox";
      this.popMenu_checkbox.Size = new System.Drawing.Size(80, 17);
      this.popMenu_checkbox.TabIndex = 0;
      this.popMenu_checkbox.Text = "Pop Menus";
      this.popMenu_checkbox.UseVisualStyleBackColor = true;
      this.popMenu_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // qat_checkbox
      //
      this.qat_checkbox.AutoSize = true;
      this.qat_checkbox.Location = new System.Drawing.Point(12, 333);
      this.qat_checkbox.Name = "qat_checkbox";
      this.qat_checkbox.Size = new System.Drawing.Size(136, 17);
      this.qat_checkbox.TabIndex = 0;
      this.qat_checkbox.Text = "Quick Access Toolbars";
      this.qat_checkbox.UseVisualStyleBackColor = true;
      this.qat_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // quickProperties_checkbox
      //
      this.quickProperties_checkbox.AutoSize = true;
      this.quickProperties_checkbox.Location = new System.Drawing.Point(12, 356);
      this.quickProperties_checkbox.Name = "quickProperties_checkbox";
      this.quickProperties_checkbox.Size = new System.Drawing.Size(104, 17);
      this.quickProperties_checkbox.TabIndex = 0;
      this.quickProperties_checkbox.Text = "Quick Properties";
      this.quickProperties_checkbox.UseVisualStyleBackColor = true;
      this.quickProperties_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // ribbon_checkbox
      //
      this.ribbon_checkbox.AutoSize = true;
      this.ribbon_checkbox.Location = new System.Drawing.Point(12, 379);
      this.ribbon_checkbox.Name = "ribbon_checkbox";
      this.ribbon_checkbox.Size = new System.Drawing.Size(60, 17);
      this.ribbon_checkbox.TabIndex = 0;
      this.ribbon_checkbox.Text = "Ribbon";
      this.ribbon_checkbox.UseVisualStyleBackColor = true;
      this.ribbon_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // rolloverTooltips_checkbox
      //
      this.rolloverTooltips_checkbox.AutoSize = true;
      this.rolloverTooltips_checkbox.Location = new System.Drawing.Point(12, 402);
      this.rolloverTooltips_checkbox.Name = "rolloverTooltips_checkbox";
      this.rolloverTooltips_checkbox.Size = new System.Drawing.Size(105, 17);
      this.rolloverTooltips_checkbox.TabIndex = 0;
      this.rolloverTooltips_checkbox.Text = "Rollover Tooltips";
      this.rolloverTooltips_checkbox.UseVisualStyleBackColor = true;
      this.rolloverTooltips_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // screenMenu_checkbox
      //
      this.screenMenu_checkbox.AutoSize = true;
      this.screenMenu_checkbox.Location = new System.Drawing.Point(12, 425);
      this.screenMenu_checkbox.Name = "screenMenu_checkbox";
      this.screenMenu_checkbox.Size = new System.Drawing.Size(95, 17);
      this.screenMenu_checkbox.TabIndex = 0;
      this.screenMenu_checkbox.Text = "Screen Menus";
      this.screenMenu_checkbox.UseVisualStyleBackColor = true;
      this.screenMenu_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // tabletMenu_checkbox
      //
      this.tabletMenu_checkbox.AutoSize = true;
      this.tabletMenu_checkbox.Location = new System.Drawing.Point(12, 448);
      this.tabletMenu_checkbox.Name = "tabletMenu_checkbox";
      this.tabletMenu_checkbox.Size = new System.Drawing.Size(91, 17);
      this.tabletMenu_checkbox.TabIndex = 0;
      this.tabletMenu_checkbox.Text = "Tablet Menus";
      this.tabletMenu_checkbox.UseVisualStyleBackColor = true;
      this.tabletMenu_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // toolbar_checkbox
      //
      this.toolbar_checkbox.AutoSize = true;
      this.toolbar_checkbox.Location = new System.Drawing.Point(12, 471);
      this.toolbar_checkbox.Name = "toolbar_checkbox";
      this.toolbar_checkbox.Size = new System.Drawing.Size(67, 17);
      this.toolbar_checkbox.TabIndex = 0;
      this.toolbar_checkbox.Text = "Toolbars";
      this.toolbar_checkbox.UseVisualStyleBackColor = true;
      this.toolbar_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // toolPanel_checkbox
      //
      this.toolPanel_checkbox.AutoSize = true;
      this.toolPanel_checkbox.Location = new System.Drawing.Point(12, 494);
      this.toolPanel_checkbox.Name = "toolPanel_checkbox";
      this.toolPanel_checkbox.Size = new System.Drawing.Size(82, 17);
      this.toolPanel_checkbox.TabIndex = 0;
      this.toolPanel_checkbox.Text = "Tool Panels";
      this.toolPanel_checkbox.UseVisualStyleBackColor = true;
      this.toolPanel_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // button_OK
      //
      this.button_OK.DialogResult = System.Windows.Forms.DialogResult.OK;
      this.button_OK.Location = new System.Drawing.Point(49, 551);
      this.button_OK.Name = "button_OK";
      this.button_OK.Size = new System.Drawing.Size(75, 23);
      this.button_OK.TabIndex = 1;
      this.button_OK.Text = "OK";
      this.button_OK.UseVisualStyleBackColor = true;
      this.button_OK.Click += new System.EventHandler(this.OKButton_Click);
      //
      // lspFiles_checkbox
      //
      this.lspFiles_checkbox.AutoSize = true;
      this.lspFiles_checkbox.Location = new System.Drawing.Point(12, 517);
      this.lspFiles_checkbox.Name = "lspFiles_checkbox";
      this.lspFiles_checkbox.Size = new System.Drawing.Size(73, 17);
      this.lspFiles_checkbox.TabIndex = 0;
      this.lspFiles_checkbox.Text = "LISP Files";
      this.lspFiles_checkbox.UseVisualStyleBackColor = true;
      this.lspFiles_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // mnr_checkbox
      //
      this.mnr_checkbox.AutoSize = true;
      this.mnr_checkbox.Location = new System.Drawing.Point(12, 103);
      this.mnr_checkbox.Name = "mnr_checkbox";
      this.mnr_checkbox.Size = new System.Drawing.Size(109, 17);
      this.mnr_checkbox.TabIndex = 2;
      this.mnr_checkbox.Text = "Rebuild MNR File";
      this.mnr_checkbox.UseVisualStyleBackColor = true;
      this.mnr_checkbox.CheckedChanged += new System.EventHandler(this.Checkbox_OnChange);
      //
      // button_Cancel
      //
      this.button_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.button_Cancel.Location = new System.Drawing.Point(135, 551);
      this.button_Cancel.Name = "button_Cancel";
      this.button_Cancel.Size = new System.Drawing.Size(75, 23);
      this.button_Cancel.TabIndex = 3;
      this.button_Cancel.Text = "Cancel";
      this.button_Cancel.UseVisualStyleBackColor = true;
      this.button_Cancel.Click += new System.EventHandler(this.CancelButton_Click);
      //
      // label1
      //
      this.label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
      this.label1.Location = new System.Drawing.Point(12, 9);
      this.label1.Name = "label1";
      this.label1.Padding = new System.Windows.Forms.Padding(3);
      this.label1.Size = new System.Drawing.Size(198, 34);
      this.label1.TabIndex = 4;
      this.label1.Text = "Modified states can be set but not \r\ncleared using the toggles below.";
      //
      // ModifiedPackagePart
      //
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(222, 586);
      this.Controls.Add(this.label1);
      this.Controls.Add(this.button_Cancel);
      this.Controls.Add(this.mnr_checkbox);
      this.Controls.Add(this.button_OK);
      this.Controls.Add(this.lspFiles_checkbox);
      this.Controls.Add(this.toolPanel_checkbox);
      this.Controls.Add(this.toolbar_checkbox);
      this.Controls.Add(this.tabletMenu_checkbox);
      this.Controls.Add(this.screenMenu_checkbox);
      this.Controls.Add(this.rolloverTooltips_checkbox);
      this.Controls.Add(this.ribbon_checkbox);
      this.Controls.Add(this.quickProperties_checkbox);
      this.Controls.Add(this.qat_checkbox);
      this.Controls.Add(this.popMenu_checkbox);
      this.Controls.Add(this.panelSet_checkbox);
      this.Controls.Add(this.override_checkbox);
      this.Controls.Add(this.mouseButton_checkbox);
      this.Controls.Add(this.imageMenu_checkbox);
      this.Controls.Add(this.doubleClick_checkbox);
      this.Controls.Add(this.digitizerButtons_checkbox);
      this.Controls.Add(this.accelerator_checkbox);
      this.Controls.Add(this.macro_checkbox);
      this.Controls.Add(this.workspace_checkbox);
      this.Controls.Add(this.header_checkbox);
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "ModifiedPackagePart";
      this.ShowInTaskbar = false;
      this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
      this.Text = "Modified Package Parts";
      this.ResumeLayout(false);
      this.PerformLayout();
    }
  }
}
