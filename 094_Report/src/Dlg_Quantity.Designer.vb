<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dlg_Quantity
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Dlg_Quantity))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbxCorridor = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbxAlignment = New System.Windows.Forms.ComboBox()
        Me.DataGridView = New System.Windows.Forms.DataGridView()
        Me.colMaterial = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCorridorCode = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Type = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colUnits = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPrice = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbxReportName = New System.Windows.Forms.TextBox()
        Me.butReportName = New System.Windows.Forms.Button()
        Me.pbrRapport = New System.Windows.Forms.ProgressBar()
        Me.butCreate = New System.Windows.Forms.Button()
        Me.butQuit = New System.Windows.Forms.Button()
        Me.GroupBox_Create = New System.Windows.Forms.GroupBox()
        Me.cbxSurface = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.butEnregParam = New System.Windows.Forms.Button()
        Me.butLoadParam = New System.Windows.Forms.Button()
        CType(Me.DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_Create.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Projet 3D :"
        '
        'cbxCorridor
        '
        Me.cbxCorridor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCorridor.FormattingEnabled = True
        Me.cbxCorridor.Location = New System.Drawing.Point(75, 6)
        Me.cbxCorridor.Name = "cbxCorridor"
        Me.cbxCorridor.Size = New System.Drawing.Size(181, 21)
        Me.cbxCorridor.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(262, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Axe en plan :"
        '
        'cbxAlignment
        '
        Me.cbxAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxAlignment.FormattingEnabled = True
        Me.cbxAlignment.Location = New System.Drawing.Point(337, 6)
        Me.cbxAlignment.Name = "cbxAlignment"
        Me.cbxAlignment.Size = New System.Drawing.Size(120, 21)
        Me.cbxAlignment.TabIndex = 3
        '
        'DataGridView
        '
        Me.DataGridView.AllowUserToOrderColumns = True
        Me.DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colMaterial, Me.colCorridorCode, Me.Type, Me.colUnits, Me.colPrice})
        Me.DataGridView.Location = New System.Drawing.Point(15, 33)
        Me.DataGridView.Name = "DataGridView"
        Me.DataGridView.Size = New System.Drawing.Size(650, 336)
        Me.DataGridView.TabIndex = 4
        '
        'colMaterial
        '
        Me.colMaterial.HeaderText = "Matériau"
        Me.colMaterial.Name = "colMaterial"
        Me.colMaterial.Width = 150
        '
        'colCorridorCode
        '
        Me.colCorridorCode.HeaderText = "Quantité mesurée"
        Me.colCorridorCode.MaxDropDownItems = 30
        Me.colCorridorCode.Name = "colCorridorCode"
        Me.colCorridorCode.Width = 220
        '
        'Type
        '
        Me.Type.HeaderText = "Quantité comptée"
        Me.Type.Name = "Type"
        '
        'colUnits
        '
        Me.colUnits.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.NullValue = Nothing
        Me.colUnits.DefaultCellStyle = DataGridViewCellStyle1
        Me.colUnits.HeaderText = "Unités"
        Me.colUnits.Name = "colUnits"
        Me.colUnits.Width = 62
        '
        'colPrice
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "C2"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.colPrice.DefaultCellStyle = DataGridViewCellStyle2
        Me.colPrice.HeaderText = "Prix"
        Me.colPrice.Name = "colPrice"
        Me.colPrice.Width = 60
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 384)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Fichier listing :"
        '
        'tbxReportName
        '
        Me.tbxReportName.Location = New System.Drawing.Point(91, 381)
        Me.tbxReportName.Name = "tbxReportName"
        Me.tbxReportName.Size = New System.Drawing.Size(544, 20)
        Me.tbxReportName.TabIndex = 6
        '
        'butReportName
        '
        Me.butReportName.Image = My.Resources.Resources.FileSelectionBmp
        Me.butReportName.Location = New System.Drawing.Point(641, 378)
        Me.butReportName.Name = "butReportName"
        Me.butReportName.Size = New System.Drawing.Size(24, 23)
        Me.butReportName.TabIndex = 7
        Me.butReportName.UseVisualStyleBackColor = True
        '
        'pbrRapport
        '
        Me.pbrRapport.Location = New System.Drawing.Point(5, 12)
        Me.pbrRapport.Name = "pbrRapport"
        Me.pbrRapport.Size = New System.Drawing.Size(185, 12)
        Me.pbrRapport.TabIndex = 8
        '
        'butCreate
        '
        Me.butCreate.Location = New System.Drawing.Point(522, 407)
        Me.butCreate.Name = "butCreate"
        Me.butCreate.Size = New System.Drawing.Size(75, 23)
        Me.butCreate.TabIndex = 9
        Me.butCreate.Text = "Créer listing"
        Me.butCreate.UseVisualStyleBackColor = True
        '
        'butQuit
        '
        Me.butQuit.Location = New System.Drawing.Point(603, 407)
        Me.butQuit.Name = "butQuit"
        Me.butQuit.Size = New System.Drawing.Size(62, 23)
        Me.butQuit.TabIndex = 10
        Me.butQuit.Text = "Quitter"
        Me.butQuit.UseVisualStyleBackColor = True
        '
        'GroupBox_Create
        '
        Me.GroupBox_Create.Controls.Add(Me.pbrRapport)
        Me.GroupBox_Create.Location = New System.Drawing.Point(318, 402)
        Me.GroupBox_Create.Name = "GroupBox_Create"
        Me.GroupBox_Create.Size = New System.Drawing.Size(195, 28)
        Me.GroupBox_Create.TabIndex = 11
        Me.GroupBox_Create.TabStop = False
        Me.GroupBox_Create.Text = "Création du rapport"
        '
        'cbxSurface
        '
        Me.cbxSurface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSurface.FormattingEnabled = True
        Me.cbxSurface.Location = New System.Drawing.Point(537, 6)
        Me.cbxSurface.Name = "cbxSurface"
        Me.cbxSurface.Size = New System.Drawing.Size(128, 21)
        Me.cbxSurface.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(463, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Surface TN :"
        '
        'butEnregParam
        '
        Me.butEnregParam.Location = New System.Drawing.Point(15, 407)
        Me.butEnregParam.Name = "butEnregParam"
        Me.butEnregParam.Size = New System.Drawing.Size(120, 23)
        Me.butEnregParam.TabIndex = 14
        Me.butEnregParam.Text = "Sauver configuration"
        Me.butEnregParam.UseVisualStyleBackColor = True
        '
        'butLoadParam
        '
        Me.butLoadParam.Location = New System.Drawing.Point(141, 407)
        Me.butLoadParam.Name = "butLoadParam"
        Me.butLoadParam.Size = New System.Drawing.Size(120, 23)
        Me.butLoadParam.TabIndex = 15
        Me.butLoadParam.Text = "Charger configuration"
        Me.butLoadParam.UseVisualStyleBackColor = True
        '
        'Dlg_Quantity
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(677, 441)
        Me.Controls.Add(Me.butLoadParam)
        Me.Controls.Add(Me.butEnregParam)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cbxSurface)
        Me.Controls.Add(Me.GroupBox_Create)
        Me.Controls.Add(Me.butQuit)
        Me.Controls.Add(Me.butCreate)
        Me.Controls.Add(Me.butReportName)
        Me.Controls.Add(Me.tbxReportName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.DataGridView)
        Me.Controls.Add(Me.cbxAlignment)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbxCorridor)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Dlg_Quantity"
        Me.ShowInTaskbar = False
        Me.Text = "Quantitatif des matériaux"
        CType(Me.DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_Create.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxCorridor As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbxAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbxReportName As System.Windows.Forms.TextBox
    Friend WithEvents butReportName As System.Windows.Forms.Button
    Friend WithEvents pbrRapport As System.Windows.Forms.ProgressBar
    Friend WithEvents butCreate As System.Windows.Forms.Button
    Friend WithEvents butQuit As System.Windows.Forms.Button
    Friend WithEvents GroupBox_Create As System.Windows.Forms.GroupBox
    Friend WithEvents cbxSurface As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents butEnregParam As System.Windows.Forms.Button
    Friend WithEvents butLoadParam As System.Windows.Forms.Button
    Friend WithEvents colMaterial As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCorridorCode As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Type As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colUnits As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPrice As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
