Partial Class IDFCOEFF
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IDFCOEFF))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CLEARBUT = New System.Windows.Forms.Button
        Me.SSTab1 = New System.Windows.Forms.TabControl
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.TabCoeff = New System.Windows.Forms.TabControl
        Me._TabCoeff_TabPage0 = New System.Windows.Forms.TabPage
        Me.TDBGrid2 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me._TabCoeff_TabPage1 = New System.Windows.Forms.TabPage
        Me.TDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me._TabCoeff_ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.CANCEL = New System.Windows.Forms.Button
        Me.UPDATEBUT = New System.Windows.Forms.Button
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage
        Me.TableLayoutPanelIDFTable = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TDBGrid3 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.TableLayoutPanelIDFTable3Buttons = New System.Windows.Forms.TableLayoutPanel
        Me.CANCELTABLE = New System.Windows.Forms.Button
        Me.UPDATETABLE = New System.Windows.Forms.Button
        Me.CLEARTABLE = New System.Windows.Forms.Button
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage
        Me.Pic = New HydroPictureBox()
        Me.CMDialog1Open = New System.Windows.Forms.OpenFileDialog
        Me.CMDialog1Save = New System.Windows.Forms.SaveFileDialog
        Me.OKIDF = New System.Windows.Forms.Button
        Me.OPENIDF = New System.Windows.Forms.Button
        Me.SAVEIDF = New System.Windows.Forms.Button
        Me.IDFPRINT = New System.Windows.Forms.Button
        Me.FlowLayoutPanelTopButtons = New System.Windows.Forms.FlowLayoutPanel
        Me.FILNAM = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TabCoeff.SuspendLayout()
        Me._TabCoeff_TabPage0.SuspendLayout()
        CType(Me.TDBGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._TabCoeff_TabPage1.SuspendLayout()
        CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel3.SuspendLayout()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me.TableLayoutPanelIDFTable.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.TDBGrid3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanelIDFTable3Buttons.SuspendLayout()
        Me._SSTab1_TabPage2.SuspendLayout()
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanelTopButtons.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CLEARBUT
        '
        Me.CLEARBUT.BackColor = System.Drawing.SystemColors.Control
        Me.CLEARBUT.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.CLEARBUT, "CLEARBUT")
        Me.CLEARBUT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CLEARBUT.Name = "CLEARBUT"
        Me.CLEARBUT.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CLEARBUT, resources.GetString("CLEARBUT.ToolTip"))
        Me.CLEARBUT.UseVisualStyleBackColor = False
        '
        'SSTab1
        '
        resources.ApplyResources(Me.SSTab1, "SSTab1")
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me.SSTab1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 2
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.TableLayoutPanel2)
        resources.ApplyResources(Me._SSTab1_TabPage0, "_SSTab1_TabPage0")
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.TabCoeff, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 0, 1)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        'TabCoeff
        '
        resources.ApplyResources(Me.TabCoeff, "TabCoeff")
        Me.TabCoeff.Controls.Add(Me._TabCoeff_TabPage0)
        Me.TabCoeff.Controls.Add(Me._TabCoeff_TabPage1)
        Me.TabCoeff.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.TabCoeff.ImageList = Me._TabCoeff_ImageList
        Me.TabCoeff.Name = "TabCoeff"
        Me.TabCoeff.SelectedIndex = 0
        '
        '_TabCoeff_TabPage0
        '
        Me._TabCoeff_TabPage0.Controls.Add(Me.TDBGrid2)
        resources.ApplyResources(Me._TabCoeff_TabPage0, "_TabCoeff_TabPage0")
        Me._TabCoeff_TabPage0.Name = "_TabCoeff_TabPage0"
        '
        'TDBGrid2
        '
        resources.ApplyResources(Me.TDBGrid2, "TDBGrid2")
        Me.TDBGrid2.BackColor = System.Drawing.Color.White
        Me.TDBGrid2.ForeColor = System.Drawing.Color.Black
        Me.TDBGrid2.Images.Add(CType(resources.GetObject("TDBGrid2.Images"), System.Drawing.Image))
        Me.TDBGrid2.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.TDBGrid2.Name = "TDBGrid2"
        Me.TDBGrid2.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBGrid2.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBGrid2.PreviewInfo.ZoomFactor = 75
        Me.TDBGrid2.PrintInfo.PageSettings = CType(resources.GetObject("TDBGrid2.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBGrid2.RowDivider.Color = CType(resources.GetObject("TDBGrid2.RowDivider.Color"), System.Drawing.Color)
        Me.TDBGrid2.RowDivider.Style = CType(resources.GetObject("TDBGrid2.RowDivider.Style"), C1.Win.C1TrueDBGrid.LineStyleEnum)
        Me.TDBGrid2.TabAction = C1.Win.C1TrueDBGrid.TabActionEnum.GridNavigation
        Me.TDBGrid2.UseColumnStyles = False
        Me.TDBGrid2.PropBag = resources.GetString("TDBGrid2.PropBag")
        '
        '_TabCoeff_TabPage1
        '
        Me._TabCoeff_TabPage1.Controls.Add(Me.TDBGrid1)
        resources.ApplyResources(Me._TabCoeff_TabPage1, "_TabCoeff_TabPage1")
        Me._TabCoeff_TabPage1.Name = "_TabCoeff_TabPage1"
        '
        'TDBGrid1
        '
        resources.ApplyResources(Me.TDBGrid1, "TDBGrid1")
        Me.TDBGrid1.BackColor = System.Drawing.Color.White
        Me.TDBGrid1.ForeColor = System.Drawing.Color.Black
        Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images"), System.Drawing.Image))
        Me.TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.TDBGrid1.Name = "TDBGrid1"
        Me.TDBGrid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBGrid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBGrid1.PreviewInfo.ZoomFactor = 75
        Me.TDBGrid1.PrintInfo.PageSettings = CType(resources.GetObject("TDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBGrid1.RowDivider.Color = CType(resources.GetObject("TDBGrid1.RowDivider.Color"), System.Drawing.Color)
        Me.TDBGrid1.RowDivider.Style = CType(resources.GetObject("TDBGrid1.RowDivider.Style"), C1.Win.C1TrueDBGrid.LineStyleEnum)
        Me.TDBGrid1.TabAction = C1.Win.C1TrueDBGrid.TabActionEnum.GridNavigation
        Me.TDBGrid1.PropBag = resources.GetString("TDBGrid1.PropBag")
        '
        '_TabCoeff_ImageList
        '
        Me._TabCoeff_ImageList.ImageStream = CType(resources.GetObject("_TabCoeff_ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._TabCoeff_ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me._TabCoeff_ImageList.Images.SetKeyName(0, "")
        Me._TabCoeff_ImageList.Images.SetKeyName(1, "")
        '
        'TableLayoutPanel3
        '
        resources.ApplyResources(Me.TableLayoutPanel3, "TableLayoutPanel3")
        Me.TableLayoutPanel3.Controls.Add(Me.CLEARBUT, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.CANCEL, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.UPDATEBUT, 1, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        '
        'CANCEL
        '
        Me.CANCEL.BackColor = System.Drawing.SystemColors.Control
        Me.CANCEL.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.CANCEL, "CANCEL")
        Me.CANCEL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CANCEL.Name = "CANCEL"
        Me.CANCEL.TabStop = False
        Me.CANCEL.UseVisualStyleBackColor = False
        '
        'UPDATEBUT
        '
        Me.UPDATEBUT.BackColor = System.Drawing.SystemColors.Control
        Me.UPDATEBUT.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.UPDATEBUT, "UPDATEBUT")
        Me.UPDATEBUT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UPDATEBUT.Name = "UPDATEBUT"
        Me.UPDATEBUT.TabStop = False
        Me.UPDATEBUT.UseVisualStyleBackColor = False
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.TableLayoutPanelIDFTable)
        resources.ApplyResources(Me._SSTab1_TabPage1, "_SSTab1_TabPage1")
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        '
        'TableLayoutPanelIDFTable
        '
        resources.ApplyResources(Me.TableLayoutPanelIDFTable, "TableLayoutPanelIDFTable")
        Me.TableLayoutPanelIDFTable.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanelIDFTable.Controls.Add(Me.TableLayoutPanelIDFTable3Buttons, 0, 1)
        Me.TableLayoutPanelIDFTable.Name = "TableLayoutPanelIDFTable"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TDBGrid3)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'TDBGrid3
        '
        resources.ApplyResources(Me.TDBGrid3, "TDBGrid3")
        Me.TDBGrid3.BackColor = System.Drawing.Color.White
        Me.TDBGrid3.ForeColor = System.Drawing.Color.Black
        Me.TDBGrid3.Images.Add(CType(resources.GetObject("TDBGrid3.Images"), System.Drawing.Image))
        Me.TDBGrid3.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.TDBGrid3.Name = "TDBGrid3"
        Me.TDBGrid3.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBGrid3.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBGrid3.PreviewInfo.ZoomFactor = 75
        Me.TDBGrid3.PrintInfo.PageSettings = CType(resources.GetObject("TDBGrid3.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBGrid3.RowDivider.Color = CType(resources.GetObject("TDBGrid3.RowDivider.Color"), System.Drawing.Color)
        Me.TDBGrid3.RowDivider.Style = CType(resources.GetObject("TDBGrid3.RowDivider.Style"), C1.Win.C1TrueDBGrid.LineStyleEnum)
        Me.TDBGrid3.TabAction = C1.Win.C1TrueDBGrid.TabActionEnum.GridNavigation
        Me.TDBGrid3.UseColumnStyles = False
        Me.TDBGrid3.PropBag = resources.GetString("TDBGrid3.PropBag")
        '
        'TableLayoutPanelIDFTable3Buttons
        '
        resources.ApplyResources(Me.TableLayoutPanelIDFTable3Buttons, "TableLayoutPanelIDFTable3Buttons")
        Me.TableLayoutPanelIDFTable3Buttons.Controls.Add(Me.CANCELTABLE, 2, 0)
        Me.TableLayoutPanelIDFTable3Buttons.Controls.Add(Me.UPDATETABLE, 1, 0)
        Me.TableLayoutPanelIDFTable3Buttons.Controls.Add(Me.CLEARTABLE, 0, 0)
        Me.TableLayoutPanelIDFTable3Buttons.Name = "TableLayoutPanelIDFTable3Buttons"
        '
        'CANCELTABLE
        '
        Me.CANCELTABLE.BackColor = System.Drawing.SystemColors.Control
        Me.CANCELTABLE.Cursor = System.Windows.Forms.Cursors.Default
        Me.CANCELTABLE.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CANCELTABLE, "CANCELTABLE")
        Me.CANCELTABLE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CANCELTABLE.Name = "CANCELTABLE"
        Me.CANCELTABLE.TabStop = False
        Me.CANCELTABLE.UseVisualStyleBackColor = False
        '
        'UPDATETABLE
        '
        Me.UPDATETABLE.BackColor = System.Drawing.SystemColors.Control
        Me.UPDATETABLE.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.UPDATETABLE, "UPDATETABLE")
        Me.UPDATETABLE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UPDATETABLE.Name = "UPDATETABLE"
        Me.UPDATETABLE.TabStop = False
        Me.UPDATETABLE.UseVisualStyleBackColor = False
        '
        'CLEARTABLE
        '
        Me.CLEARTABLE.BackColor = System.Drawing.SystemColors.Control
        Me.CLEARTABLE.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.CLEARTABLE, "CLEARTABLE")
        Me.CLEARTABLE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CLEARTABLE.Name = "CLEARTABLE"
        Me.CLEARTABLE.TabStop = False
        Me.CLEARTABLE.UseVisualStyleBackColor = False
        '
        '_SSTab1_TabPage2
        '
        Me._SSTab1_TabPage2.Controls.Add(Me.Pic)
        resources.ApplyResources(Me._SSTab1_TabPage2, "_SSTab1_TabPage2")
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        '
        'Pic
        '
        Me.Pic.BackColor = System.Drawing.Color.White
        Me.Pic.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Pic.CurrentX = 0
        Me.Pic.CurrentY = 0
        Me.Pic.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.Pic, "Pic")
        Me.Pic.DrawMode = Express.DrawModeConstants.vbCopyPen
        Me.Pic.DrawStyle = Express.DrawStyleConstants.vbSolid
        Me.Pic.DrawWidth = 1
        Me.Pic.FillColor = 0
        Me.Pic.FillStyle = Express.FillStyleConstants.vbFSTransparent
        Me.Pic.FontBold = False
        Me.Pic.FontItalic = False
        Me.Pic.FontName = "Arial"
        Me.Pic.FontSize = 8.25!
        Me.Pic.FontStrikethru = False
        Me.Pic.FontTransparent = True
        Me.Pic.FontUnderline = False
        Me.Pic.Name = "Pic"
        Me.Pic.NetForeColor = System.Drawing.SystemColors.ControlText
        Me.Pic.ScaleHeight = 720
        Me.Pic.ScaleLeft = 0
        Me.Pic.ScaleMode = Express.ScaleModeConstants.vbTwips
        Me.Pic.ScaleTop = 0
        Me.Pic.ScaleWidth = 1440
        Me.Pic.TabStop = False
        '
        'OKIDF
        '
        resources.ApplyResources(Me.OKIDF, "OKIDF")
        Me.OKIDF.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.OKIDF.FlatAppearance.BorderSize = 0
        Me.OKIDF.Name = "OKIDF"
        '
        'OPENIDF
        '
        resources.ApplyResources(Me.OPENIDF, "OPENIDF")
        Me.OPENIDF.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.OPENIDF.FlatAppearance.BorderSize = 0
        Me.OPENIDF.Name = "OPENIDF"
        '
        'SAVEIDF
        '
        resources.ApplyResources(Me.SAVEIDF, "SAVEIDF")
        Me.SAVEIDF.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.SAVEIDF.FlatAppearance.BorderSize = 0
        Me.SAVEIDF.Name = "SAVEIDF"
        '
        'IDFPRINT
        '
        resources.ApplyResources(Me.IDFPRINT, "IDFPRINT")
        Me.IDFPRINT.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.IDFPRINT.FlatAppearance.BorderSize = 0
        Me.IDFPRINT.Name = "IDFPRINT"
        '
        'FlowLayoutPanelTopButtons
        '
        resources.ApplyResources(Me.FlowLayoutPanelTopButtons, "FlowLayoutPanelTopButtons")
        Me.FlowLayoutPanelTopButtons.Controls.Add(Me.OKIDF)
        Me.FlowLayoutPanelTopButtons.Controls.Add(Me.OPENIDF)
        Me.FlowLayoutPanelTopButtons.Controls.Add(Me.SAVEIDF)
        Me.FlowLayoutPanelTopButtons.Controls.Add(Me.IDFPRINT)
        Me.FlowLayoutPanelTopButtons.Controls.Add(Me.FILNAM)
        Me.FlowLayoutPanelTopButtons.Name = "FlowLayoutPanelTopButtons"
        '
        'FILNAM
        '
        resources.ApplyResources(Me.FILNAM, "FILNAM")
        Me.FILNAM.Name = "FILNAM"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanelTopButtons, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.SSTab1, 0, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'IDFCOEFF
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CANCELTABLE
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "IDFCOEFF"
        Me.ShowInTaskbar = False
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TabCoeff.ResumeLayout(False)
        Me._TabCoeff_TabPage0.ResumeLayout(False)
        CType(Me.TDBGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me._TabCoeff_TabPage1.ResumeLayout(False)
        CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me.TableLayoutPanelIDFTable.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.TDBGrid3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanelIDFTable3Buttons.ResumeLayout(False)
        Me._SSTab1_TabPage2.ResumeLayout(False)
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanelTopButtons.ResumeLayout(False)
        Me.FlowLayoutPanelTopButtons.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FlowLayoutPanelTopButtons As System.Windows.Forms.FlowLayoutPanel
    Public WithEvents FILNAM As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanelIDFTable As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanelIDFTable3Buttons As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents TDBGrid2 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents TDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents TDBGrid3 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
End Class
