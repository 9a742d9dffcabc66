<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UI_BreakingCheck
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UI_BreakingCheck))
        Me.Group_ReportDesc = New System.Windows.Forms.GroupBox
        Me.Label_ReportDesc = New System.Windows.Forms.Label
        Me.Group_Settings = New System.Windows.Forms.GroupBox
        Me.Button_Save = New System.Windows.Forms.Button
        Me.TextBox_SaveReport = New System.Windows.Forms.TextBox
        Me.Label_SaveTo = New System.Windows.Forms.Label
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.Label_MaxLength = New System.Windows.Forms.Label
        Me.Label_MinElev = New System.Windows.Forms.Label
        Me.Label_MaxDeltaZ = New System.Windows.Forms.Label
        Me.Label_MaxElev = New System.Windows.Forms.Label
        Me.numericMaxLength = New System.Windows.Forms.NumericUpDown
        Me.numericMinElev = New System.Windows.Forms.NumericUpDown
        Me.numericDeltaZ = New System.Windows.Forms.NumericUpDown
        Me.numericMaxElev = New System.Windows.Forms.NumericUpDown
        Me.ReportToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ErrorProvider_Settings = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Group_CheckList = New BreakingReports.BreakingCheckList
        Me.GroupBox_Progress = New System.Windows.Forms.GroupBox
        Me.ProgressBar_Creating = New System.Windows.Forms.ProgressBar
        Me.Button_CreateReport = New System.Windows.Forms.Button
        Me.Button_Help = New System.Windows.Forms.Button
        Me.Button_Done = New System.Windows.Forms.Button
        Me.Group_ReportDesc.SuspendLayout()
        Me.Group_Settings.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.numericMaxLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numericMinElev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numericDeltaZ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numericMaxElev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider_Settings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_Progress.SuspendLayout()
        Me.SuspendLayout()
        '
        'Group_ReportDesc
        '
        resources.ApplyResources(Me.Group_ReportDesc, "Group_ReportDesc")
        Me.Group_ReportDesc.Controls.Add(Me.Label_ReportDesc)
        Me.Group_ReportDesc.Name = "Group_ReportDesc"
        Me.Group_ReportDesc.TabStop = False
        '
        'Label_ReportDesc
        '
        resources.ApplyResources(Me.Label_ReportDesc, "Label_ReportDesc")
        Me.Label_ReportDesc.Name = "Label_ReportDesc"
        '
        'Group_Settings
        '
        resources.ApplyResources(Me.Group_Settings, "Group_Settings")
        Me.Group_Settings.Controls.Add(Me.Button_Save)
        Me.Group_Settings.Controls.Add(Me.TextBox_SaveReport)
        Me.Group_Settings.Controls.Add(Me.Label_SaveTo)
        Me.Group_Settings.Controls.Add(Me.TableLayoutPanel2)
        Me.Group_Settings.Name = "Group_Settings"
        Me.Group_Settings.TabStop = False
        '
        'Button_Save
        '
        resources.ApplyResources(Me.Button_Save, "Button_Save")
        Me.Button_Save.Name = "Button_Save"
        Me.Button_Save.UseVisualStyleBackColor = True
        '
        'TextBox_SaveReport
        '
        resources.ApplyResources(Me.TextBox_SaveReport, "TextBox_SaveReport")
        Me.TextBox_SaveReport.Name = "TextBox_SaveReport"
        '
        'Label_SaveTo
        '
        resources.ApplyResources(Me.Label_SaveTo, "Label_SaveTo")
        Me.Label_SaveTo.Name = "Label_SaveTo"
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.Label_MaxLength, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label_MinElev, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label_MaxDeltaZ, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.Label_MaxElev, 2, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.numericMaxLength, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.numericMinElev, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.numericDeltaZ, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.numericMaxElev, 2, 4)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        'Label_MaxLength
        '
        resources.ApplyResources(Me.Label_MaxLength, "Label_MaxLength")
        Me.Label_MaxLength.Name = "Label_MaxLength"
        '
        'Label_MinElev
        '
        resources.ApplyResources(Me.Label_MinElev, "Label_MinElev")
        Me.Label_MinElev.Name = "Label_MinElev"
        '
        'Label_MaxDeltaZ
        '
        resources.ApplyResources(Me.Label_MaxDeltaZ, "Label_MaxDeltaZ")
        Me.Label_MaxDeltaZ.Name = "Label_MaxDeltaZ"
        '
        'Label_MaxElev
        '
        resources.ApplyResources(Me.Label_MaxElev, "Label_MaxElev")
        Me.Label_MaxElev.Name = "Label_MaxElev"
        '
        'numericMaxLength
        '
        resources.ApplyResources(Me.numericMaxLength, "numericMaxLength")
        Me.numericMaxLength.Name = "numericMaxLength"
        '
        'numericMinElev
        '
        resources.ApplyResources(Me.numericMinElev, "numericMinElev")
        Me.numericMinElev.Name = "numericMinElev"
        '
        'numericDeltaZ
        '
        resources.ApplyResources(Me.numericDeltaZ, "numericDeltaZ")
        Me.numericDeltaZ.Name = "numericDeltaZ"
        '
        'numericMaxElev
        '
        resources.ApplyResources(Me.numericMaxElev, "numericMaxElev")
        Me.numericMaxElev.Name = "numericMaxElev"
        '
        'ErrorProvider_Settings
        '
        Me.ErrorProvider_Settings.ContainerControl = Me
        '
        'Group_CheckList
        '
        resources.ApplyResources(Me.Group_CheckList, "Group_CheckList")
        Me.Group_CheckList.Name = "Group_CheckList"
        '
        'GroupBox_Progress
        '
        resources.ApplyResources(Me.GroupBox_Progress, "GroupBox_Progress")
        Me.GroupBox_Progress.Controls.Add(Me.ProgressBar_Creating)
        Me.GroupBox_Progress.Name = "GroupBox_Progress"
        Me.GroupBox_Progress.TabStop = False
        '
        'ProgressBar_Creating
        '
        resources.ApplyResources(Me.ProgressBar_Creating, "ProgressBar_Creating")
        Me.ProgressBar_Creating.Name = "ProgressBar_Creating"
        Me.ProgressBar_Creating.Step = 1
        '
        'Button_CreateReport
        '
        resources.ApplyResources(Me.Button_CreateReport, "Button_CreateReport")
        Me.Button_CreateReport.Name = "Button_CreateReport"
        Me.Button_CreateReport.UseVisualStyleBackColor = True
        '
        'Button_Help
        '
        resources.ApplyResources(Me.Button_Help, "Button_Help")
        Me.Button_Help.Name = "Button_Help"
        Me.Button_Help.UseVisualStyleBackColor = True
        '
        'Button_Done
        '
        resources.ApplyResources(Me.Button_Done, "Button_Done")
        Me.Button_Done.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Done.Name = "Button_Done"
        Me.Button_Done.UseVisualStyleBackColor = True
        '
        'UI_BreakingCheck
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button_Done
        Me.Controls.Add(Me.Button_CreateReport)
        Me.Controls.Add(Me.Button_Help)
        Me.Controls.Add(Me.Button_Done)
        Me.Controls.Add(Me.GroupBox_Progress)
        Me.Controls.Add(Me.Group_Settings)
        Me.Controls.Add(Me.Group_CheckList)
        Me.Controls.Add(Me.Group_ReportDesc)
        Me.MinimizeBox = False
        Me.Name = "UI_BreakingCheck"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Group_ReportDesc.ResumeLayout(False)
        Me.Group_Settings.ResumeLayout(False)
        Me.Group_Settings.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.numericMaxLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numericMinElev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numericDeltaZ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numericMaxElev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider_Settings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_Progress.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Group_ReportDesc As System.Windows.Forms.GroupBox
    Friend WithEvents Group_CheckList As BreakingCheckList
    Friend WithEvents Group_Settings As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label_MaxLength As System.Windows.Forms.Label
    Friend WithEvents Label_MinElev As System.Windows.Forms.Label
    Friend WithEvents Label_MaxDeltaZ As System.Windows.Forms.Label
    Friend WithEvents Label_MaxElev As System.Windows.Forms.Label
    Friend WithEvents ReportToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ErrorProvider_Settings As System.Windows.Forms.ErrorProvider
    Friend WithEvents numericMaxLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents numericMinElev As System.Windows.Forms.NumericUpDown
    Friend WithEvents numericDeltaZ As System.Windows.Forms.NumericUpDown
    Friend WithEvents numericMaxElev As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button_Save As System.Windows.Forms.Button
    Friend WithEvents TextBox_SaveReport As TextBox
    Friend WithEvents Label_SaveTo As Label
    Friend WithEvents GroupBox_Progress As System.Windows.Forms.GroupBox
    Friend WithEvents ProgressBar_Creating As System.Windows.Forms.ProgressBar
    Friend WithEvents Button_CreateReport As System.Windows.Forms.Button
    Friend WithEvents Button_Help As System.Windows.Forms.Button
    Friend WithEvents Button_Done As System.Windows.Forms.Button
    Friend WithEvents Label_ReportDesc As Label
End Class
