<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsForm))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cboDistance = New System.Windows.Forms.ComboBox
        Me.cboCoordXY = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.cboAngle = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cboDirection = New System.Windows.Forms.ComboBox
        Me.OKButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.ColorButtonTraverse = New System.Windows.Forms.Button
        Me.ColorButtonOption1 = New System.Windows.Forms.Button
        Me.ColorButtonOption2 = New System.Windows.Forms.Button
        Me.ColorName1 = New System.Windows.Forms.Label
        Me.ColorName2 = New System.Windows.Forms.Label
        Me.ColorName3 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.ColorButtonBalanced = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.ColorCurrentSideButton = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.ColorPOCButton = New System.Windows.Forms.Button
        Me.ColorPOBButton = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.ColorButtonChain = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.ColorButtonSideShots = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.SideShotCombo = New System.Windows.Forms.ComboBox
        Me.SideShotCheckBox = New System.Windows.Forms.CheckBox
        Me.TraverseLayerCombo = New System.Windows.Forms.ComboBox
        Me.TraverseCheckBox = New System.Windows.Forms.CheckBox
        Me.ChainLayerCombo = New System.Windows.Forms.ComboBox
        Me.DrawChainCheckBox = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 78)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.Label1.Size = New System.Drawing.Size(243, 23)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = My.Resources.Resources.AECCTRT_STR_DISTANCE_ACCURACY
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 20)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.Label3.Size = New System.Drawing.Size(243, 23)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = My.Resources.Resources.AECCTRT_STR_COORDINATE_ACCURACY
        '
        'cboDistance
        '
        Me.cboDistance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDistance.FormattingEnabled = True
        Me.cboDistance.Items.AddRange(New Object() {"0", "0.0", "0.00", "0.000", "0.0000", "0.00000", "0.000000", "0.0000000", "0.00000000"})
        Me.cboDistance.Location = New System.Drawing.Point(12, 105)
        Me.cboDistance.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboDistance.Name = "cboDistance"
        Me.cboDistance.Size = New System.Drawing.Size(165, 24)
        Me.cboDistance.TabIndex = 2
        '
        'cboCoordXY
        '
        Me.cboCoordXY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCoordXY.FormattingEnabled = True
        Me.cboCoordXY.Items.AddRange(New Object() {"0", "0.0", "0.00", "0.000", "0.0000", "0.00000", "0.000000", "0.0000000", "0.00000000"})
        Me.cboCoordXY.Location = New System.Drawing.Point(12, 47)
        Me.cboCoordXY.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboCoordXY.Name = "cboCoordXY"
        Me.cboCoordXY.Size = New System.Drawing.Size(165, 24)
        Me.cboCoordXY.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.cboAngle)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.cboDirection)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cboDistance)
        Me.GroupBox1.Controls.Add(Me.cboCoordXY)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 15)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(263, 262)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = My.Resources.Resources.AECCTRT_STR_ACCURACY_SETTINGS
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(12, 194)
        Me.Label9.Margin = New System.Windows.Forms.Padding(0)
        Me.Label9.Name = "Label9"
        Me.Label9.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.Label9.Size = New System.Drawing.Size(243, 23)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = My.Resources.Resources.AECCTRT_STR_ANGLE_ACCURACY
        '
        'cboAngle
        '
        Me.cboAngle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAngle.FormattingEnabled = True
        Me.cboAngle.Items.AddRange(New Object() {("1 " + My.Resources.Resources.AECCTRT_STR_DEGREE), ("10 " + My.Resources.Resources.AECCTRT_STR_MINUTES), ("1 " + My.Resources.Resources.AECCTRT_STR_MINUTE), ("10 " + My.Resources.Resources.AECCTRT_STR_SECONDS), ("1 " + My.Resources.Resources.AECCTRT_STR_SECOND), ("0.1 " + My.Resources.Resources.AECCTRT_STR_SECONDS), ("0.01 " + My.Resources.Resources.AECCTRT_STR_SECONDS), ("0.001 " + My.Resources.Resources.AECCTRT_STR_SECONDS), ("0.0001 " + My.Resources.Resources.AECCTRT_STR_SECONDS)})
        Me.cboAngle.Location = New System.Drawing.Point(12, 220)
        Me.cboAngle.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboAngle.Name = "cboAngle"
        Me.cboAngle.Size = New System.Drawing.Size(165, 24)
        Me.cboAngle.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 135)
        Me.Label6.Margin = New System.Windows.Forms.Padding(0)
        Me.Label6.Name = "Label6"
        Me.Label6.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.Label6.Size = New System.Drawing.Size(243, 23)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = My.Resources.Resources.AECCTRT_STR_DIRECTION_ACCURACY
        '
        'cboDirection
        '
        Me.cboDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDirection.FormattingEnabled = True
        Me.cboDirection.Items.AddRange(New Object() {("1 " + My.Resources.Resources.AECCTRT_STR_DEGREE), ("10 " + My.Resources.Resources.AECCTRT_STR_MINUTES), ("1 " + My.Resources.Resources.AECCTRT_STR_MINUTE), ("10 " + My.Resources.Resources.AECCTRT_STR_SECONDS), ("1 " + My.Resources.Resources.AECCTRT_STR_SECOND), ("0.1 " + My.Resources.Resources.AECCTRT_STR_SECONDS), ("0.01 " + My.Resources.Resources.AECCTRT_STR_SECONDS), ("0.001 " + My.Resources.Resources.AECCTRT_STR_SECONDS), ("0.0001 " + My.Resources.Resources.AECCTRT_STR_SECONDS)})
        Me.cboDirection.Location = New System.Drawing.Point(12, 162)
        Me.cboDirection.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboDirection.Name = "cboDirection"
        Me.cboDirection.Size = New System.Drawing.Size(165, 24)
        Me.cboDirection.TabIndex = 8
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(369, 474)
        Me.OKButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(100, 28)
        Me.OKButton.TabIndex = 2
        Me.OKButton.Text = My.Resources.Resources.AECCTRT_STR_OK
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(477, 474)
        Me.CloseButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(100, 28)
        Me.CloseButton.TabIndex = 3
        Me.CloseButton.Text = My.Resources.Resources.AECCTRT_STR_CANCEL
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ColorButtonTraverse
        '
        Me.ColorButtonTraverse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ColorButtonTraverse.Location = New System.Drawing.Point(8, 23)
        Me.ColorButtonTraverse.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ColorButtonTraverse.Name = "ColorButtonTraverse"
        Me.ColorButtonTraverse.Size = New System.Drawing.Size(28, 26)
        Me.ColorButtonTraverse.TabIndex = 4
        Me.ColorButtonTraverse.UseVisualStyleBackColor = True
        '
        'ColorButtonOption1
        '
        Me.ColorButtonOption1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ColorButtonOption1.Location = New System.Drawing.Point(8, 190)
        Me.ColorButtonOption1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ColorButtonOption1.Name = "ColorButtonOption1"
        Me.ColorButtonOption1.Size = New System.Drawing.Size(28, 26)
        Me.ColorButtonOption1.TabIndex = 5
        Me.ColorButtonOption1.UseVisualStyleBackColor = True
        '
        'ColorButtonOption2
        '
        Me.ColorButtonOption2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ColorButtonOption2.Location = New System.Drawing.Point(8, 223)
        Me.ColorButtonOption2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ColorButtonOption2.Name = "ColorButtonOption2"
        Me.ColorButtonOption2.Size = New System.Drawing.Size(28, 26)
        Me.ColorButtonOption2.TabIndex = 6
        Me.ColorButtonOption2.UseVisualStyleBackColor = True
        '
        'ColorName1
        '
        Me.ColorName1.Location = New System.Drawing.Point(44, 28)
        Me.ColorName1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ColorName1.Name = "ColorName1"
        Me.ColorName1.Size = New System.Drawing.Size(239, 16)
        Me.ColorName1.TabIndex = 7
        Me.ColorName1.Text = My.Resources.Resources.AECCTRT_STR_TRAVERSE
        '
        'ColorName2
        '
        Me.ColorName2.Location = New System.Drawing.Point(44, 194)
        Me.ColorName2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ColorName2.Name = "ColorName2"
        Me.ColorName2.Size = New System.Drawing.Size(239, 16)
        Me.ColorName2.TabIndex = 8
        Me.ColorName2.Text = My.Resources.Resources.AECCTRT_STR_UNKNOWN_SOLUTION1
        '
        'ColorName3
        '
        Me.ColorName3.Location = New System.Drawing.Point(44, 228)
        Me.ColorName3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ColorName3.Name = "ColorName3"
        Me.ColorName3.Size = New System.Drawing.Size(239, 16)
        Me.ColorName3.TabIndex = 9
        Me.ColorName3.Text = My.Resources.Resources.AECCTRT_STR_UNKNOWN_SOLUTION2
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.ColorButtonBalanced)
        Me.GroupBox5.Controls.Add(Me.Label5)
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Controls.Add(Me.ColorCurrentSideButton)
        Me.GroupBox5.Controls.Add(Me.Label8)
        Me.GroupBox5.Controls.Add(Me.ColorPOCButton)
        Me.GroupBox5.Controls.Add(Me.ColorPOBButton)
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.ColorButtonChain)
        Me.GroupBox5.Controls.Add(Me.Label2)
        Me.GroupBox5.Controls.Add(Me.ColorButtonSideShots)
        Me.GroupBox5.Controls.Add(Me.ColorButtonTraverse)
        Me.GroupBox5.Controls.Add(Me.ColorName3)
        Me.GroupBox5.Controls.Add(Me.ColorButtonOption1)
        Me.GroupBox5.Controls.Add(Me.ColorName2)
        Me.GroupBox5.Controls.Add(Me.ColorButtonOption2)
        Me.GroupBox5.Controls.Add(Me.ColorName1)
        Me.GroupBox5.Location = New System.Drawing.Point(287, 15)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(291, 330)
        Me.GroupBox5.TabIndex = 10
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = My.Resources.Resources.AECCTRT_STR_TEMP_GRAPHICS
        '
        'ColorButtonBalanced
        '
        Me.ColorButtonBalanced.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ColorButtonBalanced.Location = New System.Drawing.Point(8, 57)
        Me.ColorButtonBalanced.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ColorButtonBalanced.Name = "ColorButtonBalanced"
        Me.ColorButtonBalanced.Size = New System.Drawing.Size(28, 26)
        Me.ColorButtonBalanced.TabIndex = 23
        Me.ColorButtonBalanced.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(44, 62)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(239, 16)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = My.Resources.Resources.AECCTRT_STR_BALANCED_TRAVERSE
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(44, 128)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(239, 16)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = My.Resources.Resources.AECCTRT_STR_POC_MARKER
        '
        'ColorCurrentSideButton
        '
        Me.ColorCurrentSideButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ColorCurrentSideButton.Location = New System.Drawing.Point(8, 156)
        Me.ColorCurrentSideButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ColorCurrentSideButton.Name = "ColorCurrentSideButton"
        Me.ColorCurrentSideButton.Size = New System.Drawing.Size(28, 26)
        Me.ColorCurrentSideButton.TabIndex = 16
        Me.ColorCurrentSideButton.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(44, 161)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(239, 16)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = My.Resources.Resources.AECCTRT_STR_CURRENT_SIDE
        '
        'ColorPOCButton
        '
        Me.ColorPOCButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ColorPOCButton.Location = New System.Drawing.Point(8, 123)
        Me.ColorPOCButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ColorPOCButton.Name = "ColorPOCButton"
        Me.ColorPOCButton.Size = New System.Drawing.Size(28, 26)
        Me.ColorPOCButton.TabIndex = 21
        Me.ColorPOCButton.UseVisualStyleBackColor = True
        '
        'ColorPOBButton
        '
        Me.ColorPOBButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ColorPOBButton.Location = New System.Drawing.Point(8, 90)
        Me.ColorPOBButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ColorPOBButton.Name = "ColorPOBButton"
        Me.ColorPOBButton.Size = New System.Drawing.Size(28, 26)
        Me.ColorPOBButton.TabIndex = 14
        Me.ColorPOBButton.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(44, 95)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(239, 16)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = My.Resources.Resources.AECCTRT_STR_POB_MARKER
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(44, 294)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(239, 16)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = My.Resources.Resources.AECCTRT_STR_CURVES
        '
        'ColorButtonChain
        '
        Me.ColorButtonChain.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ColorButtonChain.Location = New System.Drawing.Point(8, 289)
        Me.ColorButtonChain.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ColorButtonChain.Name = "ColorButtonChain"
        Me.ColorButtonChain.Size = New System.Drawing.Size(28, 26)
        Me.ColorButtonChain.TabIndex = 12
        Me.ColorButtonChain.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(44, 261)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(239, 16)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = My.Resources.Resources.AECCTRT_STR_SIDE_SHOTS
        '
        'ColorButtonSideShots
        '
        Me.ColorButtonSideShots.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ColorButtonSideShots.Location = New System.Drawing.Point(8, 256)
        Me.ColorButtonSideShots.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ColorButtonSideShots.Name = "ColorButtonSideShots"
        Me.ColorButtonSideShots.Size = New System.Drawing.Size(28, 26)
        Me.ColorButtonSideShots.TabIndex = 10
        Me.ColorButtonSideShots.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.SideShotCombo)
        Me.GroupBox2.Controls.Add(Me.SideShotCheckBox)
        Me.GroupBox2.Controls.Add(Me.TraverseLayerCombo)
        Me.GroupBox2.Controls.Add(Me.TraverseCheckBox)
        Me.GroupBox2.Controls.Add(Me.ChainLayerCombo)
        Me.GroupBox2.Controls.Add(Me.DrawChainCheckBox)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 284)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(263, 218)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = My.Resources.Resources.AECCTRT_STR_DRAW_TRAVERSE
        '
        'SideShotCombo
        '
        Me.SideShotCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SideShotCombo.FormattingEnabled = True
        Me.SideShotCombo.Location = New System.Drawing.Point(8, 175)
        Me.SideShotCombo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SideShotCombo.Name = "SideShotCombo"
        Me.SideShotCombo.Size = New System.Drawing.Size(169, 24)
        Me.SideShotCombo.TabIndex = 5
        '
        'SideShotCheckBox
        '
        Me.SideShotCheckBox.Location = New System.Drawing.Point(8, 146)
        Me.SideShotCheckBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SideShotCheckBox.Name = "SideShotCheckBox"
        Me.SideShotCheckBox.Size = New System.Drawing.Size(247, 21)
        Me.SideShotCheckBox.TabIndex = 4
        Me.SideShotCheckBox.Text = My.Resources.Resources.AECCTRT_STR_SIDE_SHOT_LAYER
        Me.SideShotCheckBox.UseVisualStyleBackColor = True
        '
        'TraverseLayerCombo
        '
        Me.TraverseLayerCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TraverseLayerCombo.FormattingEnabled = True
        Me.TraverseLayerCombo.Location = New System.Drawing.Point(8, 113)
        Me.TraverseLayerCombo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TraverseLayerCombo.Name = "TraverseLayerCombo"
        Me.TraverseLayerCombo.Size = New System.Drawing.Size(169, 24)
        Me.TraverseLayerCombo.TabIndex = 3
        '
        'TraverseCheckBox
        '
        Me.TraverseCheckBox.Location = New System.Drawing.Point(8, 85)
        Me.TraverseCheckBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TraverseCheckBox.Name = "TraverseCheckBox"
        Me.TraverseCheckBox.Size = New System.Drawing.Size(247, 21)
        Me.TraverseCheckBox.TabIndex = 2
        Me.TraverseCheckBox.Text = My.Resources.Resources.AECCTRT_STR_TRAVERSE_LAYER
        Me.TraverseCheckBox.UseVisualStyleBackColor = True
        '
        'ChainLayerCombo
        '
        Me.ChainLayerCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChainLayerCombo.FormattingEnabled = True
        Me.ChainLayerCombo.Location = New System.Drawing.Point(8, 52)
        Me.ChainLayerCombo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ChainLayerCombo.Name = "ChainLayerCombo"
        Me.ChainLayerCombo.Size = New System.Drawing.Size(169, 24)
        Me.ChainLayerCombo.TabIndex = 1
        '
        'DrawChainCheckBox
        '
        Me.DrawChainCheckBox.Checked = True
        Me.DrawChainCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DrawChainCheckBox.Location = New System.Drawing.Point(8, 23)
        Me.DrawChainCheckBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DrawChainCheckBox.Name = "DrawChainCheckBox"
        Me.DrawChainCheckBox.Size = New System.Drawing.Size(247, 21)
        Me.DrawChainCheckBox.TabIndex = 0
        Me.DrawChainCheckBox.Text = My.Resources.Resources.AECCTRT_STR_TRAVERSE_PARCEL_LAYER
        Me.DrawChainCheckBox.UseVisualStyleBackColor = True
        '
        'SettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(593, 516)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(611, 561)
        Me.Name = "SettingsForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = My.Resources.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR_SETTINGS
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboDistance As System.Windows.Forms.ComboBox
    Friend WithEvents cboCoordXY As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ColorButtonTraverse As System.Windows.Forms.Button
    Friend WithEvents ColorButtonOption1 As System.Windows.Forms.Button
    Friend WithEvents ColorButtonOption2 As System.Windows.Forms.Button
    Friend WithEvents ColorName1 As System.Windows.Forms.Label
    Friend WithEvents ColorName2 As System.Windows.Forms.Label
    Friend WithEvents ColorName3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboDirection As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ColorButtonSideShots As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ColorButtonChain As System.Windows.Forms.Button
    Friend WithEvents ColorCurrentSideButton As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ColorPOBButton As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ColorPOCButton As System.Windows.Forms.Button
    Friend WithEvents ColorButtonBalanced As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cboAngle As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SideShotCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SideShotCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TraverseLayerCombo As System.Windows.Forms.ComboBox
    Friend WithEvents TraverseCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ChainLayerCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DrawChainCheckBox As System.Windows.Forms.CheckBox
End Class
