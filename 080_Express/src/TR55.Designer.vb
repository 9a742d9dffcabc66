<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TR55
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents HELPBUT As System.Windows.Forms.Button
	Public WithEvents COMPUTEBUT As System.Windows.Forms.Button
	Public WithEvents PRINTBut As System.Windows.Forms.Button
	Public WithEvents EXITBUT As System.Windows.Forms.Button
	Public WithEvents _LookUpBut_1 As System.Windows.Forms.Button
	Public WithEvents _CHANNELL_2 As System.Windows.Forms.TextBox
	Public WithEvents _CHANNELL_1 As System.Windows.Forms.TextBox
	Public WithEvents _CHANNELS_2 As System.Windows.Forms.TextBox
	Public WithEvents _CHANNELS_1 As System.Windows.Forms.TextBox
	Public WithEvents _CHANNELW_2 As System.Windows.Forms.TextBox
	Public WithEvents _CHANNELW_1 As System.Windows.Forms.TextBox
	Public WithEvents _CHANNELA_2 As System.Windows.Forms.TextBox
	Public WithEvents _CHANNELA_1 As System.Windows.Forms.TextBox
	Public WithEvents _CHANNELN_2 As System.Windows.Forms.ComboBox
	Public WithEvents _CHANNELN_1 As System.Windows.Forms.ComboBox
	Public WithEvents _CHANNELN_0 As System.Windows.Forms.ComboBox
	Public WithEvents _CHANNELA_0 As System.Windows.Forms.TextBox
	Public WithEvents _CHANNELW_0 As System.Windows.Forms.TextBox
	Public WithEvents _CHANNELS_0 As System.Windows.Forms.TextBox
	Public WithEvents _CHANNELL_0 As System.Windows.Forms.TextBox
	Public WithEvents _ChannelFlow_0 As System.Windows.Forms.Label
	Public WithEvents _ChannelFlow_1 As System.Windows.Forms.Label
	Public WithEvents _ChannelFlow_2 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents _Label10_5 As System.Windows.Forms.Label
	Public WithEvents _Label10_4 As System.Windows.Forms.Label
	Public WithEvents _Label10_3 As System.Windows.Forms.Label
	Public WithEvents Label_XSecArea As System.Windows.Forms.Label
	Public WithEvents Label_WettedPerimeter As System.Windows.Forms.Label
	Public WithEvents _Label7_1 As System.Windows.Forms.Label
	Public WithEvents _Label7_3 As System.Windows.Forms.Label
	Public WithEvents Label_ChannelFlowLength As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents _SHALLOWV_2 As System.Windows.Forms.ComboBox
	Public WithEvents _SHALLOWV_1 As System.Windows.Forms.ComboBox
	Public WithEvents _SHALLOWS_2 As System.Windows.Forms.TextBox
	Public WithEvents _SHALLOWS_1 As System.Windows.Forms.TextBox
	Public WithEvents _SHALLOWL_2 As System.Windows.Forms.TextBox
	Public WithEvents _SHALLOWL_1 As System.Windows.Forms.TextBox
	Public WithEvents _SHALLOWS_0 As System.Windows.Forms.TextBox
	Public WithEvents _SHALLOWL_0 As System.Windows.Forms.TextBox
	Public WithEvents _SHALLOWV_0 As System.Windows.Forms.ComboBox
	Public WithEvents _ShallowConc_0 As System.Windows.Forms.Label
	Public WithEvents _ShallowConc_1 As System.Windows.Forms.Label
	Public WithEvents _ShallowConc_2 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents _Label10_8 As System.Windows.Forms.Label
	Public WithEvents _Label10_7 As System.Windows.Forms.Label
	Public WithEvents _Label10_6 As System.Windows.Forms.Label
	Public WithEvents Label_ShallowFlowLength As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents _Label7_0 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents _LookUpBut_0 As System.Windows.Forms.Button
	Public WithEvents _SHEETP2_2 As System.Windows.Forms.TextBox
	Public WithEvents _SHEETN_2 As System.Windows.Forms.ComboBox
	Public WithEvents _SHEETL_2 As System.Windows.Forms.TextBox
	Public WithEvents _SHEETS_2 As System.Windows.Forms.TextBox
	Public WithEvents _SHEETS_1 As System.Windows.Forms.TextBox
	Public WithEvents _SHEETP2_1 As System.Windows.Forms.TextBox
	Public WithEvents _SHEETL_1 As System.Windows.Forms.TextBox
	Public WithEvents _SHEETN_1 As System.Windows.Forms.ComboBox
	Public WithEvents _SHEETN_0 As System.Windows.Forms.ComboBox
	Public WithEvents _SHEETL_0 As System.Windows.Forms.TextBox
	Public WithEvents _SHEETP2_0 As System.Windows.Forms.TextBox
	Public WithEvents _SHEETS_0 As System.Windows.Forms.TextBox
	Public WithEvents _SheetFlow_0 As System.Windows.Forms.Label
	Public WithEvents _SheetFlow_1 As System.Windows.Forms.Label
	Public WithEvents _SheetFlow_2 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents _Label10_2 As System.Windows.Forms.Label
	Public WithEvents _Label10_1 As System.Windows.Forms.Label
	Public WithEvents _Label10_0 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label_SheetFlowLength As System.Windows.Forms.Label
	Public WithEvents Label_2Yr24HrRain As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents TCPANEL As System.Windows.Forms.Label
	Public WithEvents CHANNELPANEL As System.Windows.Forms.Label
	Public WithEvents SHALLOWPANEL As System.Windows.Forms.Label
	Public WithEvents SHEETPANEL As System.Windows.Forms.Label
	Public CMDialog1Open As System.Windows.Forms.OpenFileDialog
	Public CMDialog1Save As System.Windows.Forms.SaveFileDialog
	Public CMDialog1Font As System.Windows.Forms.FontDialog
	Public CMDialog1Color As System.Windows.Forms.ColorDialog
	Public CMDialog1Print As System.Windows.Forms.PrintDialog
	Public WithEvents CHANNELA As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents CHANNELL As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents CHANNELN As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
	Public WithEvents CHANNELS As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents CHANNELW As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents ChannelFlow As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents Label10 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents Label7 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents LookUpBut As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents SHALLOWL As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents SHALLOWS As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents SHALLOWV As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
	Public WithEvents SHEETL As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents SHEETN As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
	Public WithEvents SHEETP2 As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents SHEETS As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents ShallowConc As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents SheetFlow As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TR55))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.HELPBUT = New System.Windows.Forms.Button
        Me.COMPUTEBUT = New System.Windows.Forms.Button
        Me.PRINTBut = New System.Windows.Forms.Button
        Me.EXITBUT = New System.Windows.Forms.Button
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me._LookUpBut_1 = New System.Windows.Forms.Button
        Me._CHANNELL_2 = New System.Windows.Forms.TextBox
        Me._CHANNELL_1 = New System.Windows.Forms.TextBox
        Me._CHANNELS_2 = New System.Windows.Forms.TextBox
        Me._CHANNELS_1 = New System.Windows.Forms.TextBox
        Me._CHANNELW_2 = New System.Windows.Forms.TextBox
        Me._CHANNELW_1 = New System.Windows.Forms.TextBox
        Me._CHANNELA_2 = New System.Windows.Forms.TextBox
        Me._CHANNELA_1 = New System.Windows.Forms.TextBox
        Me._CHANNELN_2 = New System.Windows.Forms.ComboBox
        Me._CHANNELN_1 = New System.Windows.Forms.ComboBox
        Me._CHANNELN_0 = New System.Windows.Forms.ComboBox
        Me._CHANNELA_0 = New System.Windows.Forms.TextBox
        Me._CHANNELW_0 = New System.Windows.Forms.TextBox
        Me._CHANNELS_0 = New System.Windows.Forms.TextBox
        Me._CHANNELL_0 = New System.Windows.Forms.TextBox
        Me._ChannelFlow_0 = New System.Windows.Forms.Label
        Me._ChannelFlow_1 = New System.Windows.Forms.Label
        Me._ChannelFlow_2 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me._Label10_5 = New System.Windows.Forms.Label
        Me._Label10_4 = New System.Windows.Forms.Label
        Me._Label10_3 = New System.Windows.Forms.Label
        Me.Label_XSecArea = New System.Windows.Forms.Label
        Me.Label_WettedPerimeter = New System.Windows.Forms.Label
        Me._Label7_1 = New System.Windows.Forms.Label
        Me._Label7_3 = New System.Windows.Forms.Label
        Me.Label_ChannelFlowLength = New System.Windows.Forms.Label
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me._SHALLOWV_2 = New System.Windows.Forms.ComboBox
        Me._SHALLOWV_1 = New System.Windows.Forms.ComboBox
        Me._SHALLOWS_2 = New System.Windows.Forms.TextBox
        Me._SHALLOWS_1 = New System.Windows.Forms.TextBox
        Me._SHALLOWL_2 = New System.Windows.Forms.TextBox
        Me._SHALLOWL_1 = New System.Windows.Forms.TextBox
        Me._SHALLOWS_0 = New System.Windows.Forms.TextBox
        Me._SHALLOWL_0 = New System.Windows.Forms.TextBox
        Me._SHALLOWV_0 = New System.Windows.Forms.ComboBox
        Me._ShallowConc_0 = New System.Windows.Forms.Label
        Me._ShallowConc_1 = New System.Windows.Forms.Label
        Me._ShallowConc_2 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me._Label10_8 = New System.Windows.Forms.Label
        Me._Label10_7 = New System.Windows.Forms.Label
        Me._Label10_6 = New System.Windows.Forms.Label
        Me.Label_ShallowFlowLength = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me._Label7_0 = New System.Windows.Forms.Label
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me._LookUpBut_0 = New System.Windows.Forms.Button
        Me._SHEETP2_2 = New System.Windows.Forms.TextBox
        Me._SHEETN_2 = New System.Windows.Forms.ComboBox
        Me._SHEETL_2 = New System.Windows.Forms.TextBox
        Me._SHEETS_2 = New System.Windows.Forms.TextBox
        Me._SHEETS_1 = New System.Windows.Forms.TextBox
        Me._SHEETP2_1 = New System.Windows.Forms.TextBox
        Me._SHEETL_1 = New System.Windows.Forms.TextBox
        Me._SHEETN_1 = New System.Windows.Forms.ComboBox
        Me._SHEETN_0 = New System.Windows.Forms.ComboBox
        Me._SHEETL_0 = New System.Windows.Forms.TextBox
        Me._SHEETP2_0 = New System.Windows.Forms.TextBox
        Me._SHEETS_0 = New System.Windows.Forms.TextBox
        Me._SheetFlow_0 = New System.Windows.Forms.Label
        Me._SheetFlow_1 = New System.Windows.Forms.Label
        Me._SheetFlow_2 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me._Label10_2 = New System.Windows.Forms.Label
        Me._Label10_1 = New System.Windows.Forms.Label
        Me._Label10_0 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label_SheetFlowLength = New System.Windows.Forms.Label
        Me.Label_2Yr24HrRain = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.TCPANEL = New System.Windows.Forms.Label
        Me.CHANNELPANEL = New System.Windows.Forms.Label
        Me.SHALLOWPANEL = New System.Windows.Forms.Label
        Me.SHEETPANEL = New System.Windows.Forms.Label
        Me.CMDialog1Open = New System.Windows.Forms.OpenFileDialog
        Me.CMDialog1Save = New System.Windows.Forms.SaveFileDialog
        Me.CMDialog1Font = New System.Windows.Forms.FontDialog
        Me.CMDialog1Color = New System.Windows.Forms.ColorDialog
        Me.CMDialog1Print = New System.Windows.Forms.PrintDialog
        Me.CHANNELA = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.CHANNELL = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.CHANNELN = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.CHANNELS = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.CHANNELW = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.ChannelFlow = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Label10 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Label7 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LookUpBut = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.SHALLOWL = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.SHALLOWS = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.SHALLOWV = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.SHEETL = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.SHEETN = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.SHEETP2 = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.SHEETS = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.ShallowConc = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.SheetFlow = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.CHANNELA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CHANNELL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CHANNELN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CHANNELS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CHANNELW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChannelFlow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpBut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SHALLOWL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SHALLOWS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SHALLOWV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SHEETL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SHEETN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SHEETP2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SHEETS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ShallowConc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SheetFlow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'HELPBUT
        '
        Me.HELPBUT.BackColor = System.Drawing.SystemColors.Control
        Me.HELPBUT.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.HELPBUT, "HELPBUT")
        Me.HELPBUT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.HELPBUT.Name = "HELPBUT"
        Me.ToolTip1.SetToolTip(Me.HELPBUT, resources.GetString("HELPBUT.ToolTip"))
        Me.HELPBUT.UseVisualStyleBackColor = False
        '
        'COMPUTEBUT
        '
        Me.COMPUTEBUT.BackColor = System.Drawing.SystemColors.Control
        Me.COMPUTEBUT.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.COMPUTEBUT, "COMPUTEBUT")
        Me.COMPUTEBUT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.COMPUTEBUT.Name = "COMPUTEBUT"
        Me.ToolTip1.SetToolTip(Me.COMPUTEBUT, resources.GetString("COMPUTEBUT.ToolTip"))
        Me.COMPUTEBUT.UseVisualStyleBackColor = False
        '
        'PRINTBut
        '
        Me.PRINTBut.BackColor = System.Drawing.SystemColors.Control
        Me.PRINTBut.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.PRINTBut, "PRINTBut")
        Me.PRINTBut.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PRINTBut.Name = "PRINTBut"
        Me.ToolTip1.SetToolTip(Me.PRINTBut, resources.GetString("PRINTBut.ToolTip"))
        Me.PRINTBut.UseVisualStyleBackColor = False
        '
        'EXITBUT
        '
        Me.EXITBUT.BackColor = System.Drawing.SystemColors.Control
        Me.EXITBUT.Cursor = System.Windows.Forms.Cursors.Default
        Me.EXITBUT.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.EXITBUT, "EXITBUT")
        Me.EXITBUT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EXITBUT.Name = "EXITBUT"
        Me.ToolTip1.SetToolTip(Me.EXITBUT, resources.GetString("EXITBUT.ToolTip"))
        Me.EXITBUT.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me._LookUpBut_1)
        Me.Frame3.Controls.Add(Me._CHANNELL_2)
        Me.Frame3.Controls.Add(Me._CHANNELL_1)
        Me.Frame3.Controls.Add(Me._CHANNELS_2)
        Me.Frame3.Controls.Add(Me._CHANNELS_1)
        Me.Frame3.Controls.Add(Me._CHANNELW_2)
        Me.Frame3.Controls.Add(Me._CHANNELW_1)
        Me.Frame3.Controls.Add(Me._CHANNELA_2)
        Me.Frame3.Controls.Add(Me._CHANNELA_1)
        Me.Frame3.Controls.Add(Me._CHANNELN_2)
        Me.Frame3.Controls.Add(Me._CHANNELN_1)
        Me.Frame3.Controls.Add(Me._CHANNELN_0)
        Me.Frame3.Controls.Add(Me._CHANNELA_0)
        Me.Frame3.Controls.Add(Me._CHANNELW_0)
        Me.Frame3.Controls.Add(Me._CHANNELS_0)
        Me.Frame3.Controls.Add(Me._CHANNELL_0)
        Me.Frame3.Controls.Add(Me._ChannelFlow_0)
        Me.Frame3.Controls.Add(Me._ChannelFlow_1)
        Me.Frame3.Controls.Add(Me._ChannelFlow_2)
        Me.Frame3.Controls.Add(Me.Label12)
        Me.Frame3.Controls.Add(Me._Label10_5)
        Me.Frame3.Controls.Add(Me._Label10_4)
        Me.Frame3.Controls.Add(Me._Label10_3)
        Me.Frame3.Controls.Add(Me.Label_XSecArea)
        Me.Frame3.Controls.Add(Me.Label_WettedPerimeter)
        Me.Frame3.Controls.Add(Me._Label7_1)
        Me.Frame3.Controls.Add(Me._Label7_3)
        Me.Frame3.Controls.Add(Me.Label_ChannelFlowLength)
        resources.ApplyResources(Me.Frame3, "Frame3")
        Me.Frame3.ForeColor = System.Drawing.Color.DarkBlue
        Me.Frame3.Name = "Frame3"
        Me.Frame3.TabStop = False
        '
        '_LookUpBut_1
        '
        Me._LookUpBut_1.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me._LookUpBut_1.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me._LookUpBut_1, "_LookUpBut_1")
        Me.LookUpBut.SetIndex(Me._LookUpBut_1, CType(1, Short))
        Me._LookUpBut_1.Name = "_LookUpBut_1"
        '
        '_CHANNELL_2
        '
        Me._CHANNELL_2.AcceptsReturn = True
        Me._CHANNELL_2.BackColor = System.Drawing.SystemColors.Window
        Me._CHANNELL_2.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._CHANNELL_2, "_CHANNELL_2")
        Me._CHANNELL_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CHANNELL.SetIndex(Me._CHANNELL_2, CType(2, Short))
        Me._CHANNELL_2.Name = "_CHANNELL_2"
        '
        '_CHANNELL_1
        '
        Me._CHANNELL_1.AcceptsReturn = True
        Me._CHANNELL_1.BackColor = System.Drawing.SystemColors.Window
        Me._CHANNELL_1.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._CHANNELL_1, "_CHANNELL_1")
        Me._CHANNELL_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CHANNELL.SetIndex(Me._CHANNELL_1, CType(1, Short))
        Me._CHANNELL_1.Name = "_CHANNELL_1"
        '
        '_CHANNELS_2
        '
        Me._CHANNELS_2.AcceptsReturn = True
        Me._CHANNELS_2.BackColor = System.Drawing.SystemColors.Window
        Me._CHANNELS_2.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._CHANNELS_2, "_CHANNELS_2")
        Me._CHANNELS_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CHANNELS.SetIndex(Me._CHANNELS_2, CType(2, Short))
        Me._CHANNELS_2.Name = "_CHANNELS_2"
        '
        '_CHANNELS_1
        '
        Me._CHANNELS_1.AcceptsReturn = True
        Me._CHANNELS_1.BackColor = System.Drawing.SystemColors.Window
        Me._CHANNELS_1.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._CHANNELS_1, "_CHANNELS_1")
        Me._CHANNELS_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CHANNELS.SetIndex(Me._CHANNELS_1, CType(1, Short))
        Me._CHANNELS_1.Name = "_CHANNELS_1"
        '
        '_CHANNELW_2
        '
        Me._CHANNELW_2.AcceptsReturn = True
        Me._CHANNELW_2.BackColor = System.Drawing.SystemColors.Window
        Me._CHANNELW_2.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._CHANNELW_2, "_CHANNELW_2")
        Me._CHANNELW_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CHANNELW.SetIndex(Me._CHANNELW_2, CType(2, Short))
        Me._CHANNELW_2.Name = "_CHANNELW_2"
        '
        '_CHANNELW_1
        '
        Me._CHANNELW_1.AcceptsReturn = True
        Me._CHANNELW_1.BackColor = System.Drawing.SystemColors.Window
        Me._CHANNELW_1.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._CHANNELW_1, "_CHANNELW_1")
        Me._CHANNELW_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CHANNELW.SetIndex(Me._CHANNELW_1, CType(1, Short))
        Me._CHANNELW_1.Name = "_CHANNELW_1"
        '
        '_CHANNELA_2
        '
        Me._CHANNELA_2.AcceptsReturn = True
        Me._CHANNELA_2.BackColor = System.Drawing.SystemColors.Window
        Me._CHANNELA_2.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._CHANNELA_2, "_CHANNELA_2")
        Me._CHANNELA_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CHANNELA.SetIndex(Me._CHANNELA_2, CType(2, Short))
        Me._CHANNELA_2.Name = "_CHANNELA_2"
        '
        '_CHANNELA_1
        '
        Me._CHANNELA_1.AcceptsReturn = True
        Me._CHANNELA_1.BackColor = System.Drawing.SystemColors.Window
        Me._CHANNELA_1.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._CHANNELA_1, "_CHANNELA_1")
        Me._CHANNELA_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CHANNELA.SetIndex(Me._CHANNELA_1, CType(1, Short))
        Me._CHANNELA_1.Name = "_CHANNELA_1"
        '
        '_CHANNELN_2
        '
        Me._CHANNELN_2.BackColor = System.Drawing.SystemColors.Window
        Me._CHANNELN_2.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me._CHANNELN_2, "_CHANNELN_2")
        Me._CHANNELN_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CHANNELN.SetIndex(Me._CHANNELN_2, CType(2, Short))
        Me._CHANNELN_2.Name = "_CHANNELN_2"
        '
        '_CHANNELN_1
        '
        Me._CHANNELN_1.BackColor = System.Drawing.SystemColors.Window
        Me._CHANNELN_1.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me._CHANNELN_1, "_CHANNELN_1")
        Me._CHANNELN_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CHANNELN.SetIndex(Me._CHANNELN_1, CType(1, Short))
        Me._CHANNELN_1.Name = "_CHANNELN_1"
        '
        '_CHANNELN_0
        '
        Me._CHANNELN_0.BackColor = System.Drawing.SystemColors.Window
        Me._CHANNELN_0.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me._CHANNELN_0, "_CHANNELN_0")
        Me._CHANNELN_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CHANNELN.SetIndex(Me._CHANNELN_0, CType(0, Short))
        Me._CHANNELN_0.Name = "_CHANNELN_0"
        '
        '_CHANNELA_0
        '
        Me._CHANNELA_0.AcceptsReturn = True
        Me._CHANNELA_0.BackColor = System.Drawing.SystemColors.Window
        Me._CHANNELA_0.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._CHANNELA_0, "_CHANNELA_0")
        Me._CHANNELA_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CHANNELA.SetIndex(Me._CHANNELA_0, CType(0, Short))
        Me._CHANNELA_0.Name = "_CHANNELA_0"
        '
        '_CHANNELW_0
        '
        Me._CHANNELW_0.AcceptsReturn = True
        Me._CHANNELW_0.BackColor = System.Drawing.SystemColors.Window
        Me._CHANNELW_0.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._CHANNELW_0, "_CHANNELW_0")
        Me._CHANNELW_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CHANNELW.SetIndex(Me._CHANNELW_0, CType(0, Short))
        Me._CHANNELW_0.Name = "_CHANNELW_0"
        '
        '_CHANNELS_0
        '
        Me._CHANNELS_0.AcceptsReturn = True
        Me._CHANNELS_0.BackColor = System.Drawing.SystemColors.Window
        Me._CHANNELS_0.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._CHANNELS_0, "_CHANNELS_0")
        Me._CHANNELS_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CHANNELS.SetIndex(Me._CHANNELS_0, CType(0, Short))
        Me._CHANNELS_0.Name = "_CHANNELS_0"
        '
        '_CHANNELL_0
        '
        Me._CHANNELL_0.AcceptsReturn = True
        Me._CHANNELL_0.BackColor = System.Drawing.SystemColors.Window
        Me._CHANNELL_0.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._CHANNELL_0, "_CHANNELL_0")
        Me._CHANNELL_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CHANNELL.SetIndex(Me._CHANNELL_0, CType(0, Short))
        Me._CHANNELL_0.Name = "_CHANNELL_0"
        '
        '_ChannelFlow_0
        '
        Me._ChannelFlow_0.BackColor = System.Drawing.Color.Linen
        Me._ChannelFlow_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ChannelFlow.SetIndex(Me._ChannelFlow_0, CType(0, Short))
        resources.ApplyResources(Me._ChannelFlow_0, "_ChannelFlow_0")
        Me._ChannelFlow_0.Name = "_ChannelFlow_0"
        '
        '_ChannelFlow_1
        '
        Me._ChannelFlow_1.BackColor = System.Drawing.Color.Linen
        Me._ChannelFlow_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ChannelFlow.SetIndex(Me._ChannelFlow_1, CType(1, Short))
        resources.ApplyResources(Me._ChannelFlow_1, "_ChannelFlow_1")
        Me._ChannelFlow_1.Name = "_ChannelFlow_1"
        '
        '_ChannelFlow_2
        '
        Me._ChannelFlow_2.BackColor = System.Drawing.Color.Linen
        Me._ChannelFlow_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ChannelFlow.SetIndex(Me._ChannelFlow_2, CType(2, Short))
        resources.ApplyResources(Me._ChannelFlow_2, "_ChannelFlow_2")
        Me._ChannelFlow_2.Name = "_ChannelFlow_2"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Name = "Label12"
        '
        '_Label10_5
        '
        resources.ApplyResources(Me._Label10_5, "_Label10_5")
        Me._Label10_5.BackColor = System.Drawing.Color.Transparent
        Me._Label10_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label10_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.SetIndex(Me._Label10_5, CType(5, Short))
        Me._Label10_5.Name = "_Label10_5"
        '
        '_Label10_4
        '
        resources.ApplyResources(Me._Label10_4, "_Label10_4")
        Me._Label10_4.BackColor = System.Drawing.Color.Transparent
        Me._Label10_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label10_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.SetIndex(Me._Label10_4, CType(4, Short))
        Me._Label10_4.Name = "_Label10_4"
        '
        '_Label10_3
        '
        resources.ApplyResources(Me._Label10_3, "_Label10_3")
        Me._Label10_3.BackColor = System.Drawing.Color.Transparent
        Me._Label10_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label10_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.SetIndex(Me._Label10_3, CType(3, Short))
        Me._Label10_3.Name = "_Label10_3"
        '
        'Label_XSecArea
        '
        resources.ApplyResources(Me.Label_XSecArea, "Label_XSecArea")
        Me.Label_XSecArea.BackColor = System.Drawing.Color.Transparent
        Me.Label_XSecArea.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_XSecArea.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_XSecArea.Name = "Label_XSecArea"
        '
        'Label_WettedPerimeter
        '
        resources.ApplyResources(Me.Label_WettedPerimeter, "Label_WettedPerimeter")
        Me.Label_WettedPerimeter.BackColor = System.Drawing.Color.Transparent
        Me.Label_WettedPerimeter.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_WettedPerimeter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_WettedPerimeter.Name = "Label_WettedPerimeter"
        '
        '_Label7_1
        '
        resources.ApplyResources(Me._Label7_1, "_Label7_1")
        Me._Label7_1.BackColor = System.Drawing.Color.Transparent
        Me._Label7_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label7_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.SetIndex(Me._Label7_1, CType(1, Short))
        Me._Label7_1.Name = "_Label7_1"
        '
        '_Label7_3
        '
        resources.ApplyResources(Me._Label7_3, "_Label7_3")
        Me._Label7_3.BackColor = System.Drawing.Color.Transparent
        Me._Label7_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label7_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.SetIndex(Me._Label7_3, CType(3, Short))
        Me._Label7_3.Name = "_Label7_3"
        '
        'Label_ChannelFlowLength
        '
        resources.ApplyResources(Me.Label_ChannelFlowLength, "Label_ChannelFlowLength")
        Me.Label_ChannelFlowLength.BackColor = System.Drawing.Color.Transparent
        Me.Label_ChannelFlowLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_ChannelFlowLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.SetIndex(Me.Label_ChannelFlowLength, CType(4, Short))
        Me.Label_ChannelFlowLength.Name = "Label_ChannelFlowLength"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me._SHALLOWV_2)
        Me.Frame2.Controls.Add(Me._SHALLOWV_1)
        Me.Frame2.Controls.Add(Me._SHALLOWS_2)
        Me.Frame2.Controls.Add(Me._SHALLOWS_1)
        Me.Frame2.Controls.Add(Me._SHALLOWL_2)
        Me.Frame2.Controls.Add(Me._SHALLOWL_1)
        Me.Frame2.Controls.Add(Me._SHALLOWS_0)
        Me.Frame2.Controls.Add(Me._SHALLOWL_0)
        Me.Frame2.Controls.Add(Me._SHALLOWV_0)
        Me.Frame2.Controls.Add(Me._ShallowConc_0)
        Me.Frame2.Controls.Add(Me._ShallowConc_1)
        Me.Frame2.Controls.Add(Me._ShallowConc_2)
        Me.Frame2.Controls.Add(Me.Label13)
        Me.Frame2.Controls.Add(Me._Label10_8)
        Me.Frame2.Controls.Add(Me._Label10_7)
        Me.Frame2.Controls.Add(Me._Label10_6)
        Me.Frame2.Controls.Add(Me.Label_ShallowFlowLength)
        Me.Frame2.Controls.Add(Me.Label6)
        Me.Frame2.Controls.Add(Me._Label7_0)
        resources.ApplyResources(Me.Frame2, "Frame2")
        Me.Frame2.ForeColor = System.Drawing.Color.DarkBlue
        Me.Frame2.Name = "Frame2"
        Me.Frame2.TabStop = False
        '
        '_SHALLOWV_2
        '
        Me._SHALLOWV_2.BackColor = System.Drawing.SystemColors.Window
        Me._SHALLOWV_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._SHALLOWV_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me._SHALLOWV_2, "_SHALLOWV_2")
        Me._SHALLOWV_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHALLOWV.SetIndex(Me._SHALLOWV_2, CType(2, Short))
        Me._SHALLOWV_2.Name = "_SHALLOWV_2"
        '
        '_SHALLOWV_1
        '
        Me._SHALLOWV_1.BackColor = System.Drawing.SystemColors.Window
        Me._SHALLOWV_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._SHALLOWV_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me._SHALLOWV_1, "_SHALLOWV_1")
        Me._SHALLOWV_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHALLOWV.SetIndex(Me._SHALLOWV_1, CType(1, Short))
        Me._SHALLOWV_1.Name = "_SHALLOWV_1"
        '
        '_SHALLOWS_2
        '
        Me._SHALLOWS_2.AcceptsReturn = True
        Me._SHALLOWS_2.BackColor = System.Drawing.SystemColors.Window
        Me._SHALLOWS_2.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._SHALLOWS_2, "_SHALLOWS_2")
        Me._SHALLOWS_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHALLOWS.SetIndex(Me._SHALLOWS_2, CType(2, Short))
        Me._SHALLOWS_2.Name = "_SHALLOWS_2"
        '
        '_SHALLOWS_1
        '
        Me._SHALLOWS_1.AcceptsReturn = True
        Me._SHALLOWS_1.BackColor = System.Drawing.SystemColors.Window
        Me._SHALLOWS_1.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._SHALLOWS_1, "_SHALLOWS_1")
        Me._SHALLOWS_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHALLOWS.SetIndex(Me._SHALLOWS_1, CType(1, Short))
        Me._SHALLOWS_1.Name = "_SHALLOWS_1"
        '
        '_SHALLOWL_2
        '
        Me._SHALLOWL_2.AcceptsReturn = True
        Me._SHALLOWL_2.BackColor = System.Drawing.SystemColors.Window
        Me._SHALLOWL_2.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._SHALLOWL_2, "_SHALLOWL_2")
        Me._SHALLOWL_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHALLOWL.SetIndex(Me._SHALLOWL_2, CType(2, Short))
        Me._SHALLOWL_2.Name = "_SHALLOWL_2"
        '
        '_SHALLOWL_1
        '
        Me._SHALLOWL_1.AcceptsReturn = True
        Me._SHALLOWL_1.BackColor = System.Drawing.SystemColors.Window
        Me._SHALLOWL_1.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._SHALLOWL_1, "_SHALLOWL_1")
        Me._SHALLOWL_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHALLOWL.SetIndex(Me._SHALLOWL_1, CType(1, Short))
        Me._SHALLOWL_1.Name = "_SHALLOWL_1"
        '
        '_SHALLOWS_0
        '
        Me._SHALLOWS_0.AcceptsReturn = True
        Me._SHALLOWS_0.BackColor = System.Drawing.SystemColors.Window
        Me._SHALLOWS_0.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._SHALLOWS_0, "_SHALLOWS_0")
        Me._SHALLOWS_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHALLOWS.SetIndex(Me._SHALLOWS_0, CType(0, Short))
        Me._SHALLOWS_0.Name = "_SHALLOWS_0"
        '
        '_SHALLOWL_0
        '
        Me._SHALLOWL_0.AcceptsReturn = True
        Me._SHALLOWL_0.BackColor = System.Drawing.SystemColors.Window
        Me._SHALLOWL_0.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._SHALLOWL_0, "_SHALLOWL_0")
        Me._SHALLOWL_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHALLOWL.SetIndex(Me._SHALLOWL_0, CType(0, Short))
        Me._SHALLOWL_0.Name = "_SHALLOWL_0"
        '
        '_SHALLOWV_0
        '
        Me._SHALLOWV_0.BackColor = System.Drawing.SystemColors.Window
        Me._SHALLOWV_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._SHALLOWV_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me._SHALLOWV_0, "_SHALLOWV_0")
        Me._SHALLOWV_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHALLOWV.SetIndex(Me._SHALLOWV_0, CType(0, Short))
        Me._SHALLOWV_0.Name = "_SHALLOWV_0"
        '
        '_ShallowConc_0
        '
        Me._ShallowConc_0.BackColor = System.Drawing.Color.Linen
        Me._ShallowConc_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ShallowConc.SetIndex(Me._ShallowConc_0, CType(0, Short))
        resources.ApplyResources(Me._ShallowConc_0, "_ShallowConc_0")
        Me._ShallowConc_0.Name = "_ShallowConc_0"
        '
        '_ShallowConc_1
        '
        Me._ShallowConc_1.BackColor = System.Drawing.Color.Linen
        Me._ShallowConc_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ShallowConc.SetIndex(Me._ShallowConc_1, CType(1, Short))
        resources.ApplyResources(Me._ShallowConc_1, "_ShallowConc_1")
        Me._ShallowConc_1.Name = "_ShallowConc_1"
        '
        '_ShallowConc_2
        '
        Me._ShallowConc_2.BackColor = System.Drawing.Color.Linen
        Me._ShallowConc_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ShallowConc.SetIndex(Me._ShallowConc_2, CType(2, Short))
        resources.ApplyResources(Me._ShallowConc_2, "_ShallowConc_2")
        Me._ShallowConc_2.Name = "_ShallowConc_2"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Name = "Label13"
        '
        '_Label10_8
        '
        resources.ApplyResources(Me._Label10_8, "_Label10_8")
        Me._Label10_8.BackColor = System.Drawing.Color.Transparent
        Me._Label10_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label10_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.SetIndex(Me._Label10_8, CType(8, Short))
        Me._Label10_8.Name = "_Label10_8"
        '
        '_Label10_7
        '
        resources.ApplyResources(Me._Label10_7, "_Label10_7")
        Me._Label10_7.BackColor = System.Drawing.Color.Transparent
        Me._Label10_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label10_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.SetIndex(Me._Label10_7, CType(7, Short))
        Me._Label10_7.Name = "_Label10_7"
        '
        '_Label10_6
        '
        resources.ApplyResources(Me._Label10_6, "_Label10_6")
        Me._Label10_6.BackColor = System.Drawing.Color.Transparent
        Me._Label10_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label10_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.SetIndex(Me._Label10_6, CType(6, Short))
        Me._Label10_6.Name = "_Label10_6"
        '
        'Label_ShallowFlowLength
        '
        resources.ApplyResources(Me.Label_ShallowFlowLength, "Label_ShallowFlowLength")
        Me.Label_ShallowFlowLength.BackColor = System.Drawing.Color.Transparent
        Me.Label_ShallowFlowLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_ShallowFlowLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_ShallowFlowLength.Name = "Label_ShallowFlowLength"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Name = "Label6"
        '
        '_Label7_0
        '
        resources.ApplyResources(Me._Label7_0, "_Label7_0")
        Me._Label7_0.BackColor = System.Drawing.Color.Transparent
        Me._Label7_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label7_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.SetIndex(Me._Label7_0, CType(0, Short))
        Me._Label7_0.Name = "_Label7_0"
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me._LookUpBut_0)
        Me.Frame1.Controls.Add(Me._SHEETP2_2)
        Me.Frame1.Controls.Add(Me._SHEETN_2)
        Me.Frame1.Controls.Add(Me._SHEETL_2)
        Me.Frame1.Controls.Add(Me._SHEETS_2)
        Me.Frame1.Controls.Add(Me._SHEETS_1)
        Me.Frame1.Controls.Add(Me._SHEETP2_1)
        Me.Frame1.Controls.Add(Me._SHEETL_1)
        Me.Frame1.Controls.Add(Me._SHEETN_1)
        Me.Frame1.Controls.Add(Me._SHEETN_0)
        Me.Frame1.Controls.Add(Me._SHEETL_0)
        Me.Frame1.Controls.Add(Me._SHEETP2_0)
        Me.Frame1.Controls.Add(Me._SHEETS_0)
        Me.Frame1.Controls.Add(Me._SheetFlow_0)
        Me.Frame1.Controls.Add(Me._SheetFlow_1)
        Me.Frame1.Controls.Add(Me._SheetFlow_2)
        Me.Frame1.Controls.Add(Me.Label11)
        Me.Frame1.Controls.Add(Me._Label10_2)
        Me.Frame1.Controls.Add(Me._Label10_1)
        Me.Frame1.Controls.Add(Me._Label10_0)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.Label_SheetFlowLength)
        Me.Frame1.Controls.Add(Me.Label_2Yr24HrRain)
        Me.Frame1.Controls.Add(Me.Label4)
        resources.ApplyResources(Me.Frame1, "Frame1")
        Me.Frame1.ForeColor = System.Drawing.Color.DarkBlue
        Me.Frame1.Name = "Frame1"
        Me.Frame1.TabStop = False
        '
        '_LookUpBut_0
        '
        Me._LookUpBut_0.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me._LookUpBut_0.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me._LookUpBut_0, "_LookUpBut_0")
        Me.LookUpBut.SetIndex(Me._LookUpBut_0, CType(0, Short))
        Me._LookUpBut_0.Name = "_LookUpBut_0"
        '
        '_SHEETP2_2
        '
        Me._SHEETP2_2.AcceptsReturn = True
        Me._SHEETP2_2.BackColor = System.Drawing.SystemColors.Window
        Me._SHEETP2_2.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._SHEETP2_2, "_SHEETP2_2")
        Me._SHEETP2_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHEETP2.SetIndex(Me._SHEETP2_2, CType(2, Short))
        Me._SHEETP2_2.Name = "_SHEETP2_2"
        '
        '_SHEETN_2
        '
        Me._SHEETN_2.BackColor = System.Drawing.SystemColors.Window
        Me._SHEETN_2.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me._SHEETN_2, "_SHEETN_2")
        Me._SHEETN_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHEETN.SetIndex(Me._SHEETN_2, CType(2, Short))
        Me._SHEETN_2.Name = "_SHEETN_2"
        '
        '_SHEETL_2
        '
        Me._SHEETL_2.AcceptsReturn = True
        Me._SHEETL_2.BackColor = System.Drawing.SystemColors.Window
        Me._SHEETL_2.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._SHEETL_2, "_SHEETL_2")
        Me._SHEETL_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHEETL.SetIndex(Me._SHEETL_2, CType(2, Short))
        Me._SHEETL_2.Name = "_SHEETL_2"
        '
        '_SHEETS_2
        '
        Me._SHEETS_2.AcceptsReturn = True
        Me._SHEETS_2.BackColor = System.Drawing.SystemColors.Window
        Me._SHEETS_2.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._SHEETS_2, "_SHEETS_2")
        Me._SHEETS_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHEETS.SetIndex(Me._SHEETS_2, CType(2, Short))
        Me._SHEETS_2.Name = "_SHEETS_2"
        '
        '_SHEETS_1
        '
        Me._SHEETS_1.AcceptsReturn = True
        Me._SHEETS_1.BackColor = System.Drawing.SystemColors.Window
        Me._SHEETS_1.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._SHEETS_1, "_SHEETS_1")
        Me._SHEETS_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHEETS.SetIndex(Me._SHEETS_1, CType(1, Short))
        Me._SHEETS_1.Name = "_SHEETS_1"
        '
        '_SHEETP2_1
        '
        Me._SHEETP2_1.AcceptsReturn = True
        Me._SHEETP2_1.BackColor = System.Drawing.SystemColors.Window
        Me._SHEETP2_1.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._SHEETP2_1, "_SHEETP2_1")
        Me._SHEETP2_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHEETP2.SetIndex(Me._SHEETP2_1, CType(1, Short))
        Me._SHEETP2_1.Name = "_SHEETP2_1"
        '
        '_SHEETL_1
        '
        Me._SHEETL_1.AcceptsReturn = True
        Me._SHEETL_1.BackColor = System.Drawing.SystemColors.Window
        Me._SHEETL_1.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._SHEETL_1, "_SHEETL_1")
        Me._SHEETL_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHEETL.SetIndex(Me._SHEETL_1, CType(1, Short))
        Me._SHEETL_1.Name = "_SHEETL_1"
        '
        '_SHEETN_1
        '
        Me._SHEETN_1.BackColor = System.Drawing.SystemColors.Window
        Me._SHEETN_1.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me._SHEETN_1, "_SHEETN_1")
        Me._SHEETN_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHEETN.SetIndex(Me._SHEETN_1, CType(1, Short))
        Me._SHEETN_1.Name = "_SHEETN_1"
        '
        '_SHEETN_0
        '
        Me._SHEETN_0.BackColor = System.Drawing.SystemColors.Window
        Me._SHEETN_0.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me._SHEETN_0, "_SHEETN_0")
        Me._SHEETN_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHEETN.SetIndex(Me._SHEETN_0, CType(0, Short))
        Me._SHEETN_0.Name = "_SHEETN_0"
        '
        '_SHEETL_0
        '
        Me._SHEETL_0.AcceptsReturn = True
        Me._SHEETL_0.BackColor = System.Drawing.SystemColors.Window
        Me._SHEETL_0.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._SHEETL_0, "_SHEETL_0")
        Me._SHEETL_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHEETL.SetIndex(Me._SHEETL_0, CType(0, Short))
        Me._SHEETL_0.Name = "_SHEETL_0"
        '
        '_SHEETP2_0
        '
        Me._SHEETP2_0.AcceptsReturn = True
        Me._SHEETP2_0.BackColor = System.Drawing.SystemColors.Window
        Me._SHEETP2_0.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._SHEETP2_0, "_SHEETP2_0")
        Me._SHEETP2_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHEETP2.SetIndex(Me._SHEETP2_0, CType(0, Short))
        Me._SHEETP2_0.Name = "_SHEETP2_0"
        '
        '_SHEETS_0
        '
        Me._SHEETS_0.AcceptsReturn = True
        Me._SHEETS_0.BackColor = System.Drawing.SystemColors.Window
        Me._SHEETS_0.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._SHEETS_0, "_SHEETS_0")
        Me._SHEETS_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SHEETS.SetIndex(Me._SHEETS_0, CType(0, Short))
        Me._SHEETS_0.Name = "_SHEETS_0"
        '
        '_SheetFlow_0
        '
        Me._SheetFlow_0.BackColor = System.Drawing.Color.Linen
        Me._SheetFlow_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SheetFlow.SetIndex(Me._SheetFlow_0, CType(0, Short))
        resources.ApplyResources(Me._SheetFlow_0, "_SheetFlow_0")
        Me._SheetFlow_0.Name = "_SheetFlow_0"
        '
        '_SheetFlow_1
        '
        Me._SheetFlow_1.BackColor = System.Drawing.Color.Linen
        Me._SheetFlow_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SheetFlow.SetIndex(Me._SheetFlow_1, CType(1, Short))
        resources.ApplyResources(Me._SheetFlow_1, "_SheetFlow_1")
        Me._SheetFlow_1.Name = "_SheetFlow_1"
        '
        '_SheetFlow_2
        '
        Me._SheetFlow_2.BackColor = System.Drawing.Color.Linen
        Me._SheetFlow_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SheetFlow.SetIndex(Me._SheetFlow_2, CType(2, Short))
        resources.ApplyResources(Me._SheetFlow_2, "_SheetFlow_2")
        Me._SheetFlow_2.Name = "_SheetFlow_2"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Name = "Label11"
        '
        '_Label10_2
        '
        resources.ApplyResources(Me._Label10_2, "_Label10_2")
        Me._Label10_2.BackColor = System.Drawing.Color.Transparent
        Me._Label10_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label10_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.SetIndex(Me._Label10_2, CType(2, Short))
        Me._Label10_2.Name = "_Label10_2"
        '
        '_Label10_1
        '
        resources.ApplyResources(Me._Label10_1, "_Label10_1")
        Me._Label10_1.BackColor = System.Drawing.Color.Transparent
        Me._Label10_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label10_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.SetIndex(Me._Label10_1, CType(1, Short))
        Me._Label10_1.Name = "_Label10_1"
        '
        '_Label10_0
        '
        resources.ApplyResources(Me._Label10_0, "_Label10_0")
        Me._Label10_0.BackColor = System.Drawing.Color.Transparent
        Me._Label10_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label10_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.SetIndex(Me._Label10_0, CType(0, Short))
        Me._Label10_0.Name = "_Label10_0"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Name = "Label1"
        '
        'Label_SheetFlowLength
        '
        resources.ApplyResources(Me.Label_SheetFlowLength, "Label_SheetFlowLength")
        Me.Label_SheetFlowLength.BackColor = System.Drawing.Color.Transparent
        Me.Label_SheetFlowLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_SheetFlowLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_SheetFlowLength.Name = "Label_SheetFlowLength"
        '
        'Label_2Yr24HrRain
        '
        resources.ApplyResources(Me.Label_2Yr24HrRain, "Label_2Yr24HrRain")
        Me.Label_2Yr24HrRain.BackColor = System.Drawing.Color.Transparent
        Me.Label_2Yr24HrRain.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_2Yr24HrRain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_2Yr24HrRain.Name = "Label_2Yr24HrRain"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Name = "Label4"
        '
        'TCPANEL
        '
        Me.TCPANEL.BackColor = System.Drawing.Color.Linen
        Me.TCPANEL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.TCPANEL, "TCPANEL")
        Me.TCPANEL.Name = "TCPANEL"
        '
        'CHANNELPANEL
        '
        Me.CHANNELPANEL.BackColor = System.Drawing.Color.Linen
        Me.CHANNELPANEL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.CHANNELPANEL, "CHANNELPANEL")
        Me.CHANNELPANEL.Name = "CHANNELPANEL"
        '
        'SHALLOWPANEL
        '
        Me.SHALLOWPANEL.BackColor = System.Drawing.Color.Linen
        Me.SHALLOWPANEL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SHALLOWPANEL, "SHALLOWPANEL")
        Me.SHALLOWPANEL.Name = "SHALLOWPANEL"
        '
        'SHEETPANEL
        '
        Me.SHEETPANEL.BackColor = System.Drawing.Color.Linen
        Me.SHEETPANEL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SHEETPANEL, "SHEETPANEL")
        Me.SHEETPANEL.Name = "SHEETPANEL"
        '
        'TR55
        '
        Me.AcceptButton = Me.COMPUTEBUT
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.EXITBUT
        Me.Controls.Add(Me.HELPBUT)
        Me.Controls.Add(Me.COMPUTEBUT)
        Me.Controls.Add(Me.PRINTBut)
        Me.Controls.Add(Me.EXITBUT)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.TCPANEL)
        Me.Controls.Add(Me.CHANNELPANEL)
        Me.Controls.Add(Me.SHALLOWPANEL)
        Me.Controls.Add(Me.SHEETPANEL)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TR55"
        Me.ShowInTaskbar = False
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.CHANNELA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CHANNELL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CHANNELN, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CHANNELS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CHANNELW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChannelFlow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpBut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SHALLOWL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SHALLOWS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SHALLOWV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SHEETL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SHEETN, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SHEETP2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SHEETS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ShallowConc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SheetFlow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
