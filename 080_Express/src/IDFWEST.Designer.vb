<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IDFWEST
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
	Public WithEvents CANCEL As System.Windows.Forms.Button
	Public WithEvents RESET_Renamed As System.Windows.Forms.Button
	Public WithEvents OK As System.Windows.Forms.Button
	Public WithEvents ELEV As System.Windows.Forms.TextBox
	Public WithEvents HR246 As System.Windows.Forms.TextBox
	Public WithEvents HR66 As System.Windows.Forms.TextBox
	Public WithEvents HR241 As System.Windows.Forms.TextBox
	Public WithEvents HR61 As System.Windows.Forms.TextBox
	Public WithEvents Label_AveElev As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame3D1 As System.Windows.Forms.GroupBox
	Public WithEvents Label_UnitNote As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IDFWEST))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.CANCEL = New System.Windows.Forms.Button
		Me.RESET_Renamed = New System.Windows.Forms.Button
		Me.OK = New System.Windows.Forms.Button
		Me.Frame3D1 = New System.Windows.Forms.GroupBox
		Me.ELEV = New System.Windows.Forms.TextBox
		Me.HR246 = New System.Windows.Forms.TextBox
		Me.HR66 = New System.Windows.Forms.TextBox
		Me.HR241 = New System.Windows.Forms.TextBox
		Me.HR61 = New System.Windows.Forms.TextBox
		Me.Label_AveElev = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label_UnitNote = New System.Windows.Forms.Label
		Me.Frame3D1.SuspendLayout()
		Me.SuspendLayout()
		'
		'CANCEL
		'
		Me.CANCEL.BackColor = System.Drawing.SystemColors.Control
		Me.CANCEL.Cursor = System.Windows.Forms.Cursors.Default
		Me.CANCEL.DialogResult = System.Windows.Forms.DialogResult.Cancel
		resources.ApplyResources(Me.CANCEL, "CANCEL")
		Me.CANCEL.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CANCEL.Name = "CANCEL"
		Me.CANCEL.UseVisualStyleBackColor = False
		'
		'RESET_Renamed
		'
		Me.RESET_Renamed.BackColor = System.Drawing.SystemColors.Control
		Me.RESET_Renamed.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.RESET_Renamed, "RESET_Renamed")
		Me.RESET_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RESET_Renamed.Name = "RESET_Renamed"
		Me.RESET_Renamed.UseVisualStyleBackColor = False
		'
		'OK
		'
		Me.OK.BackColor = System.Drawing.SystemColors.Control
		Me.OK.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.OK, "OK")
		Me.OK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OK.Name = "OK"
		Me.OK.UseVisualStyleBackColor = False
		'
		'Frame3D1
		'
		Me.Frame3D1.Controls.Add(Me.ELEV)
		Me.Frame3D1.Controls.Add(Me.HR246)
		Me.Frame3D1.Controls.Add(Me.HR66)
		Me.Frame3D1.Controls.Add(Me.HR241)
		Me.Frame3D1.Controls.Add(Me.HR61)
		Me.Frame3D1.Controls.Add(Me.Label_AveElev)
		Me.Frame3D1.Controls.Add(Me.Label6)
		Me.Frame3D1.Controls.Add(Me.Label5)
		Me.Frame3D1.Controls.Add(Me.Label2)
		Me.Frame3D1.Controls.Add(Me.Label1)
		resources.ApplyResources(Me.Frame3D1, "Frame3D1")
		Me.Frame3D1.ForeColor = System.Drawing.Color.DarkBlue
		Me.Frame3D1.Name = "Frame3D1"
		Me.Frame3D1.TabStop = False
		'
		'ELEV
		'
		Me.ELEV.AcceptsReturn = True
		Me.ELEV.BackColor = System.Drawing.Color.White
		Me.ELEV.Cursor = System.Windows.Forms.Cursors.IBeam
		resources.ApplyResources(Me.ELEV, "ELEV")
		Me.ELEV.ForeColor = System.Drawing.Color.Black
		Me.ELEV.Name = "ELEV"
		'
		'HR246
		'
		Me.HR246.AcceptsReturn = True
		Me.HR246.BackColor = System.Drawing.Color.White
		Me.HR246.Cursor = System.Windows.Forms.Cursors.IBeam
		resources.ApplyResources(Me.HR246, "HR246")
		Me.HR246.ForeColor = System.Drawing.Color.Black
		Me.HR246.Name = "HR246"
		'
		'HR66
		'
		Me.HR66.AcceptsReturn = True
		Me.HR66.BackColor = System.Drawing.Color.White
		Me.HR66.Cursor = System.Windows.Forms.Cursors.IBeam
		resources.ApplyResources(Me.HR66, "HR66")
		Me.HR66.ForeColor = System.Drawing.Color.Black
		Me.HR66.Name = "HR66"
		'
		'HR241
		'
		Me.HR241.AcceptsReturn = True
		Me.HR241.BackColor = System.Drawing.Color.White
		Me.HR241.Cursor = System.Windows.Forms.Cursors.IBeam
		resources.ApplyResources(Me.HR241, "HR241")
		Me.HR241.ForeColor = System.Drawing.Color.Black
		Me.HR241.Name = "HR241"
		'
		'HR61
		'
		Me.HR61.AcceptsReturn = True
		Me.HR61.BackColor = System.Drawing.Color.White
		Me.HR61.Cursor = System.Windows.Forms.Cursors.IBeam
		resources.ApplyResources(Me.HR61, "HR61")
		Me.HR61.ForeColor = System.Drawing.Color.Black
		Me.HR61.Name = "HR61"
		'
		'Label_AveElev
		'
		resources.ApplyResources(Me.Label_AveElev, "Label_AveElev")
		Me.Label_AveElev.BackColor = System.Drawing.Color.Transparent
		Me.Label_AveElev.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label_AveElev.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label_AveElev.Name = "Label_AveElev"
		'
		'Label6
		'
		resources.ApplyResources(Me.Label6, "Label6")
		Me.Label6.BackColor = System.Drawing.Color.Transparent
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label6.Name = "Label6"
		'
		'Label5
		'
		resources.ApplyResources(Me.Label5, "Label5")
		Me.Label5.BackColor = System.Drawing.Color.Transparent
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label5.Name = "Label5"
		'
		'Label2
		'
		resources.ApplyResources(Me.Label2, "Label2")
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label2.Name = "Label2"
		'
		'Label1
		'
		resources.ApplyResources(Me.Label1, "Label1")
		Me.Label1.BackColor = System.Drawing.Color.Transparent
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label1.Name = "Label1"
		'
		'Label_UnitNote
		'
		Me.Label_UnitNote.BackColor = System.Drawing.Color.Transparent
		Me.Label_UnitNote.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.Label_UnitNote, "Label_UnitNote")
		Me.Label_UnitNote.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label_UnitNote.Name = "Label_UnitNote"
		'
		'IDFWEST
		'
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.CANCEL
		Me.Controls.Add(Me.CANCEL)
		Me.Controls.Add(Me.RESET_Renamed)
		Me.Controls.Add(Me.OK)
		Me.Controls.Add(Me.Frame3D1)
		Me.Controls.Add(Me.Label_UnitNote)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "IDFWEST"
		Me.ShowInTaskbar = False
		Me.Frame3D1.ResumeLayout(False)
		Me.Frame3D1.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
