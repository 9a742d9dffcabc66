<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class StaElev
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
	Public WithEvents InsertRowBut As System.Windows.Forms.Button
	Public WithEvents DeleteRowBut As System.Windows.Forms.Button
	Public WithEvents SSFrame1 As System.Windows.Forms.GroupBox
	Public WithEvents ClearBut As System.Windows.Forms.Button
	Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
	Public WithEvents OKButton As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StaElev))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.SSFrame1 = New System.Windows.Forms.GroupBox()
		Me.InsertRowBut = New System.Windows.Forms.Button()
		Me.DeleteRowBut = New System.Windows.Forms.Button()
		Me.ClearBut = New System.Windows.Forms.Button()
		Me.CancelButton_Renamed = New System.Windows.Forms.Button()
		Me.OKButton = New System.Windows.Forms.Button()
		Me.GridStaElev = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
		Me.SSFrame1.SuspendLayout()
		CType(Me.GridStaElev, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'SSFrame1
		'
		Me.SSFrame1.Controls.Add(Me.GridStaElev)
		Me.SSFrame1.Controls.Add(Me.InsertRowBut)
		Me.SSFrame1.Controls.Add(Me.DeleteRowBut)
		resources.ApplyResources(Me.SSFrame1, "SSFrame1")
		Me.SSFrame1.Name = "SSFrame1"
		Me.SSFrame1.TabStop = False
		'
		'InsertRowBut
		'
		Me.InsertRowBut.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
		Me.InsertRowBut.FlatAppearance.BorderSize = 0
		resources.ApplyResources(Me.InsertRowBut, "InsertRowBut")
		Me.InsertRowBut.Name = "InsertRowBut"
		'
		'DeleteRowBut
		'
		Me.DeleteRowBut.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
		Me.DeleteRowBut.FlatAppearance.BorderSize = 0
		resources.ApplyResources(Me.DeleteRowBut, "DeleteRowBut")
		Me.DeleteRowBut.Name = "DeleteRowBut"
		'
		'ClearBut
		'
		Me.ClearBut.BackColor = System.Drawing.SystemColors.Control
		Me.ClearBut.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.ClearBut, "ClearBut")
		Me.ClearBut.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ClearBut.Name = "ClearBut"
		Me.ClearBut.UseVisualStyleBackColor = False
		'
		'CancelButton_Renamed
		'
		Me.CancelButton_Renamed.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton_Renamed.Cursor = System.Windows.Forms.Cursors.Default
		Me.CancelButton_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
		resources.ApplyResources(Me.CancelButton_Renamed, "CancelButton_Renamed")
		Me.CancelButton_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
		Me.CancelButton_Renamed.UseVisualStyleBackColor = False
		'
		'OKButton
		'
		Me.OKButton.BackColor = System.Drawing.SystemColors.Control
		Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.OKButton, "OKButton")
		Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OKButton.Name = "OKButton"
		Me.OKButton.UseVisualStyleBackColor = False
		'
		'GridStaElev
		'
		Me.GridStaElev.AllowUserResizing = C1.Win.C1FlexGrid.Classic.AllowUserResizeSettings.flexResizeNone
		Me.GridStaElev.AutoSearchDelay = 2.0R
		resources.ApplyResources(Me.GridStaElev, "GridStaElev")
		Me.GridStaElev.ExplorerBar = C1.Win.C1FlexGrid.Classic.ExplorerBarSettings.flexExNone
		Me.GridStaElev.ExtendLastCol = True
		Me.GridStaElev.GridColorFixed = System.Drawing.SystemColors.ControlDark
		Me.GridStaElev.Name = "GridStaElev"
		Me.GridStaElev.NodeClosedPicture = Nothing
		Me.GridStaElev.NodeOpenPicture = Nothing
		Me.GridStaElev.OutlineBar = C1.Win.C1FlexGrid.Classic.OutlineBarSettings.flexOutlineBarNone
		Me.GridStaElev.OutlineCol = 0
		Me.GridStaElev.SheetBorder = System.Drawing.SystemColors.WindowFrame
		Me.GridStaElev.StyleInfo = resources.GetString("GridStaElev.StyleInfo")
		Me.GridStaElev.Tree.Column = 0
		Me.GridStaElev.Tree.LineColor = System.Drawing.SystemColors.ControlDark
		Me.GridStaElev.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
		Me.GridStaElev.TreeColor = System.Drawing.SystemColors.ControlDark
		'
		'StaElev
		'
		Me.AcceptButton = Me.OKButton
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.CancelButton_Renamed
		Me.Controls.Add(Me.SSFrame1)
		Me.Controls.Add(Me.ClearBut)
		Me.Controls.Add(Me.CancelButton_Renamed)
		Me.Controls.Add(Me.OKButton)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "StaElev"
		Me.ShowInTaskbar = False
		Me.SSFrame1.ResumeLayout(False)
		CType(Me.GridStaElev, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents GridStaElev As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
#End Region
End Class
