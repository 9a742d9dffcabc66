<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_ExportCorridorFL
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CBO_Corridors = New System.Windows.Forms.ComboBox()
        Me.BTN_Export = New System.Windows.Forms.Button()
        Me.BTN_Close = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Corridor"
        '
        'CBO_Corridors
        '
        Me.CBO_Corridors.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBO_Corridors.FormattingEnabled = True
        Me.CBO_Corridors.Location = New System.Drawing.Point(70, 12)
        Me.CBO_Corridors.Name = "CBO_Corridors"
        Me.CBO_Corridors.Size = New System.Drawing.Size(200, 21)
        Me.CBO_Corridors.TabIndex = 1
        '
        'BTN_Export
        '
        Me.BTN_Export.Location = New System.Drawing.Point(70, 45)
        Me.BTN_Export.Name = "BTN_Export"
        Me.BTN_Export.Size = New System.Drawing.Size(95, 25)
        Me.BTN_Export.TabIndex = 2
        Me.BTN_Export.Text = "Export"
        '
        'BTN_Close
        '
        Me.BTN_Close.Location = New System.Drawing.Point(175, 45)
        Me.BTN_Close.Name = "BTN_Close"
        Me.BTN_Close.Size = New System.Drawing.Size(95, 25)
        Me.BTN_Close.TabIndex = 3
        Me.BTN_Close.Text = "Close"
        '
        'FRM_ExportCorridorFL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 82)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CBO_Corridors)
        Me.Controls.Add(Me.BTN_Export)
        Me.Controls.Add(Me.BTN_Close)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FRM_ExportCorridorFL"
        Me.Text = "Export Corridor Feature Lines"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CBO_Corridors As System.Windows.Forms.ComboBox
    Friend WithEvents BTN_Export As System.Windows.Forms.Button
    Friend WithEvents BTN_Close As System.Windows.Forms.Button
End Class
