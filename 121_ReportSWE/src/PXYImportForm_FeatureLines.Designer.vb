<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PXYImportForm_FeatureLines
        Inherits System.Windows.Forms.Form

        'Form reemplaza a Dispose para limpiar la lista de componentes.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
            If Disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(Disposing)
        End Sub

        'Requerido por el Diseñador de Windows Forms
        Private components As System.ComponentModel.IContainer
        Public ToolTip1 As System.Windows.Forms.ToolTip
        Public WithEvents ButtonOK As System.Windows.Forms.Button
        Public WithEvents Label1 As System.Windows.Forms.Label
        Public WithEvents FileNameEdit As System.Windows.Forms.TextBox
        Public WithEvents ButtonCancel As System.Windows.Forms.Button
        'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
        'Se puede modificar usando el Diseñador de Windows Forms.  
        'No lo modifique con el editor de código.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
            Me.ButtonOK = New System.Windows.Forms.Button()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.FileNameEdit = New System.Windows.Forms.TextBox()
            Me.ButtonCancel = New System.Windows.Forms.Button()
            Me.FileSelectionButton = New System.Windows.Forms.Button()
            Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
            Me.SuspendLayout()
            '
            'ButtonOK
            '
            Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
            Me.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default
            Me.ButtonOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
            Me.ButtonOK.Location = New System.Drawing.Point(88, 56)
            Me.ButtonOK.Name = "ButtonOK"
            Me.ButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.ButtonOK.Size = New System.Drawing.Size(96, 32)
            Me.ButtonOK.TabIndex = 0
            Me.ButtonOK.Text = "OK"
            Me.ButtonOK.UseVisualStyleBackColor = False
            '
            'Label1
            '
            Me.Label1.BackColor = System.Drawing.SystemColors.Control
            Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
            Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Label1.Location = New System.Drawing.Point(-16, 20)
            Me.Label1.Name = "Label1"
            Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.Label1.Size = New System.Drawing.Size(96, 16)
            Me.Label1.TabIndex = 2
            Me.Label1.Text = "File Name:"
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
            '
            'FileNameEdit
            '
            Me.FileNameEdit.AcceptsReturn = True
            Me.FileNameEdit.BackColor = System.Drawing.SystemColors.Window
            Me.FileNameEdit.Cursor = System.Windows.Forms.Cursors.IBeam
            Me.FileNameEdit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.FileNameEdit.ForeColor = System.Drawing.SystemColors.WindowText
            Me.FileNameEdit.Location = New System.Drawing.Point(88, 16)
            Me.FileNameEdit.MaxLength = 0
            Me.FileNameEdit.Name = "FileNameEdit"
            Me.FileNameEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.FileNameEdit.Size = New System.Drawing.Size(248, 20)
            Me.FileNameEdit.TabIndex = 3
            '
            'ButtonCancel
            '
            Me.ButtonCancel.BackColor = System.Drawing.SystemColors.Control
            Me.ButtonCancel.Cursor = System.Windows.Forms.Cursors.Default
            Me.ButtonCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ButtonCancel.ForeColor = System.Drawing.SystemColors.ControlText
            Me.ButtonCancel.Location = New System.Drawing.Point(192, 56)
            Me.ButtonCancel.Name = "ButtonCancel"
            Me.ButtonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.ButtonCancel.Size = New System.Drawing.Size(96, 32)
            Me.ButtonCancel.TabIndex = 4
            Me.ButtonCancel.Text = "Cancel"
            Me.ButtonCancel.UseVisualStyleBackColor = False
            '
            'FileSelectionButton
            '
            Me.FileSelectionButton.BackColor = System.Drawing.SystemColors.Control
            Me.FileSelectionButton.Cursor = System.Windows.Forms.Cursors.Default
            Me.FileSelectionButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.FileSelectionButton.ForeColor = System.Drawing.SystemColors.ControlText
            Me.FileSelectionButton.Location = New System.Drawing.Point(344, 16)
            Me.FileSelectionButton.Name = "FileSelectionButton"
            Me.FileSelectionButton.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.FileSelectionButton.Size = New System.Drawing.Size(25, 24)
            Me.FileSelectionButton.TabIndex = 1
            Me.FileSelectionButton.Text = "..."
            Me.FileSelectionButton.UseVisualStyleBackColor = False
            '
            'OpenFileDialog1
            '
            Me.OpenFileDialog1.FileName = "OpenFileDialog1"
            '
            'PXYImportForm_FeatureLines
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.BackColor = System.Drawing.SystemColors.Control
            Me.ClientSize = New System.Drawing.Size(379, 101)
            Me.Controls.Add(Me.ButtonOK)
            Me.Controls.Add(Me.FileSelectionButton)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.FileNameEdit)
            Me.Controls.Add(Me.ButtonCancel)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.Location = New System.Drawing.Point(3, 22)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "PXYImportForm_FeatureLines"
            Me.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Public WithEvents FileSelectionButton As System.Windows.Forms.Button
        Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    End Class
