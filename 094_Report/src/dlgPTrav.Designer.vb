<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgPTrav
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgPTrav))
        Me.butParam = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbxSampleGroup = New System.Windows.Forms.ComboBox()
        Me.GroupBox_Create = New System.Windows.Forms.GroupBox()
        Me.pbrRapport = New System.Windows.Forms.ProgressBar()
        Me.butQuit = New System.Windows.Forms.Button()
        Me.butCreate = New System.Windows.Forms.Button()
        Me.dgvSampleLine = New System.Windows.Forms.DataGridView()
        Me.colTabul = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTabulPK = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colWidth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cbxAlignment = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbxCorridor = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.butAnalyse = New System.Windows.Forms.Button()
        Me.GroupBox_Create.SuspendLayout()
        CType(Me.dgvSampleLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butParam
        '
        Me.butParam.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butParam.Location = New System.Drawing.Point(12, 433)
        Me.butParam.Name = "butParam"
        Me.butParam.Size = New System.Drawing.Size(79, 23)
        Me.butParam.TabIndex = 29
        Me.butParam.Text = "Paramètres"
        Me.butParam.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(468, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(97, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Groupe tabulation :"
        '
        'cbxSampleGroup
        '
        Me.cbxSampleGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxSampleGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSampleGroup.FormattingEnabled = True
        Me.cbxSampleGroup.Location = New System.Drawing.Point(571, 12)
        Me.cbxSampleGroup.Name = "cbxSampleGroup"
        Me.cbxSampleGroup.Size = New System.Drawing.Size(212, 21)
        Me.cbxSampleGroup.TabIndex = 27
        '
        'GroupBox_Create
        '
        Me.GroupBox_Create.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox_Create.Controls.Add(Me.pbrRapport)
        Me.GroupBox_Create.Location = New System.Drawing.Point(107, 428)
        Me.GroupBox_Create.Name = "GroupBox_Create"
        Me.GroupBox_Create.Size = New System.Drawing.Size(401, 28)
        Me.GroupBox_Create.TabIndex = 26
        Me.GroupBox_Create.TabStop = False
        Me.GroupBox_Create.Text = "Création du rapport"
        Me.GroupBox_Create.Visible = False
        '
        'pbrRapport
        '
        Me.pbrRapport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbrRapport.Location = New System.Drawing.Point(5, 14)
        Me.pbrRapport.Name = "pbrRapport"
        Me.pbrRapport.Size = New System.Drawing.Size(388, 10)
        Me.pbrRapport.TabIndex = 8
        '
        'butQuit
        '
        Me.butQuit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butQuit.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butQuit.Location = New System.Drawing.Point(721, 433)
        Me.butQuit.Name = "butQuit"
        Me.butQuit.Size = New System.Drawing.Size(62, 23)
        Me.butQuit.TabIndex = 25
        Me.butQuit.Text = "Quitter"
        Me.butQuit.UseVisualStyleBackColor = True
        '
        'butCreate
        '
        Me.butCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCreate.Location = New System.Drawing.Point(514, 433)
        Me.butCreate.Name = "butCreate"
        Me.butCreate.Size = New System.Drawing.Size(75, 23)
        Me.butCreate.TabIndex = 24
        Me.butCreate.Text = "Créer listing"
        Me.butCreate.UseVisualStyleBackColor = True
        Me.butCreate.Visible = False
        '
        'dgvSampleLine
        '
        Me.dgvSampleLine.AllowUserToAddRows = False
        Me.dgvSampleLine.AllowUserToDeleteRows = False
        Me.dgvSampleLine.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSampleLine.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSampleLine.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colTabul, Me.colTabulPK, Me.colWidth})
        Me.dgvSampleLine.EnableHeadersVisualStyles = False
        Me.dgvSampleLine.Location = New System.Drawing.Point(12, 39)
        Me.dgvSampleLine.Name = "dgvSampleLine"
        Me.dgvSampleLine.ReadOnly = True
        Me.dgvSampleLine.RowHeadersVisible = False
        Me.dgvSampleLine.Size = New System.Drawing.Size(771, 383)
        Me.dgvSampleLine.TabIndex = 20
        '
        'colTabul
        '
        Me.colTabul.HeaderText = "Tabulation"
        Me.colTabul.Name = "colTabul"
        Me.colTabul.ReadOnly = True
        Me.colTabul.Width = 150
        '
        'colTabulPK
        '
        Me.colTabulPK.HeaderText = "PK"
        Me.colTabulPK.Name = "colTabulPK"
        Me.colTabulPK.ReadOnly = True
        Me.colTabulPK.Width = 60
        '
        'colWidth
        '
        Me.colWidth.HeaderText = "Largeur"
        Me.colWidth.Name = "colWidth"
        Me.colWidth.ReadOnly = True
        Me.colWidth.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colWidth.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colWidth.Width = 60
        '
        'cbxAlignment
        '
        Me.cbxAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxAlignment.FormattingEnabled = True
        Me.cbxAlignment.Location = New System.Drawing.Point(334, 12)
        Me.cbxAlignment.Name = "cbxAlignment"
        Me.cbxAlignment.Size = New System.Drawing.Size(120, 21)
        Me.cbxAlignment.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(259, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Axe en plan :"
        '
        'cbxCorridor
        '
        Me.cbxCorridor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCorridor.FormattingEnabled = True
        Me.cbxCorridor.Location = New System.Drawing.Point(72, 12)
        Me.cbxCorridor.Name = "cbxCorridor"
        Me.cbxCorridor.Size = New System.Drawing.Size(181, 21)
        Me.cbxCorridor.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Projet 3D :"
        '
        'butAnalyse
        '
        Me.butAnalyse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butAnalyse.Location = New System.Drawing.Point(653, 433)
        Me.butAnalyse.Name = "butAnalyse"
        Me.butAnalyse.Size = New System.Drawing.Size(62, 23)
        Me.butAnalyse.TabIndex = 30
        Me.butAnalyse.Text = "Analyser"
        Me.butAnalyse.UseVisualStyleBackColor = True
        '
        'dlgPTrav
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(795, 470)
        Me.Controls.Add(Me.butAnalyse)
        Me.Controls.Add(Me.butParam)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cbxSampleGroup)
        Me.Controls.Add(Me.GroupBox_Create)
        Me.Controls.Add(Me.butQuit)
        Me.Controls.Add(Me.butCreate)
        Me.Controls.Add(Me.dgvSampleLine)
        Me.Controls.Add(Me.cbxAlignment)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbxCorridor)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(811, 508)
        Me.Name = "dlgPTrav"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cahier de profil en travers - Analyse des tabulations"
        Me.GroupBox_Create.ResumeLayout(False)
        CType(Me.dgvSampleLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butParam As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbxSampleGroup As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox_Create As System.Windows.Forms.GroupBox
    Friend WithEvents pbrRapport As System.Windows.Forms.ProgressBar
    Friend WithEvents butQuit As System.Windows.Forms.Button
    Friend WithEvents butCreate As System.Windows.Forms.Button
    Friend WithEvents dgvSampleLine As System.Windows.Forms.DataGridView
    Friend WithEvents cbxAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbxCorridor As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents colTabul As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTabulPK As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWidth As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents butAnalyse As System.Windows.Forms.Button
End Class
