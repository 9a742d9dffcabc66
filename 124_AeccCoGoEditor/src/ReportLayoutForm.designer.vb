<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportLayoutForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportLayoutForm))
        Me.buttonPreview = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.buttonDown = New System.Windows.Forms.Button()
        Me.buttonUp = New System.Windows.Forms.Button()
        Me.buttonRemove = New System.Windows.Forms.Button()
        Me.buttonAdd = New System.Windows.Forms.Button()
        Me.listUsed = New System.Windows.Forms.ListBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.listAvailable = New System.Windows.Forms.ListBox()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.buttonRowDown = New System.Windows.Forms.Button()
        Me.buttonRowUp = New System.Windows.Forms.Button()
        Me.dgColumns = New System.Windows.Forms.DataGridView()
        Me.cColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cDisplay = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ReportTitleText = New System.Windows.Forms.TextBox()
        Me.SectionTitleText = New System.Windows.Forms.TextBox()
        Me.SectionLabel = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.dgColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'buttonPreview
        '
        Me.buttonPreview.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.buttonPreview.Location = New System.Drawing.Point(307, 750)
        Me.buttonPreview.Margin = New System.Windows.Forms.Padding(4)
        Me.buttonPreview.Name = "buttonPreview"
        Me.buttonPreview.Size = New System.Drawing.Size(100, 28)
        Me.buttonPreview.TabIndex = 22
        Me.buttonPreview.Text = Global.AeccCoGoEditor.My.Resources.Resources.AECCTRT_STR_PREVIEW
        Me.buttonPreview.UseVisualStyleBackColor = True
        '
        'buttonCancel
        '
        Me.buttonCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.Location = New System.Drawing.Point(415, 750)
        Me.buttonCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(100, 28)
        Me.buttonCancel.TabIndex = 21
        Me.buttonCancel.Text = Global.AeccCoGoEditor.My.Resources.Resources.AECCTRT_STR_CANCEL
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'buttonOK
        '
        Me.buttonOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.buttonOK.Location = New System.Drawing.Point(199, 750)
        Me.buttonOK.Margin = New System.Windows.Forms.Padding(4)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(100, 28)
        Me.buttonOK.TabIndex = 20
        Me.buttonOK.Text = Global.AeccCoGoEditor.My.Resources.Resources.AECCTRT_STR_OK
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'buttonDown
        '
        Me.buttonDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonDown.Location = New System.Drawing.Point(692, 103)
        Me.buttonDown.Margin = New System.Windows.Forms.Padding(4)
        Me.buttonDown.Name = "buttonDown"
        Me.buttonDown.Size = New System.Drawing.Size(37, 28)
        Me.buttonDown.TabIndex = 19
        Me.buttonDown.UseVisualStyleBackColor = True
        '
        'buttonUp
        '
        Me.buttonUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonUp.Location = New System.Drawing.Point(692, 68)
        Me.buttonUp.Margin = New System.Windows.Forms.Padding(4)
        Me.buttonUp.Name = "buttonUp"
        Me.buttonUp.Size = New System.Drawing.Size(37, 28)
        Me.buttonUp.TabIndex = 18
        Me.buttonUp.UseVisualStyleBackColor = True
        '
        'buttonRemove
        '
        Me.buttonRemove.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.buttonRemove.Location = New System.Drawing.Point(273, 103)
        Me.buttonRemove.Margin = New System.Windows.Forms.Padding(4)
        Me.buttonRemove.Name = "buttonRemove"
        Me.buttonRemove.Size = New System.Drawing.Size(145, 28)
        Me.buttonRemove.TabIndex = 17
        Me.buttonRemove.Text = Global.AeccCoGoEditor.My.Resources.Resources.AECCTRT_STR_REMOVE & " <<"
        Me.buttonRemove.UseVisualStyleBackColor = True
        '
        'buttonAdd
        '
        Me.buttonAdd.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.buttonAdd.Location = New System.Drawing.Point(273, 68)
        Me.buttonAdd.Margin = New System.Windows.Forms.Padding(4)
        Me.buttonAdd.Name = "buttonAdd"
        Me.buttonAdd.Size = New System.Drawing.Size(145, 28)
        Me.buttonAdd.TabIndex = 16
        Me.buttonAdd.Text = Global.AeccCoGoEditor.My.Resources.Resources.AECCTRT_STR_ADD & " >>"
        Me.buttonAdd.UseVisualStyleBackColor = True
        '
        'listUsed
        '
        Me.listUsed.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.listUsed.ContextMenuStrip = Me.ContextMenuStrip1
        Me.listUsed.FormattingEnabled = True
        Me.listUsed.ItemHeight = 16
        Me.listUsed.Location = New System.Drawing.Point(423, 63)
        Me.listUsed.Margin = New System.Windows.Forms.Padding(4)
        Me.listUsed.Name = "listUsed"
        Me.listUsed.Size = New System.Drawing.Size(252, 116)
        Me.listUsed.TabIndex = 15
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(105, 28)
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(104, 24)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'listAvailable
        '
        Me.listAvailable.FormattingEnabled = True
        Me.listAvailable.ItemHeight = 16
        Me.listAvailable.Location = New System.Drawing.Point(16, 63)
        Me.listAvailable.Margin = New System.Windows.Forms.Padding(4)
        Me.listAvailable.Name = "listAvailable"
        Me.listAvailable.Size = New System.Drawing.Size(252, 116)
        Me.listAvailable.TabIndex = 14
        '
        'WebBrowser1
        '
        Me.WebBrowser1.AllowWebBrowserDrop = False
        Me.WebBrowser1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebBrowser1.Location = New System.Drawing.Point(16, 422)
        Me.WebBrowser1.Margin = New System.Windows.Forms.Padding(4)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(27, 25)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(713, 320)
        Me.WebBrowser1.TabIndex = 23
        '
        'buttonRowDown
        '
        Me.buttonRowDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonRowDown.Location = New System.Drawing.Point(692, 271)
        Me.buttonRowDown.Margin = New System.Windows.Forms.Padding(4)
        Me.buttonRowDown.Name = "buttonRowDown"
        Me.buttonRowDown.Size = New System.Drawing.Size(37, 28)
        Me.buttonRowDown.TabIndex = 28
        Me.buttonRowDown.UseVisualStyleBackColor = True
        '
        'buttonRowUp
        '
        Me.buttonRowUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonRowUp.Location = New System.Drawing.Point(692, 235)
        Me.buttonRowUp.Margin = New System.Windows.Forms.Padding(4)
        Me.buttonRowUp.Name = "buttonRowUp"
        Me.buttonRowUp.Size = New System.Drawing.Size(37, 28)
        Me.buttonRowUp.TabIndex = 27
        Me.buttonRowUp.UseVisualStyleBackColor = True
        '
        'dgColumns
        '
        Me.dgColumns.AllowUserToAddRows = False
        Me.dgColumns.AllowUserToDeleteRows = False
        Me.dgColumns.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgColumns.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgColumns.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.cColumn, Me.cName, Me.cDisplay})
        Me.dgColumns.Location = New System.Drawing.Point(16, 235)
        Me.dgColumns.Margin = New System.Windows.Forms.Padding(4)
        Me.dgColumns.Name = "dgColumns"
        Me.dgColumns.RowHeadersVisible = False
        Me.dgColumns.RowTemplate.Height = 24
        Me.dgColumns.Size = New System.Drawing.Size(660, 180)
        Me.dgColumns.TabIndex = 26
        '
        'cColumn
        '
        Me.cColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.cColumn.HeaderText = Global.AeccCoGoEditor.My.Resources.Resources.AECCTRT_STR_COLUMN_NAME
        Me.cColumn.Name = "cColumn"
        Me.cColumn.ReadOnly = True
        Me.cColumn.Width = 121
        '
        'cName
        '
        Me.cName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.cName.HeaderText = Global.AeccCoGoEditor.My.Resources.Resources.AECCTRT_STR_DISPLAY_NAME
        Me.cName.Name = "cName"
        '
        'cDisplay
        '
        Me.cDisplay.HeaderText = Global.AeccCoGoEditor.My.Resources.Resources.AECCTRT_STR_DISPLAY
        Me.cDisplay.Name = "cDisplay"
        Me.cDisplay.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.cDisplay.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 11)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 17)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = Global.AeccCoGoEditor.My.Resources.Resources.AECCTRT_STR_REPORT_TITLE
        '
        'ReportTitleText
        '
        Me.ReportTitleText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReportTitleText.Location = New System.Drawing.Point(16, 31)
        Me.ReportTitleText.Margin = New System.Windows.Forms.Padding(4)
        Me.ReportTitleText.Name = "ReportTitleText"
        Me.ReportTitleText.Size = New System.Drawing.Size(659, 22)
        Me.ReportTitleText.TabIndex = 30
        '
        'SectionTitleText
        '
        Me.SectionTitleText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SectionTitleText.Location = New System.Drawing.Point(16, 203)
        Me.SectionTitleText.Margin = New System.Windows.Forms.Padding(4)
        Me.SectionTitleText.Name = "SectionTitleText"
        Me.SectionTitleText.Size = New System.Drawing.Size(659, 22)
        Me.SectionTitleText.TabIndex = 32
        '
        'SectionLabel
        '
        Me.SectionLabel.AutoSize = True
        Me.SectionLabel.Location = New System.Drawing.Point(16, 183)
        Me.SectionLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.SectionLabel.Name = "SectionLabel"
        Me.SectionLabel.Size = New System.Drawing.Size(86, 17)
        Me.SectionLabel.TabIndex = 31
        Me.SectionLabel.Text = Global.AeccCoGoEditor.My.Resources.Resources.AECCTRT_STR_SECTION_TITLE
        '
        'ReportLayoutForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(744, 783)
        Me.Controls.Add(Me.SectionTitleText)
        Me.Controls.Add(Me.SectionLabel)
        Me.Controls.Add(Me.ReportTitleText)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgColumns)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.buttonRowDown)
        Me.Controls.Add(Me.buttonRowUp)
        Me.Controls.Add(Me.buttonPreview)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonDown)
        Me.Controls.Add(Me.buttonUp)
        Me.Controls.Add(Me.listAvailable)
        Me.Controls.Add(Me.buttonRemove)
        Me.Controls.Add(Me.listUsed)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonAdd)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(762, 828)
        Me.Name = "ReportLayoutForm"
        Me.Text = Global.AeccCoGoEditor.My.Resources.Resources.AECCTRT_STR_REPORT_SETTINGS
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.dgColumns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonPreview As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonDown As System.Windows.Forms.Button
    Friend WithEvents buttonUp As System.Windows.Forms.Button
    Friend WithEvents buttonRemove As System.Windows.Forms.Button
    Friend WithEvents buttonAdd As System.Windows.Forms.Button
    Friend WithEvents listUsed As System.Windows.Forms.ListBox
    Friend WithEvents listAvailable As System.Windows.Forms.ListBox
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents buttonRowDown As System.Windows.Forms.Button
    Friend WithEvents buttonRowUp As System.Windows.Forms.Button
    Friend WithEvents dgColumns As System.Windows.Forms.DataGridView
    Friend WithEvents cColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cDisplay As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ReportTitleText As System.Windows.Forms.TextBox
    Friend WithEvents SectionTitleText As System.Windows.Forms.TextBox
    Friend WithEvents SectionLabel As System.Windows.Forms.Label
End Class
