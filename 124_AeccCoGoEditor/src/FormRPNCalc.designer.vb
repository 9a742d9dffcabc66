<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRPNCalc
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormRPNCalc))
        Me.TextBoxDisplay = New System.Windows.Forms.TextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.ButtonMinus = New System.Windows.Forms.Button()
        Me.ButtonMultiply = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.ButtonDivide = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.ButtonPlus = New System.Windows.Forms.Button()
        Me.ButtonDecimal = New System.Windows.Forms.Button()
        Me.Button0 = New System.Windows.Forms.Button()
        Me.ButtonEnter = New System.Windows.Forms.Button()
        Me.ButtonCHS = New System.Windows.Forms.Button()
        Me.Button1overX = New System.Windows.Forms.Button()
        Me.ButtonTan = New System.Windows.Forms.Button()
        Me.ButtonAtan = New System.Windows.Forms.Button()
        Me.ButtonyYx = New System.Windows.Forms.Button()
        Me.ButtonCos = New System.Windows.Forms.Button()
        Me.ButtonAcos = New System.Windows.Forms.Button()
        Me.ButtonEx = New System.Windows.Forms.Button()
        Me.ButtonSqrt = New System.Windows.Forms.Button()
        Me.ButtonX2 = New System.Windows.Forms.Button()
        Me.ButtonLN = New System.Windows.Forms.Button()
        Me.ButtonPercent = New System.Windows.Forms.Button()
        Me.ButtonLog = New System.Windows.Forms.Button()
        Me.Button10x = New System.Windows.Forms.Button()
        Me.ButtonSin = New System.Windows.Forms.Button()
        Me.ButtonASin = New System.Windows.Forms.Button()
        Me.ButtonPI = New System.Windows.Forms.Button()
        Me.ButtonBack = New System.Windows.Forms.Button()
        Me.ButtonDegrees = New System.Windows.Forms.Button()
        Me.ButtonRads = New System.Windows.Forms.Button()
        Me.PercisionList = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TrigList = New System.Windows.Forms.ComboBox()
        Me.ButtonXYSwap = New System.Windows.Forms.Button()
        Me.ButtonRollDown = New System.Windows.Forms.Button()
        Me.ButtonRollUp = New System.Windows.Forms.Button()
        Me.ButtonClearX = New System.Windows.Forms.Button()
        Me.ButtonGrads = New System.Windows.Forms.Button()
        Me.ButtonStore = New System.Windows.Forms.Button()
        Me.ButtonRecall = New System.Windows.Forms.Button()
        Me.Button2Polar = New System.Windows.Forms.Button()
        Me.Button2Rectangular = New System.Windows.Forms.Button()
        Me.ButtonInt = New System.Windows.Forms.Button()
        Me.ButtonDeltaPercent = New System.Windows.Forms.Button()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBoxDisplay
        '
        Me.TextBoxDisplay.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TextBoxDisplay.Location = New System.Drawing.Point(407, 26)
        Me.TextBoxDisplay.Name = "TextBoxDisplay"
        Me.TextBoxDisplay.Size = New System.Drawing.Size(254, 19)
        Me.TextBoxDisplay.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(459, 141)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(46, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(511, 141)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(46, 23)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(563, 141)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(46, 23)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'ButtonMinus
        '
        Me.ButtonMinus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonMinus.Location = New System.Drawing.Point(615, 54)
        Me.ButtonMinus.Name = "ButtonMinus"
        Me.ButtonMinus.Size = New System.Drawing.Size(46, 25)
        Me.ButtonMinus.TabIndex = 4
        Me.ButtonMinus.Text = "-"
        Me.ButtonMinus.UseVisualStyleBackColor = True
        '
        'ButtonMultiply
        '
        Me.ButtonMultiply.Location = New System.Drawing.Point(563, 54)
        Me.ButtonMultiply.Name = "ButtonMultiply"
        Me.ButtonMultiply.Size = New System.Drawing.Size(46, 23)
        Me.ButtonMultiply.TabIndex = 8
        Me.ButtonMultiply.Text = "x"
        Me.ButtonMultiply.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(563, 112)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(46, 23)
        Me.Button6.TabIndex = 7
        Me.Button6.Text = "6"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(511, 112)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(46, 23)
        Me.Button5.TabIndex = 6
        Me.Button5.Text = "5"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(459, 112)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(46, 23)
        Me.Button4.TabIndex = 5
        Me.Button4.Text = "4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'ButtonDivide
        '
        Me.ButtonDivide.Location = New System.Drawing.Point(511, 54)
        Me.ButtonDivide.Name = "ButtonDivide"
        Me.ButtonDivide.Size = New System.Drawing.Size(46, 23)
        Me.ButtonDivide.TabIndex = 12
        Me.ButtonDivide.Text = "/"
        Me.ButtonDivide.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(563, 83)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(46, 23)
        Me.Button9.TabIndex = 11
        Me.Button9.Text = "9"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(511, 83)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(46, 23)
        Me.Button8.TabIndex = 10
        Me.Button8.Text = "8"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.Location = New System.Drawing.Point(459, 83)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(46, 23)
        Me.Button7.TabIndex = 9
        Me.Button7.Text = "7"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'ButtonPlus
        '
        Me.ButtonPlus.Location = New System.Drawing.Point(615, 83)
        Me.ButtonPlus.Name = "ButtonPlus"
        Me.ButtonPlus.Size = New System.Drawing.Size(46, 23)
        Me.ButtonPlus.TabIndex = 16
        Me.ButtonPlus.Text = "+"
        Me.ButtonPlus.UseVisualStyleBackColor = True
        '
        'ButtonDecimal
        '
        Me.ButtonDecimal.Location = New System.Drawing.Point(563, 170)
        Me.ButtonDecimal.Name = "ButtonDecimal"
        Me.ButtonDecimal.Size = New System.Drawing.Size(46, 23)
        Me.ButtonDecimal.TabIndex = 14
        Me.ButtonDecimal.Text = "."
        Me.ButtonDecimal.UseVisualStyleBackColor = True
        '
        'Button0
        '
        Me.Button0.Location = New System.Drawing.Point(459, 171)
        Me.Button0.Name = "Button0"
        Me.Button0.Size = New System.Drawing.Size(98, 23)
        Me.Button0.TabIndex = 13
        Me.Button0.Text = "0"
        Me.Button0.UseVisualStyleBackColor = True
        '
        'ButtonEnter
        '
        Me.ButtonEnter.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonEnter.Location = New System.Drawing.Point(615, 113)
        Me.ButtonEnter.Name = "ButtonEnter"
        Me.ButtonEnter.Size = New System.Drawing.Size(46, 81)
        Me.ButtonEnter.TabIndex = 17
        Me.ButtonEnter.UseVisualStyleBackColor = True
        '
        'ButtonCHS
        '
        Me.ButtonCHS.Location = New System.Drawing.Point(459, 55)
        Me.ButtonCHS.Name = "ButtonCHS"
        Me.ButtonCHS.Size = New System.Drawing.Size(46, 23)
        Me.ButtonCHS.TabIndex = 18
        Me.ButtonCHS.Text = "±"
        Me.ButtonCHS.UseVisualStyleBackColor = True
        '
        'Button1overX
        '
        Me.Button1overX.Location = New System.Drawing.Point(309, 54)
        Me.Button1overX.Name = "Button1overX"
        Me.Button1overX.Size = New System.Drawing.Size(69, 23)
        Me.Button1overX.TabIndex = 21
        Me.Button1overX.Text = "1/X"
        Me.Button1overX.UseVisualStyleBackColor = True
        '
        'ButtonTan
        '
        Me.ButtonTan.Location = New System.Drawing.Point(309, 112)
        Me.ButtonTan.Name = "ButtonTan"
        Me.ButtonTan.Size = New System.Drawing.Size(69, 23)
        Me.ButtonTan.TabIndex = 20
        Me.ButtonTan.Text = "TAN"
        Me.ButtonTan.UseVisualStyleBackColor = True
        '
        'ButtonAtan
        '
        Me.ButtonAtan.Location = New System.Drawing.Point(309, 141)
        Me.ButtonAtan.Name = "ButtonAtan"
        Me.ButtonAtan.Size = New System.Drawing.Size(69, 23)
        Me.ButtonAtan.TabIndex = 19
        Me.ButtonAtan.Text = "ATAN"
        Me.ButtonAtan.UseVisualStyleBackColor = True
        '
        'ButtonyYx
        '
        Me.ButtonyYx.Location = New System.Drawing.Point(234, 54)
        Me.ButtonyYx.Name = "ButtonyYx"
        Me.ButtonyYx.Size = New System.Drawing.Size(69, 23)
        Me.ButtonyYx.TabIndex = 24
        Me.ButtonyYx.Text = "YX"
        Me.ButtonyYx.UseVisualStyleBackColor = True
        '
        'ButtonCos
        '
        Me.ButtonCos.Location = New System.Drawing.Point(234, 112)
        Me.ButtonCos.Name = "ButtonCos"
        Me.ButtonCos.Size = New System.Drawing.Size(69, 23)
        Me.ButtonCos.TabIndex = 23
        Me.ButtonCos.Text = "COS"
        Me.ButtonCos.UseVisualStyleBackColor = True
        '
        'ButtonAcos
        '
        Me.ButtonAcos.Location = New System.Drawing.Point(234, 141)
        Me.ButtonAcos.Name = "ButtonAcos"
        Me.ButtonAcos.Size = New System.Drawing.Size(69, 23)
        Me.ButtonAcos.TabIndex = 22
        Me.ButtonAcos.Text = "ACOS"
        Me.ButtonAcos.UseVisualStyleBackColor = True
        '
        'ButtonEx
        '
        Me.ButtonEx.Location = New System.Drawing.Point(84, 54)
        Me.ButtonEx.Name = "ButtonEx"
        Me.ButtonEx.Size = New System.Drawing.Size(69, 23)
        Me.ButtonEx.TabIndex = 27
        Me.ButtonEx.Text = "eX"
        Me.ButtonEx.UseVisualStyleBackColor = True
        '
        'ButtonSqrt
        '
        Me.ButtonSqrt.Location = New System.Drawing.Point(12, 54)
        Me.ButtonSqrt.Name = "ButtonSqrt"
        Me.ButtonSqrt.Size = New System.Drawing.Size(69, 23)
        Me.ButtonSqrt.TabIndex = 30
        Me.ButtonSqrt.Text = "√x"
        Me.ButtonSqrt.UseVisualStyleBackColor = True
        '
        'ButtonX2
        '
        Me.ButtonX2.Location = New System.Drawing.Point(12, 83)
        Me.ButtonX2.Name = "ButtonX2"
        Me.ButtonX2.Size = New System.Drawing.Size(69, 23)
        Me.ButtonX2.TabIndex = 34
        Me.ButtonX2.Text = "X2"
        Me.ButtonX2.UseVisualStyleBackColor = True
        '
        'ButtonLN
        '
        Me.ButtonLN.Location = New System.Drawing.Point(84, 83)
        Me.ButtonLN.Name = "ButtonLN"
        Me.ButtonLN.Size = New System.Drawing.Size(69, 23)
        Me.ButtonLN.TabIndex = 33
        Me.ButtonLN.Text = "LN"
        Me.ButtonLN.UseVisualStyleBackColor = True
        '
        'ButtonPercent
        '
        Me.ButtonPercent.Location = New System.Drawing.Point(234, 83)
        Me.ButtonPercent.Name = "ButtonPercent"
        Me.ButtonPercent.Size = New System.Drawing.Size(69, 23)
        Me.ButtonPercent.TabIndex = 32
        Me.ButtonPercent.Text = "%"
        Me.ButtonPercent.UseVisualStyleBackColor = True
        '
        'ButtonLog
        '
        Me.ButtonLog.Location = New System.Drawing.Point(159, 83)
        Me.ButtonLog.Name = "ButtonLog"
        Me.ButtonLog.Size = New System.Drawing.Size(69, 23)
        Me.ButtonLog.TabIndex = 38
        Me.ButtonLog.Text = "LOG"
        Me.ButtonLog.UseVisualStyleBackColor = True
        '
        'Button10x
        '
        Me.Button10x.Location = New System.Drawing.Point(159, 54)
        Me.Button10x.Name = "Button10x"
        Me.Button10x.Size = New System.Drawing.Size(69, 23)
        Me.Button10x.TabIndex = 37
        Me.Button10x.Text = "10X"
        Me.Button10x.UseVisualStyleBackColor = True
        '
        'ButtonSin
        '
        Me.ButtonSin.Location = New System.Drawing.Point(159, 112)
        Me.ButtonSin.Name = "ButtonSin"
        Me.ButtonSin.Size = New System.Drawing.Size(69, 23)
        Me.ButtonSin.TabIndex = 36
        Me.ButtonSin.Text = "SIN"
        Me.ButtonSin.UseVisualStyleBackColor = True
        '
        'ButtonASin
        '
        Me.ButtonASin.Location = New System.Drawing.Point(159, 141)
        Me.ButtonASin.Name = "ButtonASin"
        Me.ButtonASin.Size = New System.Drawing.Size(69, 23)
        Me.ButtonASin.TabIndex = 35
        Me.ButtonASin.Text = "ASIN"
        Me.ButtonASin.UseVisualStyleBackColor = True
        '
        'ButtonPI
        '
        Me.ButtonPI.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonPI.Location = New System.Drawing.Point(12, 112)
        Me.ButtonPI.Name = "ButtonPI"
        Me.ButtonPI.Size = New System.Drawing.Size(69, 23)
        Me.ButtonPI.TabIndex = 39
        Me.ButtonPI.Text = "pi"
        Me.ButtonPI.UseVisualStyleBackColor = True
        '
        'ButtonBack
        '
        Me.ButtonBack.Location = New System.Drawing.Point(384, 54)
        Me.ButtonBack.Name = "ButtonBack"
        Me.ButtonBack.Size = New System.Drawing.Size(69, 23)
        Me.ButtonBack.TabIndex = 43
        Me.ButtonBack.Text = "<-"
        Me.ButtonBack.UseVisualStyleBackColor = True
        '
        'ButtonDegrees
        '
        Me.ButtonDegrees.Location = New System.Drawing.Point(84, 112)
        Me.ButtonDegrees.Name = "ButtonDegrees"
        Me.ButtonDegrees.Size = New System.Drawing.Size(69, 23)
        Me.ButtonDegrees.TabIndex = 48
        Me.ButtonDegrees.Text = "->DEG"
        Me.ButtonDegrees.UseVisualStyleBackColor = True
        '
        'ButtonRads
        '
        Me.ButtonRads.Location = New System.Drawing.Point(84, 142)
        Me.ButtonRads.Name = "ButtonRads"
        Me.ButtonRads.Size = New System.Drawing.Size(69, 23)
        Me.ButtonRads.TabIndex = 50
        Me.ButtonRads.Text = "->RAD"
        Me.ButtonRads.UseVisualStyleBackColor = True
        '
        'PercisionList
        '
        Me.PercisionList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PercisionList.FormattingEnabled = True
        Me.PercisionList.Items.AddRange(New Object() {"0", "0.0", "0.00", "0.000", "0.0000", "0.00000", "0.000000", "0.0000000", "0.00000000"})
        Me.PercisionList.Location = New System.Drawing.Point(312, 217)
        Me.PercisionList.Name = "PercisionList"
        Me.PercisionList.Size = New System.Drawing.Size(121, 21)
        Me.PercisionList.TabIndex = 51
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(309, 197)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 52
        Me.Label1.Text = "Precision"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 197)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 54
        Me.Label2.Text = "Trig Units"
        '
        'TrigList
        '
        Me.TrigList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TrigList.FormattingEnabled = True
        Me.TrigList.Items.AddRange(New Object() {"Decimal Degrees (DD.DDDD)", "Radians", "Grads"})
        Me.TrigList.Location = New System.Drawing.Point(15, 217)
        Me.TrigList.Name = "TrigList"
        Me.TrigList.Size = New System.Drawing.Size(291, 21)
        Me.TrigList.TabIndex = 53
        '
        'ButtonXYSwap
        '
        Me.ButtonXYSwap.Font = New System.Drawing.Font("Symbol", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.ButtonXYSwap.Location = New System.Drawing.Point(384, 113)
        Me.ButtonXYSwap.Name = "ButtonXYSwap"
        Me.ButtonXYSwap.Size = New System.Drawing.Size(69, 23)
        Me.ButtonXYSwap.TabIndex = 55
        Me.ButtonXYSwap.Text = "C«U"
        Me.ButtonXYSwap.UseVisualStyleBackColor = True
        '
        'ButtonRollDown
        '
        Me.ButtonRollDown.Font = New System.Drawing.Font("Wingdings", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.ButtonRollDown.Location = New System.Drawing.Point(384, 142)
        Me.ButtonRollDown.Name = "ButtonRollDown"
        Me.ButtonRollDown.Size = New System.Drawing.Size(69, 23)
        Me.ButtonRollDown.TabIndex = 56
        Me.ButtonRollDown.Text = "ò"
        Me.ButtonRollDown.UseVisualStyleBackColor = True
        '
        'ButtonRollUp
        '
        Me.ButtonRollUp.Font = New System.Drawing.Font("Wingdings", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.ButtonRollUp.Location = New System.Drawing.Point(384, 171)
        Me.ButtonRollUp.Name = "ButtonRollUp"
        Me.ButtonRollUp.Size = New System.Drawing.Size(69, 23)
        Me.ButtonRollUp.TabIndex = 57
        Me.ButtonRollUp.Text = "ñ"
        Me.ButtonRollUp.UseVisualStyleBackColor = True
        '
        'ButtonClearX
        '
        Me.ButtonClearX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonClearX.Location = New System.Drawing.Point(384, 83)
        Me.ButtonClearX.Name = "ButtonClearX"
        Me.ButtonClearX.Size = New System.Drawing.Size(69, 23)
        Me.ButtonClearX.TabIndex = 58
        Me.ButtonClearX.Text = "CL x"
        Me.ButtonClearX.UseVisualStyleBackColor = True
        '
        'ButtonGrads
        '
        Me.ButtonGrads.Location = New System.Drawing.Point(84, 171)
        Me.ButtonGrads.Name = "ButtonGrads"
        Me.ButtonGrads.Size = New System.Drawing.Size(69, 23)
        Me.ButtonGrads.TabIndex = 59
        Me.ButtonGrads.Text = "->GRAD"
        Me.ButtonGrads.UseVisualStyleBackColor = True
        '
        'ButtonStore
        '
        Me.ButtonStore.Location = New System.Drawing.Point(234, 171)
        Me.ButtonStore.Name = "ButtonStore"
        Me.ButtonStore.Size = New System.Drawing.Size(69, 23)
        Me.ButtonStore.TabIndex = 60
        Me.ButtonStore.Text = "STO"
        Me.ButtonStore.UseVisualStyleBackColor = True
        '
        'ButtonRecall
        '
        Me.ButtonRecall.Location = New System.Drawing.Point(309, 171)
        Me.ButtonRecall.Name = "ButtonRecall"
        Me.ButtonRecall.Size = New System.Drawing.Size(69, 23)
        Me.ButtonRecall.TabIndex = 61
        Me.ButtonRecall.Text = "RCL"
        Me.ButtonRecall.UseVisualStyleBackColor = True
        '
        'Button2Polar
        '
        Me.Button2Polar.Location = New System.Drawing.Point(12, 171)
        Me.Button2Polar.Name = "Button2Polar"
        Me.Button2Polar.Size = New System.Drawing.Size(69, 23)
        Me.Button2Polar.TabIndex = 63
        Me.Button2Polar.Text = "->P"
        Me.Button2Polar.UseVisualStyleBackColor = True
        '
        'Button2Rectangular
        '
        Me.Button2Rectangular.Location = New System.Drawing.Point(12, 142)
        Me.Button2Rectangular.Name = "Button2Rectangular"
        Me.Button2Rectangular.Size = New System.Drawing.Size(69, 23)
        Me.Button2Rectangular.TabIndex = 62
        Me.Button2Rectangular.Text = "->R"
        Me.Button2Rectangular.UseVisualStyleBackColor = True
        '
        'ButtonInt
        '
        Me.ButtonInt.Location = New System.Drawing.Point(159, 170)
        Me.ButtonInt.Name = "ButtonInt"
        Me.ButtonInt.Size = New System.Drawing.Size(69, 23)
        Me.ButtonInt.TabIndex = 65
        Me.ButtonInt.Text = "INT"
        Me.ButtonInt.UseVisualStyleBackColor = True
        '
        'ButtonDeltaPercent
        '
        Me.ButtonDeltaPercent.Location = New System.Drawing.Point(309, 83)
        Me.ButtonDeltaPercent.Name = "ButtonDeltaPercent"
        Me.ButtonDeltaPercent.Size = New System.Drawing.Size(69, 23)
        Me.ButtonDeltaPercent.TabIndex = 67
        Me.ButtonDeltaPercent.Text = "Δ%"
        Me.ButtonDeltaPercent.UseVisualStyleBackColor = True
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.ToolTipText = My.Resources.AECCTRT_STR_PASTE_VALUE_TO_CMD_LINE
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.ToolTipText = My.Resources.AECCTRT_STR_DISTANCE_BETWEEN_TWO_POINTS
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.ToolTipText = My.Resources.AECCTRT_STR_ANGLE_OF_LINE_DEFINED_BY_TWO_POINTS
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripSeparator1, Me.ToolStripButton2, Me.ToolStripButton3})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(672, 25)
        Me.ToolStrip1.TabIndex = 66
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'FormRPNCalc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(672, 253)
        Me.Controls.Add(Me.ButtonDeltaPercent)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.ButtonInt)
        Me.Controls.Add(Me.Button2Polar)
        Me.Controls.Add(Me.Button2Rectangular)
        Me.Controls.Add(Me.ButtonRecall)
        Me.Controls.Add(Me.ButtonStore)
        Me.Controls.Add(Me.ButtonGrads)
        Me.Controls.Add(Me.ButtonClearX)
        Me.Controls.Add(Me.ButtonRollUp)
        Me.Controls.Add(Me.ButtonRollDown)
        Me.Controls.Add(Me.ButtonXYSwap)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TrigList)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PercisionList)
        Me.Controls.Add(Me.ButtonRads)
        Me.Controls.Add(Me.ButtonDegrees)
        Me.Controls.Add(Me.ButtonBack)
        Me.Controls.Add(Me.ButtonPI)
        Me.Controls.Add(Me.ButtonLog)
        Me.Controls.Add(Me.Button10x)
        Me.Controls.Add(Me.ButtonSin)
        Me.Controls.Add(Me.ButtonASin)
        Me.Controls.Add(Me.ButtonX2)
        Me.Controls.Add(Me.ButtonLN)
        Me.Controls.Add(Me.ButtonPercent)
        Me.Controls.Add(Me.ButtonSqrt)
        Me.Controls.Add(Me.ButtonEx)
        Me.Controls.Add(Me.ButtonyYx)
        Me.Controls.Add(Me.ButtonCos)
        Me.Controls.Add(Me.ButtonAcos)
        Me.Controls.Add(Me.Button1overX)
        Me.Controls.Add(Me.ButtonTan)
        Me.Controls.Add(Me.ButtonAtan)
        Me.Controls.Add(Me.ButtonCHS)
        Me.Controls.Add(Me.ButtonEnter)
        Me.Controls.Add(Me.ButtonPlus)
        Me.Controls.Add(Me.ButtonDecimal)
        Me.Controls.Add(Me.Button0)
        Me.Controls.Add(Me.ButtonDivide)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.ButtonMultiply)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.ButtonMinus)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBoxDisplay)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormRPNCalc"
        Me.Text = "RPN Calculator"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBoxDisplay As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ButtonMinus As System.Windows.Forms.Button
    Friend WithEvents ButtonMultiply As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ButtonDivide As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents ButtonPlus As System.Windows.Forms.Button
    Friend WithEvents ButtonDecimal As System.Windows.Forms.Button
    Friend WithEvents Button0 As System.Windows.Forms.Button
    Friend WithEvents ButtonEnter As System.Windows.Forms.Button
    Friend WithEvents ButtonCHS As System.Windows.Forms.Button
    Friend WithEvents Button1overX As System.Windows.Forms.Button
    Friend WithEvents ButtonTan As System.Windows.Forms.Button
    Friend WithEvents ButtonAtan As System.Windows.Forms.Button
    Friend WithEvents ButtonyYx As System.Windows.Forms.Button
    Friend WithEvents ButtonCos As System.Windows.Forms.Button
    Friend WithEvents ButtonAcos As System.Windows.Forms.Button
    Friend WithEvents ButtonEx As System.Windows.Forms.Button
    Friend WithEvents ButtonSqrt As System.Windows.Forms.Button
    Friend WithEvents ButtonX2 As System.Windows.Forms.Button
    Friend WithEvents ButtonLN As System.Windows.Forms.Button
    Friend WithEvents ButtonPercent As System.Windows.Forms.Button
    Friend WithEvents ButtonLog As System.Windows.Forms.Button
    Friend WithEvents Button10x As System.Windows.Forms.Button
    Friend WithEvents ButtonSin As System.Windows.Forms.Button
    Friend WithEvents ButtonASin As System.Windows.Forms.Button
    Friend WithEvents ButtonPI As System.Windows.Forms.Button
    Friend WithEvents ButtonBack As System.Windows.Forms.Button
    Friend WithEvents ButtonDegrees As System.Windows.Forms.Button
    Friend WithEvents ButtonRads As System.Windows.Forms.Button
    Friend WithEvents PercisionList As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TrigList As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonXYSwap As System.Windows.Forms.Button
    Friend WithEvents ButtonRollDown As System.Windows.Forms.Button
    Friend WithEvents ButtonRollUp As System.Windows.Forms.Button
    Friend WithEvents ButtonClearX As System.Windows.Forms.Button
    Friend WithEvents ButtonGrads As System.Windows.Forms.Button
    Friend WithEvents ButtonStore As System.Windows.Forms.Button
    Friend WithEvents ButtonRecall As System.Windows.Forms.Button
    Friend WithEvents Button2Polar As System.Windows.Forms.Button
    Friend WithEvents Button2Rectangular As System.Windows.Forms.Button
    Friend WithEvents ButtonInt As System.Windows.Forms.Button
    Friend WithEvents ButtonDeltaPercent As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
End Class
