<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dlg_InfoAxe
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Dlg_InfoAxe))
        Me.butCreate = New System.Windows.Forms.Button
        Me.butQuit = New System.Windows.Forms.Button
        Me.GroupBox_Create = New System.Windows.Forms.GroupBox
        Me.pbrRapport = New System.Windows.Forms.ProgressBar
        Me.butReportName = New System.Windows.Forms.Button
        Me.tbxReportName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.gbxInfo = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.gbxListeAxes = New System.Windows.Forms.GroupBox
        Me.ListView = New System.Windows.Forms.ListView
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.EndStaEdit = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.StartStaEdit = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox_Create.SuspendLayout()
        Me.gbxInfo.SuspendLayout()
        Me.gbxListeAxes.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'butCreate
        '
        Me.butCreate.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butCreate.Location = New System.Drawing.Point(441, 339)
        Me.butCreate.Name = "butCreate"
        Me.butCreate.Size = New System.Drawing.Size(85, 23)
        Me.butCreate.TabIndex = 0
        Me.butCreate.Text = "Créer listing"
        '
        'butQuit
        '
        Me.butQuit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butQuit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butQuit.Location = New System.Drawing.Point(532, 339)
        Me.butQuit.Name = "butQuit"
        Me.butQuit.Size = New System.Drawing.Size(85, 23)
        Me.butQuit.TabIndex = 1
        Me.butQuit.Text = "Quitter"
        '
        'GroupBox_Create
        '
        Me.GroupBox_Create.Controls.Add(Me.pbrRapport)
        Me.GroupBox_Create.Location = New System.Drawing.Point(12, 328)
        Me.GroupBox_Create.Name = "GroupBox_Create"
        Me.GroupBox_Create.Size = New System.Drawing.Size(315, 36)
        Me.GroupBox_Create.TabIndex = 15
        Me.GroupBox_Create.TabStop = False
        Me.GroupBox_Create.Text = "Création du rapport"
        '
        'pbrRapport
        '
        Me.pbrRapport.Location = New System.Drawing.Point(7, 15)
        Me.pbrRapport.Name = "pbrRapport"
        Me.pbrRapport.Size = New System.Drawing.Size(297, 12)
        Me.pbrRapport.TabIndex = 8
        '
        'butReportName
        '
        Me.butReportName.Image = My.Resources.Resources.FileSelectionBmp
        Me.butReportName.Location = New System.Drawing.Point(579, 289)
        Me.butReportName.Name = "butReportName"
        Me.butReportName.Size = New System.Drawing.Size(24, 23)
        Me.butReportName.TabIndex = 14
        Me.butReportName.UseVisualStyleBackColor = True
        '
        'tbxReportName
        '
        Me.tbxReportName.Location = New System.Drawing.Point(100, 291)
        Me.tbxReportName.Name = "tbxReportName"
        Me.tbxReportName.Size = New System.Drawing.Size(466, 20)
        Me.tbxReportName.TabIndex = 13
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Fichier listing :"
        '
        'gbxInfo
        '
        Me.gbxInfo.Controls.Add(Me.Label1)
        Me.gbxInfo.Location = New System.Drawing.Point(12, 12)
        Me.gbxInfo.Name = "gbxInfo"
        Me.gbxInfo.Size = New System.Drawing.Size(605, 61)
        Me.gbxInfo.TabIndex = 16
        Me.gbxInfo.TabStop = False
        Me.gbxInfo.Text = "Listing de l'axe en plan"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(189, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Listing de la géométrie de l'axe en plan"
        '
        'gbxListeAxes
        '
        Me.gbxListeAxes.Controls.Add(Me.ListView)
        Me.gbxListeAxes.Location = New System.Drawing.Point(12, 79)
        Me.gbxListeAxes.Name = "gbxListeAxes"
        Me.gbxListeAxes.Size = New System.Drawing.Size(605, 157)
        Me.gbxListeAxes.TabIndex = 17
        Me.gbxListeAxes.TabStop = False
        Me.gbxListeAxes.Text = "Liste des axes en plan"
        '
        'ListView
        '
        Me.ListView.Location = New System.Drawing.Point(9, 19)
        Me.ListView.Name = "ListView"
        Me.ListView.Size = New System.Drawing.Size(582, 121)
        Me.ListView.TabIndex = 0
        Me.ListView.UseCompatibleStateImageBehavior = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.EndStaEdit)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.StartStaEdit)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 242)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(606, 80)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Paramètres du listing"
        '
        'EndStaEdit
        '
        Me.EndStaEdit.Location = New System.Drawing.Point(321, 22)
        Me.EndStaEdit.Name = "EndStaEdit"
        Me.EndStaEdit.Size = New System.Drawing.Size(100, 20)
        Me.EndStaEdit.TabIndex = 15
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(231, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Abscisse de fin :"
        '
        'StartStaEdit
        '
        Me.StartStaEdit.Location = New System.Drawing.Point(115, 22)
        Me.StartStaEdit.Name = "StartStaEdit"
        Me.StartStaEdit.Size = New System.Drawing.Size(100, 20)
        Me.StartStaEdit.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Abscisse de départ :"
        '
        'Dlg_InfoAxe
        '
        Me.AcceptButton = Me.butCreate
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.butQuit
        Me.ClientSize = New System.Drawing.Size(631, 375)
        Me.Controls.Add(Me.gbxListeAxes)
        Me.Controls.Add(Me.gbxInfo)
        Me.Controls.Add(Me.GroupBox_Create)
        Me.Controls.Add(Me.butReportName)
        Me.Controls.Add(Me.tbxReportName)
        Me.Controls.Add(Me.butQuit)
        Me.Controls.Add(Me.butCreate)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Dlg_InfoAxe"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Générateur de rapport - Géométrie de l'axe en plan"
        Me.GroupBox_Create.ResumeLayout(False)
        Me.gbxInfo.ResumeLayout(False)
        Me.gbxInfo.PerformLayout()
        Me.gbxListeAxes.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butCreate As System.Windows.Forms.Button
    Friend WithEvents butQuit As System.Windows.Forms.Button
    Friend WithEvents GroupBox_Create As System.Windows.Forms.GroupBox
    Friend WithEvents pbrRapport As System.Windows.Forms.ProgressBar
    Friend WithEvents butReportName As System.Windows.Forms.Button
    Friend WithEvents tbxReportName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents gbxInfo As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gbxListeAxes As System.Windows.Forms.GroupBox
    Friend WithEvents ListView As System.Windows.Forms.ListView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents EndStaEdit As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents StartStaEdit As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
