<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AeccStagedStorage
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TextBoxDesc = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBoxProj = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBoxTitle = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.OptionButtonBoth = New System.Windows.Forms.RadioButton
        Me.OptionButtonConic = New System.Windows.Forms.RadioButton
        Me.OptionButtonAvg = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.BNDefineBasin = New System.Windows.Forms.Button
        Me.RBManual = New System.Windows.Forms.RadioButton
        Me.RBEntities = New System.Windows.Forms.RadioButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.CommandButtonOpen = New System.Windows.Forms.Button
        Me.CommandButtonSave = New System.Windows.Forms.Button
        Me.BNReport = New System.Windows.Forms.Button
        Me.CommandButtonTable = New System.Windows.Forms.Button
        Me.LVSSTable = New System.Windows.Forms.ListView
        Me.BNHelp = New System.Windows.Forms.Button
        Me.BNCancel = New System.Windows.Forms.Button
        Me.BNOpenExpFile = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TextBoxDesc)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TextBoxProj)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TextBoxTitle)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 13)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(763, 162)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Stage Storage Table Details"
        '
        'TextBoxDesc
        '
        Me.TextBoxDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxDesc.Location = New System.Drawing.Point(6, 129)
        Me.TextBoxDesc.Name = "TextBoxDesc"
        Me.TextBoxDesc.Size = New System.Drawing.Size(744, 20)
        Me.TextBoxDesc.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 110)
        Me.Label3.Margin = New System.Windows.Forms.Padding(0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(400, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Basin Description:"
        '
        'TextBoxProj
        '
        Me.TextBoxProj.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxProj.Location = New System.Drawing.Point(6, 83)
        Me.TextBoxProj.Name = "TextBoxProj"
        Me.TextBoxProj.Size = New System.Drawing.Size(744, 20)
        Me.TextBoxProj.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 63)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(400, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Project Name:"
        '
        'TextBoxTitle
        '
        Me.TextBoxTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxTitle.Location = New System.Drawing.Point(6, 36)
        Me.TextBoxTitle.Name = "TextBoxTitle"
        Me.TextBoxTitle.Size = New System.Drawing.Size(744, 20)
        Me.TextBoxTitle.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(400, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Report Title:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.OptionButtonBoth)
        Me.GroupBox2.Controls.Add(Me.OptionButtonConic)
        Me.GroupBox2.Controls.Add(Me.OptionButtonAvg)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 182)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(763, 91)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Volume Calculation Method"
        '
        'OptionButtonBoth
        '
        Me.OptionButtonBoth.Location = New System.Drawing.Point(6, 64)
        Me.OptionButtonBoth.Name = "OptionButtonBoth"
        Me.OptionButtonBoth.Size = New System.Drawing.Size(450, 16)
        Me.OptionButtonBoth.TabIndex = 2
        Me.OptionButtonBoth.TabStop = True
        Me.OptionButtonBoth.Text = "Both"
        Me.OptionButtonBoth.UseVisualStyleBackColor = True
        '
        'OptionButtonConic
        '
        Me.OptionButtonConic.Location = New System.Drawing.Point(6, 42)
        Me.OptionButtonConic.Name = "OptionButtonConic"
        Me.OptionButtonConic.Size = New System.Drawing.Size(450, 16)
        Me.OptionButtonConic.TabIndex = 1
        Me.OptionButtonConic.TabStop = True
        Me.OptionButtonConic.Text = "Conic Approximation"
        Me.OptionButtonConic.UseVisualStyleBackColor = True
        '
        'OptionButtonAvg
        '
        Me.OptionButtonAvg.Location = New System.Drawing.Point(6, 20)
        Me.OptionButtonAvg.Name = "OptionButtonAvg"
        Me.OptionButtonAvg.Size = New System.Drawing.Size(450, 16)
        Me.OptionButtonAvg.TabIndex = 0
        Me.OptionButtonAvg.TabStop = True
        Me.OptionButtonAvg.Text = "Average End Area"
        Me.OptionButtonAvg.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.BNDefineBasin)
        Me.GroupBox3.Controls.Add(Me.RBManual)
        Me.GroupBox3.Controls.Add(Me.RBEntities)
        Me.GroupBox3.Location = New System.Drawing.Point(13, 280)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(763, 70)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Basin Definition Options"
        '
        'BNDefineBasin
        '
        Me.BNDefineBasin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BNDefineBasin.Location = New System.Drawing.Point(650, 27)
        Me.BNDefineBasin.Name = "BNDefineBasin"
        Me.BNDefineBasin.Size = New System.Drawing.Size(100, 23)
        Me.BNDefineBasin.TabIndex = 2
        Me.BNDefineBasin.Text = "Define Basin"
        Me.BNDefineBasin.UseVisualStyleBackColor = True
        '
        'RBManual
        '
        Me.RBManual.Location = New System.Drawing.Point(6, 42)
        Me.RBManual.Name = "RBManual"
        Me.RBManual.Size = New System.Drawing.Size(450, 16)
        Me.RBManual.TabIndex = 1
        Me.RBManual.TabStop = True
        Me.RBManual.Text = "Use Manual Contour Data Entry"
        Me.RBManual.UseVisualStyleBackColor = True
        '
        'RBEntities
        '
        Me.RBEntities.Location = New System.Drawing.Point(6, 20)
        Me.RBEntities.Name = "RBEntities"
        Me.RBEntities.Size = New System.Drawing.Size(450, 16)
        Me.RBEntities.TabIndex = 0
        Me.RBEntities.TabStop = True
        Me.RBEntities.Text = "Define Basin from Entity"
        Me.RBEntities.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.CommandButtonOpen)
        Me.GroupBox4.Controls.Add(Me.CommandButtonSave)
        Me.GroupBox4.Controls.Add(Me.BNReport)
        Me.GroupBox4.Controls.Add(Me.CommandButtonTable)
        Me.GroupBox4.Controls.Add(Me.LVSSTable)
        Me.GroupBox4.Location = New System.Drawing.Point(13, 357)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(763, 340)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Stage Storage Volume Table"
        '
        'CommandButtonOpen
        '
        Me.CommandButtonOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommandButtonOpen.Location = New System.Drawing.Point(304, 311)
        Me.CommandButtonOpen.Name = "CommandButtonOpen"
        Me.CommandButtonOpen.Size = New System.Drawing.Size(108, 22)
        Me.CommandButtonOpen.TabIndex = 4
        Me.CommandButtonOpen.Text = "Load Table"
        Me.CommandButtonOpen.UseVisualStyleBackColor = True
        '
        'CommandButtonSave
        '
        Me.CommandButtonSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommandButtonSave.Location = New System.Drawing.Point(418, 311)
        Me.CommandButtonSave.Name = "CommandButtonSave"
        Me.CommandButtonSave.Size = New System.Drawing.Size(108, 22)
        Me.CommandButtonSave.TabIndex = 3
        Me.CommandButtonSave.Text = "Save Table"
        Me.CommandButtonSave.UseVisualStyleBackColor = True
        '
        'BNReport
        '
        Me.BNReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BNReport.Location = New System.Drawing.Point(532, 311)
        Me.BNReport.Name = "BNReport"
        Me.BNReport.Size = New System.Drawing.Size(108, 22)
        Me.BNReport.TabIndex = 2
        Me.BNReport.Text = "Create Report"
        Me.BNReport.UseVisualStyleBackColor = True
        '
        'CommandButtonTable
        '
        Me.CommandButtonTable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommandButtonTable.Location = New System.Drawing.Point(643, 311)
        Me.CommandButtonTable.Name = "CommandButtonTable"
        Me.CommandButtonTable.Size = New System.Drawing.Size(108, 22)
        Me.CommandButtonTable.TabIndex = 1
        Me.CommandButtonTable.Text = "Insert"
        Me.CommandButtonTable.UseVisualStyleBackColor = True
        '
        'LVSSTable
        '
        Me.LVSSTable.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LVSSTable.Location = New System.Drawing.Point(6, 20)
        Me.LVSSTable.MultiSelect = False
        Me.LVSSTable.Name = "LVSSTable"
        Me.LVSSTable.Size = New System.Drawing.Size(744, 285)
        Me.LVSSTable.TabIndex = 0
        Me.LVSSTable.UseCompatibleStateImageBehavior = False
        '
        'BNHelp
        '
        Me.BNHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BNHelp.Location = New System.Drawing.Point(646, 703)
        Me.BNHelp.Name = "BNHelp"
        Me.BNHelp.Size = New System.Drawing.Size(130, 23)
        Me.BNHelp.TabIndex = 3
        Me.BNHelp.Text = "Help"
        Me.BNHelp.UseVisualStyleBackColor = True
        '
        'BNCancel
        '
        Me.BNCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BNCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BNCancel.Location = New System.Drawing.Point(510, 703)
        Me.BNCancel.Name = "BNCancel"
        Me.BNCancel.Size = New System.Drawing.Size(130, 23)
        Me.BNCancel.TabIndex = 4
        Me.BNCancel.Text = "Cancel"
        Me.BNCancel.UseVisualStyleBackColor = True
        '
        'BNOpenExpFile
        '
        Me.BNOpenExpFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BNOpenExpFile.Location = New System.Drawing.Point(374, 703)
        Me.BNOpenExpFile.Name = "BNOpenExpFile"
        Me.BNOpenExpFile.Size = New System.Drawing.Size(130, 23)
        Me.BNOpenExpFile.TabIndex = 5
        Me.BNOpenExpFile.Text = "Open Export Folder"
        Me.BNOpenExpFile.UseVisualStyleBackColor = True
        '
        'AeccStagedStorage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BNCancel
        Me.ClientSize = New System.Drawing.Size(788, 735)
        Me.Controls.Add(Me.BNOpenExpFile)
        Me.Controls.Add(Me.BNCancel)
        Me.Controls.Add(Me.BNHelp)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MinimumSize = New System.Drawing.Size(503, 582)
        Me.Name = "AeccStagedStorage"
        Me.ShowIcon = False
        Me.Text = "Stage Storage"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxProj As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxDesc As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Protected Friend WithEvents OptionButtonAvg As System.Windows.Forms.RadioButton
    Protected Friend WithEvents OptionButtonBoth As System.Windows.Forms.RadioButton
    Protected Friend WithEvents OptionButtonConic As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RBManual As System.Windows.Forms.RadioButton
    Friend WithEvents RBEntities As System.Windows.Forms.RadioButton
    Friend WithEvents BNDefineBasin As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents LVSSTable As System.Windows.Forms.ListView
    Friend WithEvents CommandButtonOpen As System.Windows.Forms.Button
    Friend WithEvents CommandButtonSave As System.Windows.Forms.Button
    Friend WithEvents BNReport As System.Windows.Forms.Button
    Friend WithEvents CommandButtonTable As System.Windows.Forms.Button
    Friend WithEvents BNHelp As System.Windows.Forms.Button
    Friend WithEvents BNCancel As System.Windows.Forms.Button
    Friend WithEvents BNOpenExpFile As System.Windows.Forms.Button

End Class
