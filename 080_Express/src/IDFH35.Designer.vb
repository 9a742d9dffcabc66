<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class IDFH35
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
    Public WithEvents MIN10060 As System.Windows.Forms.TextBox
    Public WithEvents MIN10015 As System.Windows.Forms.TextBox
    Public WithEvents MIN1005 As System.Windows.Forms.TextBox
    Public WithEvents MIN260 As System.Windows.Forms.TextBox
    Public WithEvents MIN215 As System.Windows.Forms.TextBox
    Public WithEvents MIN25 As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame3D1 As System.Windows.Forms.GroupBox
    Public WithEvents Label_UnitNote As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IDFH35))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CANCEL = New System.Windows.Forms.Button
        Me.RESET_Renamed = New System.Windows.Forms.Button
        Me.OK = New System.Windows.Forms.Button
        Me.Frame3D1 = New System.Windows.Forms.GroupBox
        Me.MIN10060 = New System.Windows.Forms.TextBox
        Me.MIN10015 = New System.Windows.Forms.TextBox
        Me.MIN1005 = New System.Windows.Forms.TextBox
        Me.MIN260 = New System.Windows.Forms.TextBox
        Me.MIN215 = New System.Windows.Forms.TextBox
        Me.MIN25 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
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
        resources.ApplyResources(Me.Frame3D1, "Frame3D1")
        Me.Frame3D1.Controls.Add(Me.MIN10060)
        Me.Frame3D1.Controls.Add(Me.MIN10015)
        Me.Frame3D1.Controls.Add(Me.MIN1005)
        Me.Frame3D1.Controls.Add(Me.MIN260)
        Me.Frame3D1.Controls.Add(Me.MIN215)
        Me.Frame3D1.Controls.Add(Me.MIN25)
        Me.Frame3D1.Controls.Add(Me.Label6)
        Me.Frame3D1.Controls.Add(Me.Label5)
        Me.Frame3D1.Controls.Add(Me.Label3)
        Me.Frame3D1.Controls.Add(Me.Label2)
        Me.Frame3D1.Controls.Add(Me.Label1)
        Me.Frame3D1.ForeColor = System.Drawing.Color.DarkBlue
        Me.Frame3D1.Name = "Frame3D1"
        Me.Frame3D1.TabStop = False
        '
        'MIN10060
        '
        Me.MIN10060.AcceptsReturn = True
        Me.MIN10060.BackColor = System.Drawing.Color.White
        Me.MIN10060.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.MIN10060, "MIN10060")
        Me.MIN10060.ForeColor = System.Drawing.Color.Black
        Me.MIN10060.Name = "MIN10060"
        '
        'MIN10015
        '
        Me.MIN10015.AcceptsReturn = True
        Me.MIN10015.BackColor = System.Drawing.Color.White
        Me.MIN10015.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.MIN10015, "MIN10015")
        Me.MIN10015.ForeColor = System.Drawing.Color.Black
        Me.MIN10015.Name = "MIN10015"
        '
        'MIN1005
        '
        Me.MIN1005.AcceptsReturn = True
        Me.MIN1005.BackColor = System.Drawing.Color.White
        Me.MIN1005.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.MIN1005, "MIN1005")
        Me.MIN1005.ForeColor = System.Drawing.Color.Black
        Me.MIN1005.Name = "MIN1005"
        '
        'MIN260
        '
        Me.MIN260.AcceptsReturn = True
        Me.MIN260.BackColor = System.Drawing.Color.White
        Me.MIN260.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.MIN260, "MIN260")
        Me.MIN260.ForeColor = System.Drawing.Color.Black
        Me.MIN260.Name = "MIN260"
        '
        'MIN215
        '
        Me.MIN215.AcceptsReturn = True
        Me.MIN215.BackColor = System.Drawing.Color.White
        Me.MIN215.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.MIN215, "MIN215")
        Me.MIN215.ForeColor = System.Drawing.Color.Black
        Me.MIN215.Name = "MIN215"
        '
        'MIN25
        '
        Me.MIN25.AcceptsReturn = True
        Me.MIN25.BackColor = System.Drawing.Color.White
        Me.MIN25.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.MIN25, "MIN25")
        Me.MIN25.ForeColor = System.Drawing.Color.Black
        Me.MIN25.Name = "MIN25"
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
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Name = "Label3"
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
        'IDFH35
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
        Me.Name = "IDFH35"
        Me.ShowInTaskbar = False
        Me.Frame3D1.ResumeLayout(False)
        Me.Frame3D1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
