<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgPTravParam
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgPTravParam))
        Me.butLoadTemplate = New System.Windows.Forms.Button()
        Me.dgvParam = New System.Windows.Forms.DataGridView()
        Me.colLayoutName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPtLayoutHeight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPtLayoutWidth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPtLayoutScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPTLayoutLM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPTLayoutRM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPTLayoutTM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPTLayoutBM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butSaveParam = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.colPTLayoutRemove = New System.Windows.Forms.DataGridViewImageColumn()
        CType(Me.dgvParam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butLoadTemplate
        '
        Me.butLoadTemplate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butLoadTemplate.Location = New System.Drawing.Point(566, 498)
        Me.butLoadTemplate.Name = "butLoadTemplate"
        Me.butLoadTemplate.Size = New System.Drawing.Size(128, 23)
        Me.butLoadTemplate.TabIndex = 25
        Me.butLoadTemplate.Text = "Charger Configuration"
        Me.butLoadTemplate.UseVisualStyleBackColor = True
        '
        'dgvParam
        '
        Me.dgvParam.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvParam.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvParam.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colLayoutName, Me.colPtLayoutHeight, Me.colPtLayoutWidth, Me.colPtLayoutScale, Me.colPTLayoutLM, Me.colPTLayoutRM, Me.colPTLayoutTM, Me.colPTLayoutBM, Me.colPTLayoutRemove})
        Me.dgvParam.Location = New System.Drawing.Point(12, 12)
        Me.dgvParam.Name = "dgvParam"
        Me.dgvParam.Size = New System.Drawing.Size(752, 236)
        Me.dgvParam.TabIndex = 26
        '
        'colLayoutName
        '
        Me.colLayoutName.HeaderText = "Nom"
        Me.colLayoutName.Name = "colLayoutName"
        '
        'colPtLayoutHeight
        '
        Me.colPtLayoutHeight.HeaderText = "Hauteur"
        Me.colPtLayoutHeight.Name = "colPtLayoutHeight"
        Me.colPtLayoutHeight.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colPtLayoutHeight.Width = 80
        '
        'colPtLayoutWidth
        '
        Me.colPtLayoutWidth.HeaderText = "largeur"
        Me.colPtLayoutWidth.Name = "colPtLayoutWidth"
        Me.colPtLayoutWidth.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colPtLayoutWidth.Width = 80
        '
        'colPtLayoutScale
        '
        Me.colPtLayoutScale.HeaderText = "Echelle"
        Me.colPtLayoutScale.Name = "colPtLayoutScale"
        Me.colPtLayoutScale.Width = 80
        '
        'colPTLayoutLM
        '
        Me.colPTLayoutLM.HeaderText = "Marge Gauche"
        Me.colPTLayoutLM.Name = "colPTLayoutLM"
        Me.colPTLayoutLM.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colPTLayoutLM.Width = 85
        '
        'colPTLayoutRM
        '
        Me.colPTLayoutRM.HeaderText = "Marge Droite"
        Me.colPTLayoutRM.Name = "colPTLayoutRM"
        Me.colPTLayoutRM.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colPTLayoutRM.Width = 80
        '
        'colPTLayoutTM
        '
        Me.colPTLayoutTM.HeaderText = "Marge Haute"
        Me.colPTLayoutTM.Name = "colPTLayoutTM"
        Me.colPTLayoutTM.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colPTLayoutTM.Width = 80
        '
        'colPTLayoutBM
        '
        Me.colPTLayoutBM.HeaderText = "Marge Basse"
        Me.colPTLayoutBM.Name = "colPTLayoutBM"
        Me.colPTLayoutBM.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colPTLayoutBM.Width = 80
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butOK.Location = New System.Drawing.Point(700, 527)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(64, 23)
        Me.butOK.TabIndex = 27
        Me.butOK.Text = "O&K"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(700, 498)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(64, 23)
        Me.butCancel.TabIndex = 28
        Me.butCancel.Text = "Ann&uler"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butSaveParam
        '
        Me.butSaveParam.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butSaveParam.Location = New System.Drawing.Point(566, 527)
        Me.butSaveParam.Name = "butSaveParam"
        Me.butSaveParam.Size = New System.Drawing.Size(128, 23)
        Me.butSaveParam.TabIndex = 29
        Me.butSaveParam.Text = "Sauver configuration"
        Me.butSaveParam.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(566, 254)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(198, 241)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.HeaderText = "X"
        Me.DataGridViewImageColumn1.Image = My.Resources.Resources.Delete
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.Width = 30
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Image = My.Resources.Resources.PTrav_Paramètre
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(12, 254)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(547, 296)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 30
        Me.PictureBox1.TabStop = False
        '
        'colPTLayoutRemove
        '
        Me.colPTLayoutRemove.HeaderText = "X"
        Me.colPTLayoutRemove.Image = My.Resources.Resources.Delete
        Me.colPTLayoutRemove.Name = "colPTLayoutRemove"
        Me.colPTLayoutRemove.Width = 30
        '
        'dlgPTravParam
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(776, 562)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.butSaveParam)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.dgvParam)
        Me.Controls.Add(Me.butLoadTemplate)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgPTravParam"
        Me.ShowInTaskbar = False
        Me.Text = "Cahier de profil en travers - Paramétrage"
        CType(Me.dgvParam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butLoadTemplate As System.Windows.Forms.Button
    Friend WithEvents dgvParam As System.Windows.Forms.DataGridView
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents colLayoutName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPtLayoutHeight As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPtLayoutWidth As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPtLayoutScale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPTLayoutLM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPTLayoutRM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPTLayoutTM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPTLayoutBM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPTLayoutRemove As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents butSaveParam As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents DataGridViewImageColumn1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Label1 As Label
End Class
