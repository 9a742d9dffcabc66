<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class LagKirpich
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
	Public WithEvents COMPUTEBUT As System.Windows.Forms.Button
	Public WithEvents EXITBUT As System.Windows.Forms.Button
	Public WithEvents FlowLength As System.Windows.Forms.TextBox
	Public WithEvents Slope As System.Windows.Forms.TextBox
	Public WithEvents ComputedTc As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label_HydLength As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LagKirpich))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.COMPUTEBUT = New System.Windows.Forms.Button
		Me.EXITBUT = New System.Windows.Forms.Button
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.FlowLength = New System.Windows.Forms.TextBox
		Me.Slope = New System.Windows.Forms.TextBox
		Me.ComputedTc = New System.Windows.Forms.Label
		Me.Label13 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label_HydLength = New System.Windows.Forms.Label
		Me.Frame2.SuspendLayout()
		Me.SuspendLayout()
		'
		'COMPUTEBUT
		'
		Me.COMPUTEBUT.BackColor = System.Drawing.SystemColors.Control
		Me.COMPUTEBUT.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.COMPUTEBUT, "COMPUTEBUT")
		Me.COMPUTEBUT.ForeColor = System.Drawing.SystemColors.ControlText
		Me.COMPUTEBUT.Name = "COMPUTEBUT"
		Me.ToolTip1.SetToolTip(Me.COMPUTEBUT, resources.GetString("COMPUTEBUT.ToolTip"))
		Me.COMPUTEBUT.UseVisualStyleBackColor = False
		'
		'EXITBUT
		'
		Me.EXITBUT.BackColor = System.Drawing.SystemColors.Control
		Me.EXITBUT.Cursor = System.Windows.Forms.Cursors.Default
		Me.EXITBUT.DialogResult = System.Windows.Forms.DialogResult.Cancel
		resources.ApplyResources(Me.EXITBUT, "EXITBUT")
		Me.EXITBUT.ForeColor = System.Drawing.SystemColors.ControlText
		Me.EXITBUT.Name = "EXITBUT"
		Me.ToolTip1.SetToolTip(Me.EXITBUT, resources.GetString("EXITBUT.ToolTip"))
		Me.EXITBUT.UseVisualStyleBackColor = False
		'
		'Frame2
		'
		Me.Frame2.Controls.Add(Me.FlowLength)
		Me.Frame2.Controls.Add(Me.Slope)
		Me.Frame2.Controls.Add(Me.ComputedTc)
		Me.Frame2.Controls.Add(Me.Label13)
		Me.Frame2.Controls.Add(Me.Label5)
		Me.Frame2.Controls.Add(Me.Label_HydLength)
		resources.ApplyResources(Me.Frame2, "Frame2")
		Me.Frame2.ForeColor = System.Drawing.Color.DarkBlue
		Me.Frame2.Name = "Frame2"
		Me.Frame2.TabStop = False
		'
		'FlowLength
		'
		Me.FlowLength.AcceptsReturn = True
		Me.FlowLength.BackColor = System.Drawing.SystemColors.Window
		Me.FlowLength.Cursor = System.Windows.Forms.Cursors.IBeam
		resources.ApplyResources(Me.FlowLength, "FlowLength")
		Me.FlowLength.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FlowLength.Name = "FlowLength"
		'
		'Slope
		'
		Me.Slope.AcceptsReturn = True
		Me.Slope.BackColor = System.Drawing.SystemColors.Window
		Me.Slope.Cursor = System.Windows.Forms.Cursors.IBeam
		resources.ApplyResources(Me.Slope, "Slope")
		Me.Slope.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Slope.Name = "Slope"
		'
		'ComputedTc
		'
		Me.ComputedTc.BackColor = System.Drawing.Color.Linen
		Me.ComputedTc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		resources.ApplyResources(Me.ComputedTc, "ComputedTc")
		Me.ComputedTc.Name = "ComputedTc"
		'
		'Label13
		'
		resources.ApplyResources(Me.Label13, "Label13")
		Me.Label13.BackColor = System.Drawing.Color.Transparent
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13.Name = "Label13"
		'
		'Label5
		'
		resources.ApplyResources(Me.Label5, "Label5")
		Me.Label5.BackColor = System.Drawing.Color.Transparent
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Name = "Label5"
		'
		'Label_HydLength
		'
		resources.ApplyResources(Me.Label_HydLength, "Label_HydLength")
		Me.Label_HydLength.BackColor = System.Drawing.Color.Transparent
		Me.Label_HydLength.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label_HydLength.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label_HydLength.Name = "Label_HydLength"
		'
		'LagKirpich
		'
		Me.AcceptButton = Me.COMPUTEBUT
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.EXITBUT
		Me.Controls.Add(Me.COMPUTEBUT)
		Me.Controls.Add(Me.EXITBUT)
		Me.Controls.Add(Me.Frame2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "LagKirpich"
		Me.ShowInTaskbar = False
		Me.Frame2.ResumeLayout(False)
		Me.Frame2.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
