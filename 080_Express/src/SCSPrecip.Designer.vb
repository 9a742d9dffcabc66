<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class SCSPrecip
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents SSFrame1 As System.Windows.Forms.GroupBox
	Public WithEvents CANCELBUT As System.Windows.Forms.Button
	Public WithEvents OKBUT As System.Windows.Forms.Button
	Public WithEvents SAVEBUT As System.Windows.Forms.Button
	Public WithEvents CLEARBUT As System.Windows.Forms.Button
	Public WithEvents OPENBUT As System.Windows.Forms.Button
	Public WithEvents Image1 As System.Windows.Forms.PictureBox
	Public WithEvents _SSPanel1_8 As System.Windows.Forms.Panel
	Public CMDialog1Open As System.Windows.Forms.OpenFileDialog
	Public CMDialog1Save As System.Windows.Forms.SaveFileDialog
	Public WithEvents SSPanel1 As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SCSPrecip))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SSFrame1 = New System.Windows.Forms.GroupBox
        Me.Grid = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Me.CANCELBUT = New System.Windows.Forms.Button
        Me.OKBUT = New System.Windows.Forms.Button
        Me._SSPanel1_8 = New System.Windows.Forms.Panel
        Me.SAVEBUT = New System.Windows.Forms.Button
        Me.CLEARBUT = New System.Windows.Forms.Button
        Me.OPENBUT = New System.Windows.Forms.Button
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.CMDialog1Open = New System.Windows.Forms.OpenFileDialog
        Me.CMDialog1Save = New System.Windows.Forms.SaveFileDialog
        Me.SSPanel1 = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.SSFrame1.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSPanel1_8.SuspendLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SSPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SSFrame1
        '
        Me.SSFrame1.Controls.Add(Me.Grid)
        resources.ApplyResources(Me.SSFrame1, "SSFrame1")
        Me.SSFrame1.Name = "SSFrame1"
        Me.SSFrame1.TabStop = False
        '
        'Grid
        '
        Me.Grid.AllowUserResizing = C1.Win.C1FlexGrid.Classic.AllowUserResizeSettings.flexResizeNone
        Me.Grid.AutoSearchDelay = 2.0
        resources.ApplyResources(Me.Grid, "Grid")
        Me.Grid.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDKbdMouse
        Me.Grid.ExplorerBar = C1.Win.C1FlexGrid.Classic.ExplorerBarSettings.flexExNone
        Me.Grid.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.Grid.Name = "Grid"
        Me.Grid.NodeClosedPicture = Nothing
        Me.Grid.NodeOpenPicture = Nothing
        Me.Grid.OutlineBar = C1.Win.C1FlexGrid.Classic.OutlineBarSettings.flexOutlineBarNone
        Me.Grid.OutlineCol = 0
        Me.Grid.SheetBorder = System.Drawing.SystemColors.WindowFrame
        Me.Grid.StyleInfo = resources.GetString("Grid.StyleInfo")
        Me.Grid.Tree.Column = 0
        Me.Grid.Tree.LineColor = System.Drawing.SystemColors.ControlDark
        Me.Grid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        Me.Grid.TreeColor = System.Drawing.SystemColors.ControlDark
        '
        'CANCELBUT
        '
        Me.CANCELBUT.BackColor = System.Drawing.SystemColors.Control
        Me.CANCELBUT.Cursor = System.Windows.Forms.Cursors.Default
        Me.CANCELBUT.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CANCELBUT, "CANCELBUT")
        Me.CANCELBUT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CANCELBUT.Name = "CANCELBUT"
        Me.CANCELBUT.UseVisualStyleBackColor = False
        '
        'OKBUT
        '
        Me.OKBUT.BackColor = System.Drawing.SystemColors.Control
        Me.OKBUT.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.OKBUT, "OKBUT")
        Me.OKBUT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OKBUT.Name = "OKBUT"
        Me.OKBUT.UseVisualStyleBackColor = False
        '
        '_SSPanel1_8
        '
        Me._SSPanel1_8.Controls.Add(Me.SAVEBUT)
        Me._SSPanel1_8.Controls.Add(Me.CLEARBUT)
        Me._SSPanel1_8.Controls.Add(Me.OPENBUT)
        Me._SSPanel1_8.Controls.Add(Me.Image1)
        resources.ApplyResources(Me._SSPanel1_8, "_SSPanel1_8")
        Me.SSPanel1.SetIndex(Me._SSPanel1_8, CType(8, Short))
        Me._SSPanel1_8.Name = "_SSPanel1_8"
        '
        'SAVEBUT
        '
        Me.SAVEBUT.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.SAVEBUT.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.SAVEBUT, "SAVEBUT")
        Me.SAVEBUT.Name = "SAVEBUT"
        '
        'CLEARBUT
        '
        Me.CLEARBUT.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.CLEARBUT.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.CLEARBUT, "CLEARBUT")
        Me.CLEARBUT.Name = "CLEARBUT"
        '
        'OPENBUT
        '
        Me.OPENBUT.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.OPENBUT.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.OPENBUT, "OPENBUT")
        Me.OPENBUT.Name = "OPENBUT"
        '
        'Image1
        '
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.Image1, "Image1")
        Me.Image1.Name = "Image1"
        Me.Image1.TabStop = False
        '
        'CMDialog1Open
        '
        resources.ApplyResources(Me.CMDialog1Open, "CMDialog1Open")
        '
        'CMDialog1Save
        '
        resources.ApplyResources(Me.CMDialog1Save, "CMDialog1Save")
        '
        'SCSPrecip
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CANCELBUT
        Me.Controls.Add(Me.SSFrame1)
        Me.Controls.Add(Me.CANCELBUT)
        Me.Controls.Add(Me.OKBUT)
        Me.Controls.Add(Me._SSPanel1_8)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SCSPrecip"
        Me.ShowInTaskbar = False
        Me.SSFrame1.ResumeLayout(False)
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSPanel1_8.ResumeLayout(False)
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SSPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Grid As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
#End Region 
End Class
