<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GRAPHPRINT
	Inherits System.Windows.Forms.Form

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents LANDSCAPE As System.Windows.Forms.CheckBox
	Public WithEvents MONO As System.Windows.Forms.RadioButton
	Public WithEvents COLOR As System.Windows.Forms.RadioButton
	Public WithEvents NUMERICAL As System.Windows.Forms.CheckBox
	Public WithEvents GRAFF As System.Windows.Forms.CheckBox
	Public WithEvents SSFrame1 As System.Windows.Forms.GroupBox
	Public WithEvents CANCELBUT As System.Windows.Forms.Button
	Public WithEvents PRINTBUT As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GRAPHPRINT))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.SSFrame1 = New System.Windows.Forms.GroupBox
		Me.LANDSCAPE = New System.Windows.Forms.CheckBox
		Me.MONO = New System.Windows.Forms.RadioButton
		Me.COLOR = New System.Windows.Forms.RadioButton
		Me.NUMERICAL = New System.Windows.Forms.CheckBox
		Me.GRAFF = New System.Windows.Forms.CheckBox
		Me.CANCELBUT = New System.Windows.Forms.Button
		Me.PRINTBUT = New System.Windows.Forms.Button
		Me.SSFrame1.SuspendLayout()
		Me.SuspendLayout()
		resources.ApplyResources(Me.SSFrame1, "SSFrame1")
		Me.SSFrame1.Controls.Add(Me.LANDSCAPE)
		Me.SSFrame1.Controls.Add(Me.MONO)
		Me.SSFrame1.Controls.Add(Me.COLOR)
		Me.SSFrame1.Controls.Add(Me.NUMERICAL)
		Me.SSFrame1.Controls.Add(Me.GRAFF)
		Me.SSFrame1.ForeColor = System.Drawing.Color.DarkBlue
		Me.SSFrame1.Name = "SSFrame1"
		Me.SSFrame1.TabStop = False
		resources.ApplyResources(Me.LANDSCAPE, "LANDSCAPE")
		Me.LANDSCAPE.BackColor = System.Drawing.SystemColors.Control
		Me.LANDSCAPE.Checked = True
		Me.LANDSCAPE.CheckState = System.Windows.Forms.CheckState.Checked
		Me.LANDSCAPE.Cursor = System.Windows.Forms.Cursors.Default
		Me.LANDSCAPE.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LANDSCAPE.Name = "LANDSCAPE"
		Me.LANDSCAPE.UseVisualStyleBackColor = False
		resources.ApplyResources(Me.MONO, "MONO")
		Me.MONO.BackColor = System.Drawing.SystemColors.Control
		Me.MONO.Cursor = System.Windows.Forms.Cursors.Default
		Me.MONO.ForeColor = System.Drawing.SystemColors.ControlText
		Me.MONO.Name = "MONO"
		Me.MONO.TabStop = True
		Me.MONO.UseVisualStyleBackColor = False
		resources.ApplyResources(Me.COLOR, "COLOR")
		Me.COLOR.BackColor = System.Drawing.SystemColors.Control
		Me.COLOR.Checked = True
		Me.COLOR.Cursor = System.Windows.Forms.Cursors.Default
		Me.COLOR.ForeColor = System.Drawing.SystemColors.ControlText
		Me.COLOR.Name = "COLOR"
		Me.COLOR.TabStop = True
		Me.COLOR.UseVisualStyleBackColor = False
		resources.ApplyResources(Me.NUMERICAL, "NUMERICAL")
		Me.NUMERICAL.BackColor = System.Drawing.SystemColors.Control
		Me.NUMERICAL.Cursor = System.Windows.Forms.Cursors.Default
		Me.NUMERICAL.ForeColor = System.Drawing.SystemColors.ControlText
		Me.NUMERICAL.Name = "NUMERICAL"
		Me.NUMERICAL.UseVisualStyleBackColor = False
		resources.ApplyResources(Me.GRAFF, "GRAFF")
		Me.GRAFF.BackColor = System.Drawing.SystemColors.Control
		Me.GRAFF.Checked = True
		Me.GRAFF.CheckState = System.Windows.Forms.CheckState.Checked
		Me.GRAFF.Cursor = System.Windows.Forms.Cursors.Default
		Me.GRAFF.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GRAFF.Name = "GRAFF"
		Me.GRAFF.UseVisualStyleBackColor = False
		Me.CANCELBUT.BackColor = System.Drawing.SystemColors.Control
		Me.CANCELBUT.Cursor = System.Windows.Forms.Cursors.Default
		Me.CANCELBUT.DialogResult = System.Windows.Forms.DialogResult.Cancel
		resources.ApplyResources(Me.CANCELBUT, "CANCELBUT")
		Me.CANCELBUT.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CANCELBUT.Name = "CANCELBUT"
		Me.CANCELBUT.UseVisualStyleBackColor = False
		Me.PRINTBUT.BackColor = System.Drawing.SystemColors.Control
		Me.PRINTBUT.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.PRINTBUT, "PRINTBUT")
		Me.PRINTBUT.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PRINTBUT.Name = "PRINTBUT"
		Me.PRINTBUT.UseVisualStyleBackColor = False
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.CANCELBUT
		Me.Controls.Add(Me.SSFrame1)
		Me.Controls.Add(Me.CANCELBUT)
		Me.Controls.Add(Me.PRINTBUT)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "GRAPHPRINT"
		Me.ShowInTaskbar = False
		Me.SSFrame1.ResumeLayout(False)
		Me.SSFrame1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
End Class
