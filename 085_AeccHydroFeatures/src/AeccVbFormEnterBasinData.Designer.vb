<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AeccVbFormEnterBasinData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBoxE1 = New System.Windows.Forms.TextBox
        Me.TextBoxA1 = New System.Windows.Forms.TextBox
        Me.TextBoxE2 = New System.Windows.Forms.TextBox
        Me.TextBoxA2 = New System.Windows.Forms.TextBox
        Me.TextBoxE3 = New System.Windows.Forms.TextBox
        Me.TextBoxA3 = New System.Windows.Forms.TextBox
        Me.TextBoxE4 = New System.Windows.Forms.TextBox
        Me.TextBoxA4 = New System.Windows.Forms.TextBox
        Me.TextBoxE5 = New System.Windows.Forms.TextBox
        Me.TextBoxA5 = New System.Windows.Forms.TextBox
        Me.TextBoxE6 = New System.Windows.Forms.TextBox
        Me.TextBoxA6 = New System.Windows.Forms.TextBox
        Me.TextBoxE7 = New System.Windows.Forms.TextBox
        Me.TextBoxA7 = New System.Windows.Forms.TextBox
        Me.TextBoxE8 = New System.Windows.Forms.TextBox
        Me.TextBoxA8 = New System.Windows.Forms.TextBox
        Me.TextBoxE9 = New System.Windows.Forms.TextBox
        Me.TextBoxA9 = New System.Windows.Forms.TextBox
        Me.BtnHelp = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnDone = New System.Windows.Forms.Button
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowCount = 10
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 12)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(300, 280)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Contour Elevation"
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Contour Area"
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 1, 0)
        Me.TextBoxE1.Name = "TextBoxE1"
        Me.TextBoxE1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxE1, 0, 1)
        Me.TextBoxA1.Name = "TextBoxA1"
        Me.TextBoxA1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxA1, 1, 1)
        Me.TextBoxE2.Name = "TextBoxE2"
        Me.TextBoxE2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxE2, 0, 2)
        Me.TextBoxA2.Name = "TextBoxA2"
        Me.TextBoxA2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxA2, 1, 2)
        Me.TextBoxE3.Name = "TextBoxE3"
        Me.TextBoxE3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxE3, 0, 3)
        Me.TextBoxA3.Name = "TextBoxA3"
        Me.TextBoxA3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxA3, 1, 3)
        Me.TextBoxE4.Name = "TextBoxE4"
        Me.TextBoxE4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxE4, 0, 4)
        Me.TextBoxA4.Name = "TextBoxA4"
        Me.TextBoxA4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxA4, 1, 4)
        Me.TextBoxE5.Name = "TextBoxE5"
        Me.TextBoxE5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxE5, 0, 5)
        Me.TextBoxA5.Name = "TextBoxA5"
        Me.TextBoxA5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxA5, 1, 5)
        Me.TextBoxE6.Name = "TextBoxE6"
        Me.TextBoxE6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxE6, 0, 6)
        Me.TextBoxA6.Name = "TextBoxA6"
        Me.TextBoxA6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxA6, 1, 6)
        Me.TextBoxE7.Name = "TextBoxE7"
        Me.TextBoxE7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxE7, 0, 7)
        Me.TextBoxA7.Name = "TextBoxA7"
        Me.TextBoxA7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxA7, 1, 7)
        Me.TextBoxE8.Name = "TextBoxE8"
        Me.TextBoxE8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxE8, 0, 8)
        Me.TextBoxA8.Name = "TextBoxA8"
        Me.TextBoxA8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxA8, 1, 8)
        Me.TextBoxE9.Name = "TextBoxE9"
        Me.TextBoxE9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxE9, 0, 9)
        Me.TextBoxA9.Name = "TextBoxA9"
        Me.TextBoxA9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxA9, 1, 9)
        '
        'BtnHelp
        '
        Me.BtnHelp.Location = New System.Drawing.Point(237, 300)
        Me.BtnHelp.Name = "BtnHelp"
        Me.BtnHelp.Text = "Help"
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(156, 300)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Text = "Cancel"
        '
        'BtnDone
        '
        Me.BtnDone.Location = New System.Drawing.Point(75, 300)
        Me.BtnDone.Name = "BtnDone"
        Me.BtnDone.Text = "OK"
        '
        'AeccVbFormEnterBasinData
        '
        Me.AcceptButton = Me.BtnDone
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(324, 335)
        Me.Controls.Add(Me.BtnDone)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnHelp)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "AeccVbFormEnterBasinData"
        Me.ShowIcon = False
        Me.Text = "Enter Contour Data"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxE1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxA1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxE2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxA2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxE3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxA3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxE4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxA4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxE5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxA5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxE6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxA6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxE7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxA7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxE8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxA8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxE9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxA9 As System.Windows.Forms.TextBox
    Friend WithEvents BtnHelp As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnDone As System.Windows.Forms.Button
End Class
