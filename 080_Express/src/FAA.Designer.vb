<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FAA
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
    Public WithEvents EXITBUT As System.Windows.Forms.Button
    Public WithEvents COMPUTEBUT As System.Windows.Forms.Button
    Public WithEvents ComputedTc As System.Windows.Forms.Label
    Public WithEvents RUNOFFC As System.Windows.Forms.TextBox
    Public WithEvents Slope As System.Windows.Forms.TextBox
    Public WithEvents FlowLength As System.Windows.Forms.TextBox
    Public WithEvents _Label7_0 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label_FlowLength As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Label7 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FAA))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.EXITBUT = New System.Windows.Forms.Button()
		Me.COMPUTEBUT = New System.Windows.Forms.Button()
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.ComputedTc = New System.Windows.Forms.Label()
		Me.RUNOFFC = New System.Windows.Forms.TextBox()
		Me.Slope = New System.Windows.Forms.TextBox()
		Me.FlowLength = New System.Windows.Forms.TextBox()
		Me._Label7_0 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label_FlowLength = New System.Windows.Forms.Label()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.Label7 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.Frame2.SuspendLayout()
		CType(Me.Label7, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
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
		'Frame2
		'
		resources.ApplyResources(Me.Frame2, "Frame2")
		Me.Frame2.Controls.Add(Me.ComputedTc)
		Me.Frame2.Controls.Add(Me.RUNOFFC)
		Me.Frame2.Controls.Add(Me.Slope)
		Me.Frame2.Controls.Add(Me.FlowLength)
		Me.Frame2.Controls.Add(Me._Label7_0)
		Me.Frame2.Controls.Add(Me.Label6)
		Me.Frame2.Controls.Add(Me.Label_FlowLength)
		Me.Frame2.Controls.Add(Me.Label13)
		Me.Frame2.ForeColor = System.Drawing.Color.DarkBlue
		Me.Frame2.Name = "Frame2"
		Me.Frame2.TabStop = False
		'
		'ComputedTc
		'
		Me.ComputedTc.BackColor = System.Drawing.Color.Linen
		Me.ComputedTc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		resources.ApplyResources(Me.ComputedTc, "ComputedTc")
		Me.ComputedTc.Name = "ComputedTc"
		'
		'RUNOFFC
		'
		Me.RUNOFFC.AcceptsReturn = True
		Me.RUNOFFC.BackColor = System.Drawing.SystemColors.Window
		Me.RUNOFFC.Cursor = System.Windows.Forms.Cursors.IBeam
		resources.ApplyResources(Me.RUNOFFC, "RUNOFFC")
		Me.RUNOFFC.ForeColor = System.Drawing.SystemColors.WindowText
		Me.RUNOFFC.Name = "RUNOFFC"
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
		'FlowLength
		'
		Me.FlowLength.AcceptsReturn = True
		Me.FlowLength.BackColor = System.Drawing.SystemColors.Window
		Me.FlowLength.Cursor = System.Windows.Forms.Cursors.IBeam
		resources.ApplyResources(Me.FlowLength, "FlowLength")
		Me.FlowLength.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FlowLength.Name = "FlowLength"
		'
		'_Label7_0
		'
		resources.ApplyResources(Me._Label7_0, "_Label7_0")
		Me._Label7_0.BackColor = System.Drawing.Color.Transparent
		Me._Label7_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label7_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.SetIndex(Me._Label7_0, CType(0, Short))
		Me._Label7_0.Name = "_Label7_0"
		'
		'Label6
		'
		resources.ApplyResources(Me.Label6, "Label6")
		Me.Label6.BackColor = System.Drawing.Color.Transparent
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Name = "Label6"
		'
		'Label_FlowLength
		'
		resources.ApplyResources(Me.Label_FlowLength, "Label_FlowLength")
		Me.Label_FlowLength.BackColor = System.Drawing.Color.Transparent
		Me.Label_FlowLength.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label_FlowLength.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label_FlowLength.Name = "Label_FlowLength"
		'
		'Label13
		'
		resources.ApplyResources(Me.Label13, "Label13")
		Me.Label13.BackColor = System.Drawing.Color.Transparent
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13.Name = "Label13"
		'
		'FAA
		'
		Me.AcceptButton = Me.COMPUTEBUT
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.EXITBUT
		Me.Controls.Add(Me.EXITBUT)
		Me.Controls.Add(Me.COMPUTEBUT)
		Me.Controls.Add(Me.Frame2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FAA"
		Me.ShowInTaskbar = False
		Me.Frame2.ResumeLayout(False)
		Me.Frame2.PerformLayout()
		CType(Me.Label7, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region
End Class
