<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BreakingCheckList
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BreakingCheckList))
        Me.Group_List = New System.Windows.Forms.GroupBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Radio_SurveyDB = New System.Windows.Forms.RadioButton
        Me.Radio_SurveyFig = New System.Windows.Forms.RadioButton
        Me.Radio_Surface = New System.Windows.Forms.RadioButton
        Me.ListView_CheckSource = New System.Windows.Forms.ListView
        Me.ToolTipCheckList = New System.Windows.Forms.ToolTip(Me.components)
        Me.Group_List.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Group_List
        '
        resources.ApplyResources(Me.Group_List, "Group_List")
        Me.Group_List.Controls.Add(Me.CheckBox1)
        Me.Group_List.Controls.Add(Me.TableLayoutPanel1)
        Me.Group_List.Controls.Add(Me.ListView_CheckSource)
        Me.Group_List.Name = "Group_List"
        Me.Group_List.TabStop = False
        '
        'CheckBox1
        '
        resources.ApplyResources(Me.CheckBox1, "CheckBox1")
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Radio_SurveyDB, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Radio_SurveyFig, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Radio_Surface, 2, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'Radio_SurveyDB
        '
        resources.ApplyResources(Me.Radio_SurveyDB, "Radio_SurveyDB")
        Me.Radio_SurveyDB.Name = "Radio_SurveyDB"
        Me.Radio_SurveyDB.TabStop = True
        Me.Radio_SurveyDB.UseVisualStyleBackColor = True
        '
        'Radio_SurveyFig
        '
        resources.ApplyResources(Me.Radio_SurveyFig, "Radio_SurveyFig")
        Me.Radio_SurveyFig.Name = "Radio_SurveyFig"
        Me.Radio_SurveyFig.TabStop = True
        Me.Radio_SurveyFig.UseVisualStyleBackColor = True
        '
        'Radio_Surface
        '
        resources.ApplyResources(Me.Radio_Surface, "Radio_Surface")
        Me.Radio_Surface.Name = "Radio_Surface"
        Me.Radio_Surface.TabStop = True
        Me.Radio_Surface.UseVisualStyleBackColor = True
        '
        'ListView_CheckSource
        '
        resources.ApplyResources(Me.ListView_CheckSource, "ListView_CheckSource")
        Me.ListView_CheckSource.Name = "ListView_CheckSource"
        Me.ListView_CheckSource.UseCompatibleStateImageBehavior = False
        '
        'BreakingCheckList
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Group_List)
        Me.Name = "BreakingCheckList"
        Me.Group_List.ResumeLayout(False)
        Me.Group_List.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Group_List As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ListView_CheckSource As System.Windows.Forms.ListView
    Friend WithEvents Radio_Surface As System.Windows.Forms.RadioButton
    Friend WithEvents Radio_SurveyFig As System.Windows.Forms.RadioButton
    Friend WithEvents Radio_SurveyDB As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTipCheckList As System.Windows.Forms.ToolTip
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox

End Class
