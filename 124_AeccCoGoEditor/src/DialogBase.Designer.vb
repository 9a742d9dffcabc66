Partial Class DialogBase
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim componentResources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogBase))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.GridDownButton = New System.Windows.Forms.ToolStripButton
        Me.GridReverseButton = New System.Windows.Forms.ToolStripButton
        Me.GridUpButton = New System.Windows.Forms.ToolStripButton
        Me.GridCalculatorButton = New System.Windows.Forms.ToolStripButton
        Me.GridPickPointsButton = New System.Windows.Forms.ToolStripButton
        Me.GridToolStrip = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.GridPickLocationsButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ZoomDropDownList = New System.Windows.Forms.ToolStripSplitButton
        Me.ZoomRowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ZoomExtentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ZoomInDrawingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PanButton = New System.Windows.Forms.ToolStripButton
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn
        Me.DataGridViewImageColumn2 = New System.Windows.Forms.DataGridViewImageColumn
        Me.DataGridViewImageColumn3 = New System.Windows.Forms.DataGridViewImageColumn
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.InsertMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DuplicateMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenButton = New System.Windows.Forms.ToolStripButton
        Me.CreateFromPolyline = New System.Windows.Forms.ToolStripButton
        Me.NewButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.SaveButton = New System.Windows.Forms.ToolStripButton
        Me.TraverseToolStrip = New System.Windows.Forms.ToolStrip
        Me.UpdatePolyline = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.SaveAsButton = New System.Windows.Forms.ToolStripButton
        Me.SettingsButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.AdjustementDropDownList = New System.Windows.Forms.ToolStripComboBox
        Me.CheckButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.AddTraverseAsPolylineButton = New System.Windows.Forms.ToolStripButton
        Me.AddCOGOPointsButton = New System.Windows.Forms.ToolStripButton
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.ExpandCollapseButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.HelpButtonX = New System.Windows.Forms.Button
        Me.ScaleRotateDataGridView = New AeccCoGoEditor.EnterAsTabDataGrid
        Me.ScaleCheckBox = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Direction1Column = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PickDir1 = New System.Windows.Forms.DataGridViewImageColumn
        Me.Direction2Column = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PickDir2 = New System.Windows.Forms.DataGridViewImageColumn
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dataGridPoints = New AeccCoGoEditor.EnterAsTabDataGrid
        Me.TraverseControlLabel = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PointNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PointPoint = New System.Windows.Forms.DataGridViewImageColumn
        Me.EastingColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.NorthingColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PickLocation = New System.Windows.Forms.DataGridViewImageColumn
        Me.gridTraverseData = New AeccCoGoEditor.NumberedDataGrid
        Me.CodeColumn = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.AngleColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DistanceColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.RadiusColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DeltaColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DescriptionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.HoldColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.GridToolStrip.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.TraverseToolStrip.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.ScaleRotateDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataGridPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridTraverseData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridDownButton
        '
        Me.GridDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GridDownButton.Image = CType(componentResources.GetObject("GridDownButton.Image"), System.Drawing.Image)
        Me.GridDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GridDownButton.Name = "GridDownButton"
        Me.GridDownButton.Size = New System.Drawing.Size(23, 22)
        Me.GridDownButton.Text = "ToolStripButton3"
        Me.GridDownButton.ToolTipText = My.Resources.Resources.AECCTRT_STR_MOVE_SELECTION_DOWN
        '
        'GridReverseButton
        '
        Me.GridReverseButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GridReverseButton.Image = CType(componentResources.GetObject("GridReverseButton.Image"), System.Drawing.Image)
        Me.GridReverseButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GridReverseButton.Name = "GridReverseButton"
        Me.GridReverseButton.Size = New System.Drawing.Size(23, 22)
        Me.GridReverseButton.Text = "ToolStripButton4"
        Me.GridReverseButton.ToolTipText = My.Resources.Resources.AECCTRT_STR_REVERSE_DIRECTION_OF_SELECTED_SIDES
        '
        'GridUpButton
        '
        Me.GridUpButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GridUpButton.Image = CType(componentResources.GetObject("GridUpButton.Image"), System.Drawing.Image)
        Me.GridUpButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GridUpButton.Name = "GridUpButton"
        Me.GridUpButton.Size = New System.Drawing.Size(23, 22)
        Me.GridUpButton.Text = "ToolStripButton2"
        Me.GridUpButton.ToolTipText = My.Resources.Resources.AECCTRT_STR_MOVE_SELECTION_UP
        '
        'GridCalculatorButton
        '
        Me.GridCalculatorButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GridCalculatorButton.Image = CType(componentResources.GetObject("GridCalculatorButton.Image"), System.Drawing.Image)
        Me.GridCalculatorButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GridCalculatorButton.Name = "GridCalculatorButton"
        Me.GridCalculatorButton.Size = New System.Drawing.Size(23, 22)
        Me.GridCalculatorButton.Text = "ToolStripButton5"
        Me.GridCalculatorButton.ToolTipText = My.Resources.Resources.AECCTRT_STR_CURVE_CALCULATOR
        '
        'GridPickPointsButton
        '
        Me.GridPickPointsButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GridPickPointsButton.Image = CType(componentResources.GetObject("GridPickPointsButton.Image"), System.Drawing.Image)
        Me.GridPickPointsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GridPickPointsButton.Name = "GridPickPointsButton"
        Me.GridPickPointsButton.Size = New System.Drawing.Size(23, 22)
        Me.GridPickPointsButton.Text = "ToolStripButton4"
        Me.GridPickPointsButton.ToolTipText = My.Resources.Resources.AECCTRT_STR_PICK_COGO_POINTS_IN_DRAWING
        '
        'GridToolStrip
        '
        Me.GridToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.GridToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GridUpButton, Me.GridDownButton, Me.GridReverseButton, Me.ToolStripSeparator2, Me.GridPickPointsButton, Me.GridPickLocationsButton, Me.ToolStripSeparator4, Me.GridCalculatorButton, Me.ToolStripSeparator5, Me.ZoomDropDownList, Me.PanButton})
        Me.GridToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.GridToolStrip.Name = "GridToolStrip"
        Me.GridToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.GridToolStrip.Size = New System.Drawing.Size(744, 25)
        Me.GridToolStrip.TabIndex = 5
        Me.GridToolStrip.Text = "GridToolStrip"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'GridPickLocationsButton
        '
        Me.GridPickLocationsButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GridPickLocationsButton.Image = CType(componentResources.GetObject("GridPickLocationsButton.Image"), System.Drawing.Image)
        Me.GridPickLocationsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GridPickLocationsButton.Name = "GridPickLocationsButton"
        Me.GridPickLocationsButton.Size = New System.Drawing.Size(23, 22)
        Me.GridPickLocationsButton.Text = "ToolStripButton2"
        Me.GridPickLocationsButton.ToolTipText = My.Resources.Resources.AECCTRT_STR_SELECT_LOCATIONS_IN_DRAWING_FOR_DIRECTION_DISTANCE
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ZoomDropDownList
        '
        Me.ZoomDropDownList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZoomDropDownList.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZoomRowToolStripMenuItem, Me.ZoomExtentsToolStripMenuItem, Me.ZoomInDrawingToolStripMenuItem})
        Me.ZoomDropDownList.Image = CType(componentResources.GetObject("ZoomDropDownList.Image"), System.Drawing.Image)
        Me.ZoomDropDownList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ZoomDropDownList.Name = "ZoomDropDownList"
        Me.ZoomDropDownList.Size = New System.Drawing.Size(32, 22)
        Me.ZoomDropDownList.Text = "ToolStripSplitButton1"
        '
        'ZoomRowToolStripMenuItem
        '
        Me.ZoomRowToolStripMenuItem.Image = CType(componentResources.GetObject("ZoomRowToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ZoomRowToolStripMenuItem.Name = "ZoomRowToolStripMenuItem"
        Me.ZoomRowToolStripMenuItem.Size = New System.Drawing.Size(211, 24)
        Me.ZoomRowToolStripMenuItem.Text = My.Resources.Resources.AECCTRT_STR_ZOOM_TO_SELECTION
        Me.ZoomRowToolStripMenuItem.ToolTipText = My.Resources.Resources.AECCTRT_STR_ZOOM_TO_EXTENTS_OF_SELECTED_SIDES
        '
        'ZoomExtentsToolStripMenuItem
        '
        Me.ZoomExtentsToolStripMenuItem.Image = CType(componentResources.GetObject("ZoomExtentsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ZoomExtentsToolStripMenuItem.Name = "ZoomExtentsToolStripMenuItem"
        Me.ZoomExtentsToolStripMenuItem.Size = New System.Drawing.Size(211, 24)
        Me.ZoomExtentsToolStripMenuItem.Text = My.Resources.Resources.AECCTRT_STR_ZOOM_EXTENTS
        Me.ZoomExtentsToolStripMenuItem.ToolTipText = My.Resources.Resources.AECCTRT_STR_ZOOM_TO_EXTENTS_OF_TRAVERSE
        '
        'ZoomInDrawingToolStripMenuItem
        '
        Me.ZoomInDrawingToolStripMenuItem.Image = CType(componentResources.GetObject("ZoomInDrawingToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ZoomInDrawingToolStripMenuItem.Name = "ZoomInDrawingToolStripMenuItem"
        Me.ZoomInDrawingToolStripMenuItem.Size = New System.Drawing.Size(211, 24)
        Me.ZoomInDrawingToolStripMenuItem.Text = My.Resources.Resources.AECCTRT_STR_ZOOM_IN_DRAWING
        Me.ZoomInDrawingToolStripMenuItem.ToolTipText = My.Resources.Resources.AECCTRT_STR_ZOOM_IN_DRAWING
        '
        'PanButton
        '
        Me.PanButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PanButton.Image = My.Resources.Resources.panToSource
        Me.PanButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PanButton.Name = "PanButton"
        Me.PanButton.Size = New System.Drawing.Size(23, 22)
        Me.PanButton.Text = "ToolStripButton1"
        Me.PanButton.ToolTipText = My.Resources.Resources.AECCTRT_STR_PAN_TO_SELECTION
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
        Me.DataGridViewImageColumn1.DividerWidth = 1
        Me.DataGridViewImageColumn1.FillWeight = 65.85641!
        Me.DataGridViewImageColumn1.HeaderText = ""
        Me.DataGridViewImageColumn1.Image = CType(componentResources.GetObject("DataGridViewImageColumn1.Image"), System.Drawing.Image)
        Me.DataGridViewImageColumn1.MinimumWidth = 22
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewImageColumn1.ToolTipText = My.Resources.Resources.AECCTRT_STR_PICK_POINTS_IN_DRAWING_TO_ESTABLISH_DISTANCE
        '
        'DataGridViewImageColumn2
        '
        Me.DataGridViewImageColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
        Me.DataGridViewImageColumn2.DividerWidth = 1
        Me.DataGridViewImageColumn2.FillWeight = 65.85641!
        Me.DataGridViewImageColumn2.HeaderText = ""
        Me.DataGridViewImageColumn2.Image = CType(componentResources.GetObject("DataGridViewImageColumn2.Image"), System.Drawing.Image)
        Me.DataGridViewImageColumn2.MinimumWidth = 22
        Me.DataGridViewImageColumn2.Name = "DataGridViewImageColumn2"
        Me.DataGridViewImageColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewImageColumn2.ToolTipText = My.Resources.Resources.AECCTRT_STR_PICK_POINTS_IN_DRAWING_TO_ESTABLISH_DISTANCE
        '
        'DataGridViewImageColumn3
        '
        Me.DataGridViewImageColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
        Me.DataGridViewImageColumn3.FillWeight = 65.85641!
        Me.DataGridViewImageColumn3.HeaderText = ""
        Me.DataGridViewImageColumn3.Image = CType(componentResources.GetObject("DataGridViewImageColumn3.Image"), System.Drawing.Image)
        Me.DataGridViewImageColumn3.MinimumWidth = 22
        Me.DataGridViewImageColumn3.Name = "DataGridViewImageColumn3"
        Me.DataGridViewImageColumn3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewImageColumn3.ToolTipText = My.Resources.Resources.AECCTRT_STR_PICK_POINTS_IN_DRAWING_TO_ESTABLISH_DISTANCE
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InsertMenuItem, Me.DeleteMenuItem, Me.DuplicateMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.ShowImageMargin = False
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(155, 76)
        '
        'InsertMenuItem
        '
        Me.InsertMenuItem.Name = "InsertMenuItem"
        Me.InsertMenuItem.Size = New System.Drawing.Size(154, 24)
        Me.InsertMenuItem.Text = My.Resources.Resources.AECCTRT_STR_INSERT_ROW
        '
        'DeleteMenuItem
        '
        Me.DeleteMenuItem.Name = "DeleteMenuItem"
        Me.DeleteMenuItem.Size = New System.Drawing.Size(154, 24)
        Me.DeleteMenuItem.Text = My.Resources.Resources.AECCTRT_STR_DELETE_ROW
        '
        'DuplicateMenuItem
        '
        Me.DuplicateMenuItem.Name = "DuplicateMenuItem"
        Me.DuplicateMenuItem.Size = New System.Drawing.Size(154, 24)
        Me.DuplicateMenuItem.Text = My.Resources.Resources.AECCTRT_STR_DUPLICATE_ROW
        '
        'OpenButton
        '
        Me.OpenButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenButton.Image = CType(componentResources.GetObject("OpenButton.Image"), System.Drawing.Image)
        Me.OpenButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenButton.Name = "OpenButton"
        Me.OpenButton.Size = New System.Drawing.Size(23, 24)
        Me.OpenButton.ToolTipText = My.Resources.Resources.AECCTRT_STR_LOAD_TRAVERSE_FROM_FILE
        '
        'CreateFromPolyline
        '
        Me.CreateFromPolyline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CreateFromPolyline.Image = CType(componentResources.GetObject("CreateFromPolyline.Image"), System.Drawing.Image)
        Me.CreateFromPolyline.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CreateFromPolyline.Name = "CreateFromPolyline"
        Me.CreateFromPolyline.Size = New System.Drawing.Size(23, 24)
        Me.CreateFromPolyline.ToolTipText = My.Resources.Resources.AECCTRT_STR_LOAD_TRAVERSE_FROM_POLYLINE
        '
        'NewButton
        '
        Me.NewButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewButton.Image = CType(componentResources.GetObject("NewButton.Image"), System.Drawing.Image)
        Me.NewButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewButton.Name = "NewButton"
        Me.NewButton.Size = New System.Drawing.Size(23, 24)
        Me.NewButton.ToolTipText = My.Resources.Resources.AECCTRT_STR_NEW_TRAVERSE
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 27)
        '
        'SaveButton
        '
        Me.SaveButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveButton.Image = CType(componentResources.GetObject("SaveButton.Image"), System.Drawing.Image)
        Me.SaveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(23, 24)
        Me.SaveButton.ToolTipText = My.Resources.Resources.AECCTRT_STR_SAVE_TRAVERSE_TO_FILE
        '
        'TraverseToolStrip
        '
        Me.TraverseToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TraverseToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewButton, Me.OpenButton, Me.CreateFromPolyline, Me.UpdatePolyline, Me.ToolStripSeparator6, Me.SaveButton, Me.SaveAsButton, Me.ToolStripSeparator3, Me.SettingsButton, Me.ToolStripSeparator1, Me.AdjustementDropDownList, Me.CheckButton, Me.ToolStripSeparator7, Me.AddTraverseAsPolylineButton, Me.AddCOGOPointsButton})
        Me.TraverseToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.TraverseToolStrip.Name = "TraverseToolStrip"
        Me.TraverseToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TraverseToolStrip.Size = New System.Drawing.Size(752, 27)
        Me.TraverseToolStrip.TabIndex = 26
        Me.TraverseToolStrip.Text = "ToolStrip1"
        '
        'UpdatePolyline
        '
        Me.UpdatePolyline.CheckOnClick = True
        Me.UpdatePolyline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.UpdatePolyline.Image = CType(componentResources.GetObject("UpdatePolyline.Image"), System.Drawing.Image)
        Me.UpdatePolyline.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.UpdatePolyline.Name = "UpdatePolyline"
        Me.UpdatePolyline.Size = New System.Drawing.Size(23, 24)
        Me.UpdatePolyline.ToolTipText = My.Resources.Resources.AECCTRT_STR_UPDATE_POLYLINE_TRAVERSE_LOADED_FROM
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 27)
        '
        'SaveAsButton
        '
        Me.SaveAsButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveAsButton.Image = CType(componentResources.GetObject("SaveAsButton.Image"), System.Drawing.Image)
        Me.SaveAsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveAsButton.Name = "SaveAsButton"
        Me.SaveAsButton.Size = New System.Drawing.Size(23, 24)
        Me.SaveAsButton.ToolTipText = My.Resources.Resources.AECCTRT_STR_SAVE_TRAVERSE_TO_FILE_AS
        '
        'SettingsButton
        '
        Me.SettingsButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SettingsButton.Image = CType(componentResources.GetObject("SettingsButton.Image"), System.Drawing.Image)
        Me.SettingsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SettingsButton.Name = "SettingsButton"
        Me.SettingsButton.Size = New System.Drawing.Size(23, 24)
        Me.SettingsButton.ToolTipText = My.Resources.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR_SETTINGS
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 27)
        '
        'AdjustementDropDownList
        '
        Me.AdjustementDropDownList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AdjustementDropDownList.DropDownWidth = 300
        Me.AdjustementDropDownList.Name = "AdjustementDropDownList"
        Me.AdjustementDropDownList.Size = New System.Drawing.Size(220, 27)
        Me.AdjustementDropDownList.ToolTipText = My.Resources.Resources.AECCTRT_STR_ADJUSTMENT_BALANCE_RULES
        '
        'CheckButton
        '
        Me.CheckButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CheckButton.Image = CType(componentResources.GetObject("CheckButton.Image"), System.Drawing.Image)
        Me.CheckButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CheckButton.Name = "CheckButton"
        Me.CheckButton.Size = New System.Drawing.Size(23, 24)
        Me.CheckButton.ToolTipText = My.Resources.Resources.AECCTRT_STR_DISPLAY_TRAVERSE_CLOSURE_AND_ADJUSTMENT_REPORTS
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 27)
        '
        'AddTraverseAsPolylineButton
        '
        Me.AddTraverseAsPolylineButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddTraverseAsPolylineButton.Image = CType(componentResources.GetObject("AddTraverseAsPolylineButton.Image"), System.Drawing.Image)
        Me.AddTraverseAsPolylineButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddTraverseAsPolylineButton.Name = "AddTraverseAsPolylineButton"
        Me.AddTraverseAsPolylineButton.Size = New System.Drawing.Size(23, 24)
        Me.AddTraverseAsPolylineButton.ToolTipText = My.Resources.Resources.AECCTRT_STR_CREATE_POLYLINE_FROM_TRAVERSE
        '
        'AddCOGOPointsButton
        '
        Me.AddCOGOPointsButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddCOGOPointsButton.Image = CType(componentResources.GetObject("AddCOGOPointsButton.Image"), System.Drawing.Image)
        Me.AddCOGOPointsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddCOGOPointsButton.Name = "AddCOGOPointsButton"
        Me.AddCOGOPointsButton.Size = New System.Drawing.Size(23, 24)
        Me.AddCOGOPointsButton.ToolTipText = My.Resources.Resources.AECCTRT_STR_ADD_COGO_POINTS_TO_DRAWING
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 31)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.AllowDrop = True
        Me.SplitContainer1.Panel1.AutoScroll = True
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.SplitContainer1.Panel1.Controls.Add(Me.ScaleRotateDataGridView)
        Me.SplitContainer1.Panel1.Controls.Add(Me.dataGridPoints)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.AllowDrop = True
        Me.SplitContainer1.Panel2.AutoScroll = True
        Me.SplitContainer1.Panel2.Controls.Add(Me.GridToolStrip)
        Me.SplitContainer1.Panel2.Controls.Add(Me.gridTraverseData)
        Me.SplitContainer1.Size = New System.Drawing.Size(744, 371)
        Me.SplitContainer1.SplitterDistance = 120
        Me.SplitContainer1.TabIndex = 27
        '
        'ExpandCollapseButton
        '
        Me.ExpandCollapseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExpandCollapseButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ExpandCollapseButton.Image = CType(componentResources.GetObject("ExpandCollapseButton.Image"), System.Drawing.Image)
        Me.ExpandCollapseButton.Location = New System.Drawing.Point(721, 3)
        Me.ExpandCollapseButton.Name = "ExpandCollapseButton"
        Me.ExpandCollapseButton.Size = New System.Drawing.Size(20, 18)
        Me.ExpandCollapseButton.TabIndex = 28
        Me.ExpandCollapseButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseButton.Location = New System.Drawing.Point(585, 411)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 29
        Me.CloseButton.Text = My.Resources.Resources.AECCTRT_STR_CLOSE
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 411)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(144, 23)
        Me.ProgressBar1.TabIndex = 30
        Me.ProgressBar1.Visible = False
        '
        'HelpButtonX
        '
        Me.HelpButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpButtonX.ForeColor = System.Drawing.SystemColors.ControlText
        Me.HelpButtonX.Location = New System.Drawing.Point(666, 411)
        Me.HelpButtonX.Name = "HelpButtonX"
        Me.HelpButtonX.Size = New System.Drawing.Size(75, 23)
        Me.HelpButtonX.TabIndex = 31
        Me.HelpButtonX.Text = My.Resources.Resources.AECCTRT_STR_HELP
        Me.HelpButtonX.UseVisualStyleBackColor = True
        '
        'ScaleRotateDataGridView
        '
        Me.ScaleRotateDataGridView.AllowUserToAddRows = False
        Me.ScaleRotateDataGridView.AllowUserToDeleteRows = False
        Me.ScaleRotateDataGridView.AllowUserToResizeRows = False
        Me.ScaleRotateDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScaleRotateDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ScaleRotateDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.ScaleRotateDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ScaleRotateDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ScaleCheckBox, Me.DataGridViewTextBoxColumn5, Me.Direction1Column, Me.PickDir1, Me.Direction2Column, Me.PickDir2, Me.DataGridViewTextBoxColumn6})
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ScaleRotateDataGridView.DefaultCellStyle = DataGridViewCellStyle17
        Me.ScaleRotateDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.ScaleRotateDataGridView.Margin = New System.Windows.Forms.Padding(0)
        Me.ScaleRotateDataGridView.MultiSelect = False
        Me.ScaleRotateDataGridView.Name = "ScaleRotateDataGridView"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ScaleRotateDataGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.ScaleRotateDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle19.ForeColor = System.Drawing.Color.Black
        Me.ScaleRotateDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle19
        Me.ScaleRotateDataGridView.ShowEditingIcon = False
        Me.ScaleRotateDataGridView.ShowRowErrors = False
        Me.ScaleRotateDataGridView.Size = New System.Drawing.Size(744, 46)
        Me.ScaleRotateDataGridView.TabIndex = 17
        '
        'ScaleCheckBox
        '
        Me.ScaleCheckBox.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ScaleCheckBox.FalseValue = "0"
        Me.ScaleCheckBox.HeaderText = My.Resources.Resources.AECCTRT_STR_SCALE_AND_ROTATE_OUTPUT
        Me.ScaleCheckBox.Name = "ScaleCheckBox"
        Me.ScaleCheckBox.ToolTipText = My.Resources.Resources.AECCTRT_STR_APPLY_SCALE_AND_ROTATION_TO_DIRECTION_AND_DISTANCE
        Me.ScaleCheckBox.TrueValue = "1"
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn5.HeaderText = My.Resources.Resources.AECCTRT_STR_SCALE_FACTOR
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn5.ToolTipText = My.Resources.Resources.AECCTRT_STR_SCALE_FACTOR
        '
        'Direction1Column
        '
        Me.Direction1Column.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Direction1Column.HeaderText = My.Resources.Resources.AECCTRT_STR_DIRECTION1
        Me.Direction1Column.Name = "Direction1Column"
        Me.Direction1Column.ToolTipText = My.Resources.Resources.AECCTRT_STR_ENTER_A_DIRECTION
        '
        'PickDir1
        '
        Me.PickDir1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
        Me.PickDir1.HeaderText = ""
        Me.PickDir1.Image = CType(componentResources.GetObject("PickDir1.Image"), System.Drawing.Image)
        Me.PickDir1.MinimumWidth = 22
        Me.PickDir1.Name = "PickDir1"
        Me.PickDir1.ToolTipText = My.Resources.Resources.AECCTRT_STR_PICK_TWO_POINTS_TO_SPECIFY_A_DIRECTION
        Me.PickDir1.Width = 22
        '
        'Direction2Column
        '
        Me.Direction2Column.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Direction2Column.HeaderText = My.Resources.Resources.AECCTRT_STR_DIRECTION2
        Me.Direction2Column.Name = "Direction2Column"
        Me.Direction2Column.ToolTipText = My.Resources.Resources.AECCTRT_STR_ENTER_A_DIRECTION
        '
        'PickDir2
        '
        Me.PickDir2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
        Me.PickDir2.HeaderText = ""
        Me.PickDir2.Image = CType(componentResources.GetObject("PickDir2.Image"), System.Drawing.Image)
        Me.PickDir2.MinimumWidth = 22
        Me.PickDir2.Name = "PickDir2"
        Me.PickDir2.ToolTipText = My.Resources.Resources.AECCTRT_STR_PICK_TWO_POINTS_TO_SPECIFY_SECOND_DIRECTION
        Me.PickDir2.Width = 22
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn6.HeaderText = My.Resources.Resources.AECCTRT_STR_ROTATION_ANGLE
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn6.ToolTipText = My.Resources.Resources.AECCTRT_STR_ENTER_ROTATION_ANGLE
        '
        'dataGridPoints
        '
        Me.dataGridPoints.AllowUserToAddRows = False
        Me.dataGridPoints.AllowUserToDeleteRows = False
        Me.dataGridPoints.AllowUserToResizeRows = False
        Me.dataGridPoints.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dataGridPoints.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle20.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle20.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle20.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle20.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dataGridPoints.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle20
        Me.dataGridPoints.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dataGridPoints.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TraverseControlLabel, Me.PointNameColumn, Me.PointPoint, Me.EastingColumn, Me.NorthingColumn, Me.PickLocation})
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dataGridPoints.DefaultCellStyle = DataGridViewCellStyle21
        Me.dataGridPoints.Location = New System.Drawing.Point(0, 47)
        Me.dataGridPoints.Margin = New System.Windows.Forms.Padding(0)
        Me.dataGridPoints.MultiSelect = False
        Me.dataGridPoints.Name = "dataGridPoints"
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle22.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle22.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle22.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle22.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle22.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dataGridPoints.RowHeadersDefaultCellStyle = DataGridViewCellStyle22
        Me.dataGridPoints.RowHeadersVisible = False
        DataGridViewCellStyle23.ForeColor = System.Drawing.Color.Black
        Me.dataGridPoints.RowsDefaultCellStyle = DataGridViewCellStyle23
        Me.dataGridPoints.ShowEditingIcon = False
        Me.dataGridPoints.ShowRowErrors = False
        Me.dataGridPoints.Size = New System.Drawing.Size(744, 75)
        Me.dataGridPoints.TabIndex = 15
        '
        'TraverseControlLabel
        '
        Me.TraverseControlLabel.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TraverseControlLabel.DefaultCellStyle = DataGridViewCellStyle24
        Me.TraverseControlLabel.FillWeight = 116.5714!
        Me.TraverseControlLabel.HeaderText = My.Resources.Resources.AECCTRT_STR_TRAVERSE_CONTROL
        Me.TraverseControlLabel.Name = "TraverseControlLabel"
        Me.TraverseControlLabel.ReadOnly = True
        Me.TraverseControlLabel.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TraverseControlLabel.ToolTipText = My.Resources.Resources.AECCTRT_STR_POINTS
        '
        'PointNameColumn
        '
        Me.PointNameColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PointNameColumn.FillWeight = 116.5714!
        Me.PointNameColumn.HeaderText = My.Resources.Resources.AECCTRT_STR_POINT_NAME_NUMBER
        Me.PointNameColumn.Name = "PointNameColumn"
        Me.PointNameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PointNameColumn.ToolTipText = My.Resources.Resources.AECCTRT_STR_ENTER_COGO_POINT_NAME_NUMBER_FOR_POB_POC
        '
        'PointPoint
        '
        Me.PointPoint.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
        Me.PointPoint.HeaderText = ""
        Me.PointPoint.Image = CType(componentResources.GetObject("PointPoint.Image"), System.Drawing.Image)
        Me.PointPoint.MinimumWidth = 22
        Me.PointPoint.Name = "PointPoint"
        Me.PointPoint.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PointPoint.ToolTipText = My.Resources.Resources.AECCTRT_STR_SELECT_COGO_POINT_IN_DRAWING_FOR_POB_POC
        Me.PointPoint.Width = 22
        '
        'EastingColumn
        '
        Me.EastingColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.EastingColumn.FillWeight = 116.5714!
        Me.EastingColumn.HeaderText = My.Resources.Resources.AECCTRT_STR_EASTINGX
        Me.EastingColumn.Name = "EastingColumn"
        Me.EastingColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.EastingColumn.ToolTipText = My.Resources.Resources.AECCTRT_STR_ENTER_EASTINGX
        '
        'NorthingColumn
        '
        Me.NorthingColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.NorthingColumn.HeaderText = My.Resources.Resources.AECCTRT_STR_NORTHINGY
        Me.NorthingColumn.Name = "NorthingColumn"
        Me.NorthingColumn.ToolTipText = My.Resources.Resources.AECCTRT_STR_ENTER_NORTHINGY
        '
        'PickLocation
        '
        Me.PickLocation.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
        Me.PickLocation.HeaderText = ""
        Me.PickLocation.Image = CType(componentResources.GetObject("PickLocation.Image"), System.Drawing.Image)
        Me.PickLocation.MinimumWidth = 22
        Me.PickLocation.Name = "PickLocation"
        Me.PickLocation.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PickLocation.ToolTipText = My.Resources.Resources.AECCTRT_STR_PICK_LOCATION_IN_DRAWING_FOR_POB_POC
        Me.PickLocation.Width = 22
        '
        'gridTraverseData
        '
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.gridTraverseData.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.gridTraverseData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridTraverseData.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.gridTraverseData.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.gridTraverseData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridTraverseData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CodeColumn, Me.AngleColumn, Me.DistanceColumn, Me.RadiusColumn, Me.DeltaColumn, Me.DescriptionColumn, Me.HoldColumn})
        Me.gridTraverseData.ContextMenuStrip = Me.ContextMenuStrip1
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(235, Byte), Integer))
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.gridTraverseData.DefaultCellStyle = DataGridViewCellStyle4
        Me.gridTraverseData.Location = New System.Drawing.Point(0, 28)
        Me.gridTraverseData.Name = "gridTraverseData"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.gridTraverseData.RowHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.gridTraverseData.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.Black
        Me.gridTraverseData.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.gridTraverseData.Size = New System.Drawing.Size(744, 219)
        Me.gridTraverseData.TabIndex = 4
        '
        'CodeColumn
        '
        Me.CodeColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.CodeColumn.FillWeight = 1.0!
        Me.CodeColumn.HeaderText = My.Resources.Resources.AECCTRT_STR_SIDE_TYPE
        Me.CodeColumn.Items.AddRange(New Object() {My.Resources.Resources.AECCTRT_STR_LINE, My.Resources.Resources.AECCTRT_STR_TANGENT_CURVE, My.Resources.Resources.AECCTRT_STR_CHORD_CURVE, My.Resources.Resources.AECCTRT_STR_RADIAL_CURVE, My.Resources.Resources.AECCTRT_STR_SIDE_SHOT})
        Me.CodeColumn.MinimumWidth = 70
        Me.CodeColumn.Name = "CodeColumn"
        Me.CodeColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CodeColumn.ToolTipText = My.Resources.Resources.AECCTRT_STR_SPECIFY_SIDE_TYPE
        '
        'AngleColumn
        '
        Me.AngleColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.AngleColumn.FillWeight = 64.02729!
        Me.AngleColumn.HeaderText = My.Resources.Resources.AECCTRT_STR_ANGLE_DIRECTION
        Me.AngleColumn.Name = "AngleColumn"
        Me.AngleColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.AngleColumn.ToolTipText = My.Resources.Resources.AECCTRT_STR_ENTER_ANGLE_DIRECTION_FOR_SIDE
        '
        'DistanceColumn
        '
        Me.DistanceColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DistanceColumn.FillWeight = 64.02729!
        Me.DistanceColumn.HeaderText = My.Resources.Resources.AECCTRT_STR_DISTANCE
        Me.DistanceColumn.Name = "DistanceColumn"
        Me.DistanceColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DistanceColumn.ToolTipText = My.Resources.Resources.AECCTRT_STR_SPECIFY_DISTANCE_OF_SIDE
        '
        'RadiusColumn
        '
        Me.RadiusColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.RadiusColumn.FillWeight = 55.91884!
        Me.RadiusColumn.HeaderText = My.Resources.Resources.AECCTRT_STR_RADIUS
        Me.RadiusColumn.Name = "RadiusColumn"
        Me.RadiusColumn.ToolTipText = My.Resources.Resources.AECCTRT_STR_ENTER_RADIUS_FOR_CURVES
        '
        'DeltaColumn
        '
        Me.DeltaColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DeltaColumn.HeaderText = My.Resources.Resources.AECCTRT_STR_DELTA_ANGLE
        Me.DeltaColumn.Name = "DeltaColumn"
        Me.DeltaColumn.ToolTipText = My.Resources.Resources.AECCTRT_STR_ENTER_DELTA_ANGLE_FOR_CURVES
        '
        'DescriptionColumn
        '
        Me.DescriptionColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DescriptionColumn.FillWeight = 64.02729!
        Me.DescriptionColumn.HeaderText = My.Resources.Resources.AECCTRT_STR_DESCRIPTION
        Me.DescriptionColumn.Name = "DescriptionColumn"
        Me.DescriptionColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DescriptionColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DescriptionColumn.ToolTipText = My.Resources.Resources.AECCTRT_STR_ENTER_RAW_DESCRIPTION
        '
        'HoldColumn
        '
        Me.HoldColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.HoldColumn.HeaderText = My.Resources.Resources.AECCTRT_STR_HOLD
        Me.HoldColumn.Name = "HoldColumn"
        Me.HoldColumn.ToolTipText = My.Resources.Resources.AECCTRT_STR_HOLD_DIRECTION_DISTANCE_ON_ADJUSTMENT
        Me.HoldColumn.Width = 35
        '
        'DialogBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(752, 448)
        Me.Controls.Add(Me.HelpButtonX)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ExpandCollapseButton)
        Me.Controls.Add(Me.TraverseToolStrip)
        Me.Controls.Add(Me.CloseButton)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Icon = CType(componentResources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(540, 400)
        Me.Name = "DialogBase"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = My.Resources.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR
        Me.GridToolStrip.ResumeLayout(False)
        Me.GridToolStrip.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.TraverseToolStrip.ResumeLayout(False)
        Me.TraverseToolStrip.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.ScaleRotateDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataGridPoints, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridTraverseData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
