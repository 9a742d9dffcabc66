<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dlg_Visibility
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Dlg_Visibility))
    Me.chkAutres = New System.Windows.Forms.RadioButton
    Me.chkBiDir = New System.Windows.Forms.RadioButton
    Me.cbxTypeRoute = New System.Windows.Forms.ComboBox
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.butSelBordG = New System.Windows.Forms.Button
    Me.tbxBordG = New System.Windows.Forms.TextBox
    Me.Label12 = New System.Windows.Forms.Label
    Me.chkBordSel = New System.Windows.Forms.RadioButton
    Me.chkPtCode = New System.Windows.Forms.RadioButton
    Me.tbxBordD = New System.Windows.Forms.TextBox
    Me.butSelBordD = New System.Windows.Forms.Button
    Me.cbxSurface = New System.Windows.Forms.ComboBox
    Me.Label5 = New System.Windows.Forms.Label
    Me.Label4 = New System.Windows.Forms.Label
    Me.Label3 = New System.Windows.Forms.Label
    Me.cbxAlignment = New System.Windows.Forms.ComboBox
    Me.Label2 = New System.Windows.Forms.Label
    Me.cbxCorridor = New System.Windows.Forms.ComboBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.GroupBox2 = New System.Windows.Forms.GroupBox
    Me.radParticulier = New System.Windows.Forms.RadioButton
    Me.radPierre = New System.Windows.Forms.RadioButton
    Me.radSeparee = New System.Windows.Forms.RadioButton
    Me.radAU70 = New System.Windows.Forms.RadioButton
    Me.radRouteIsolee = New System.Windows.Forms.RadioButton
    Me.tbxDecalVise = New System.Windows.Forms.TextBox
    Me.Label11 = New System.Windows.Forms.Label
    Me.tbxHautVise = New System.Windows.Forms.TextBox
    Me.Label10 = New System.Windows.Forms.Label
    Me.tbxDecalObs = New System.Windows.Forms.TextBox
    Me.Label9 = New System.Windows.Forms.Label
    Me.tbxHautObs = New System.Windows.Forms.TextBox
    Me.Label8 = New System.Windows.Forms.Label
    Me.tbxV85E = New System.Windows.Forms.TextBox
    Me.lblV85 = New System.Windows.Forms.Label
    Me.tbxPasCalcul = New System.Windows.Forms.TextBox
    Me.Label6 = New System.Windows.Forms.Label
    Me.GroupBox3 = New System.Windows.Forms.GroupBox
    Me.butEnregParam = New System.Windows.Forms.Button
    Me.butLoadParam = New System.Windows.Forms.Button
    Me.pbrRapport = New System.Windows.Forms.ProgressBar
    Me.butRapport = New System.Windows.Forms.Button
    Me.butCancel = New System.Windows.Forms.Button
    Me.GroupBox_Create = New System.Windows.Forms.GroupBox
    Me.tbxReportName = New System.Windows.Forms.TextBox
    Me.butReportName = New System.Windows.Forms.Button
    Me.Label13 = New System.Windows.Forms.Label
    Me.GroupBox4 = New System.Windows.Forms.GroupBox
    Me.chkDrawReal = New System.Windows.Forms.CheckBox
    Me.chkDrawMini = New System.Windows.Forms.CheckBox
    Me.GroupBox5 = New System.Windows.Forms.GroupBox
    Me.radNpvA = New System.Windows.Forms.RadioButton
    Me.radNpvB = New System.Windows.Forms.RadioButton
    Me.radNpvC = New System.Windows.Forms.RadioButton
    Me.GroupBox6 = New System.Windows.Forms.GroupBox
    Me.Label7 = New System.Windows.Forms.Label
    Me.GroupBox1.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    Me.GroupBox3.SuspendLayout()
    Me.GroupBox_Create.SuspendLayout()
    Me.GroupBox4.SuspendLayout()
    Me.GroupBox5.SuspendLayout()
    Me.GroupBox6.SuspendLayout()
    Me.SuspendLayout()
    '
    'chkAutres
    '
    Me.chkAutres.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.chkAutres.AutoSize = True
    Me.chkAutres.Location = New System.Drawing.Point(423, 20)
    Me.chkAutres.Name = "chkAutres"
    Me.chkAutres.Size = New System.Drawing.Size(87, 17)
    Me.chkAutres.TabIndex = 1
    Me.chkAutres.Text = "Autres routes"
    Me.chkAutres.UseVisualStyleBackColor = True
    '
    'chkBiDir
    '
    Me.chkBiDir.AutoSize = True
    Me.chkBiDir.Checked = True
    Me.chkBiDir.Location = New System.Drawing.Point(10, 14)
    Me.chkBiDir.Name = "chkBiDir"
    Me.chkBiDir.Size = New System.Drawing.Size(174, 30)
    Me.chkBiDir.TabIndex = 2
    Me.chkBiDir.TabStop = True
    Me.chkBiDir.Text = "Route bidirectionnelle ou " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "artère interurbaine (chaussée) : "
    Me.chkBiDir.UseVisualStyleBackColor = True
    '
    'cbxTypeRoute
    '
    Me.cbxTypeRoute.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbxTypeRoute.FormattingEnabled = True
    Me.cbxTypeRoute.Location = New System.Drawing.Point(216, 19)
    Me.cbxTypeRoute.Name = "cbxTypeRoute"
    Me.cbxTypeRoute.Size = New System.Drawing.Size(150, 21)
    Me.cbxTypeRoute.TabIndex = 4
    '
    'GroupBox1
    '
    Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox1.Controls.Add(Me.butSelBordG)
    Me.GroupBox1.Controls.Add(Me.tbxBordG)
    Me.GroupBox1.Controls.Add(Me.Label12)
    Me.GroupBox1.Controls.Add(Me.chkBordSel)
    Me.GroupBox1.Controls.Add(Me.chkPtCode)
    Me.GroupBox1.Controls.Add(Me.tbxBordD)
    Me.GroupBox1.Controls.Add(Me.butSelBordD)
    Me.GroupBox1.Controls.Add(Me.cbxSurface)
    Me.GroupBox1.Controls.Add(Me.Label5)
    Me.GroupBox1.Controls.Add(Me.Label4)
    Me.GroupBox1.Controls.Add(Me.Label3)
    Me.GroupBox1.Controls.Add(Me.cbxAlignment)
    Me.GroupBox1.Controls.Add(Me.Label2)
    Me.GroupBox1.Controls.Add(Me.cbxCorridor)
    Me.GroupBox1.Controls.Add(Me.Label1)
    Me.GroupBox1.Location = New System.Drawing.Point(12, 134)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(516, 228)
    Me.GroupBox1.TabIndex = 5
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Paramètres du projet"
    '
    'butSelBordG
    '
    Me.butSelBordG.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.butSelBordG.Image = My.Resources.Resources.PickEntityBmp
    Me.butSelBordG.ImageAlign = System.Drawing.ContentAlignment.BottomRight
    Me.butSelBordG.Location = New System.Drawing.Point(480, 134)
    Me.butSelBordG.Name = "butSelBordG"
    Me.butSelBordG.Size = New System.Drawing.Size(23, 23)
    Me.butSelBordG.TabIndex = 9
    Me.butSelBordG.UseVisualStyleBackColor = True
    '
    'tbxBordG
    '
    Me.tbxBordG.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tbxBordG.Location = New System.Drawing.Point(181, 136)
    Me.tbxBordG.Name = "tbxBordG"
    Me.tbxBordG.ReadOnly = True
    Me.tbxBordG.Size = New System.Drawing.Size(290, 20)
    Me.tbxBordG.TabIndex = 8
    '
    'Label12
    '
    Me.Label12.AutoSize = True
    Me.Label12.Location = New System.Drawing.Point(7, 90)
    Me.Label12.Name = "Label12"
    Me.Label12.Size = New System.Drawing.Size(238, 13)
    Me.Label12.TabIndex = 4
    Me.Label12.Text = "Point d'observation obtenu par décalage depuis :"
    '
    'chkBordSel
    '
    Me.chkBordSel.Location = New System.Drawing.Point(19, 132)
    Me.chkBordSel.Name = "chkBordSel"
    Me.chkBordSel.Size = New System.Drawing.Size(114, 49)
    Me.chkBordSel.TabIndex = 6
    Me.chkBordSel.TabStop = True
    Me.chkBordSel.Text = "les lignes caractéristiques bord de chaussée"
    Me.chkBordSel.UseVisualStyleBackColor = True
    '
    'chkPtCode
    '
    Me.chkPtCode.AutoSize = True
    Me.chkPtCode.Location = New System.Drawing.Point(19, 109)
    Me.chkPtCode.Name = "chkPtCode"
    Me.chkPtCode.Size = New System.Drawing.Size(270, 17)
    Me.chkPtCode.TabIndex = 5
    Me.chkPtCode.TabStop = True
    Me.chkPtCode.Text = "le point codé ""Bord de chaussée"" dans le profil type"
    Me.chkPtCode.UseVisualStyleBackColor = True
    '
    'tbxBordD
    '
    Me.tbxBordD.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tbxBordD.Location = New System.Drawing.Point(181, 160)
    Me.tbxBordD.Name = "tbxBordD"
    Me.tbxBordD.ReadOnly = True
    Me.tbxBordD.Size = New System.Drawing.Size(290, 20)
    Me.tbxBordD.TabIndex = 11
    '
    'butSelBordD
    '
    Me.butSelBordD.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.butSelBordD.Image = My.Resources.Resources.PickEntityBmp
    Me.butSelBordD.ImageAlign = System.Drawing.ContentAlignment.BottomRight
    Me.butSelBordD.Location = New System.Drawing.Point(480, 158)
    Me.butSelBordD.Name = "butSelBordD"
    Me.butSelBordD.Size = New System.Drawing.Size(23, 23)
    Me.butSelBordD.TabIndex = 12
    Me.butSelBordD.UseVisualStyleBackColor = True
    '
    'cbxSurface
    '
    Me.cbxSurface.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cbxSurface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbxSurface.FormattingEnabled = True
    Me.cbxSurface.Location = New System.Drawing.Point(145, 193)
    Me.cbxSurface.Name = "cbxSurface"
    Me.cbxSurface.Size = New System.Drawing.Size(359, 21)
    Me.cbxSurface.TabIndex = 14
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Location = New System.Drawing.Point(141, 163)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(39, 13)
    Me.Label5.TabIndex = 10
    Me.Label5.Text = "droite :"
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(6, 196)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(116, 13)
    Me.Label4.TabIndex = 13
    Me.Label4.Text = "Surface (TN et Projet) :"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(131, 139)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(49, 13)
    Me.Label3.TabIndex = 7
    Me.Label3.Text = "gauche :"
    '
    'cbxAlignment
    '
    Me.cbxAlignment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cbxAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbxAlignment.FormattingEnabled = True
    Me.cbxAlignment.Location = New System.Drawing.Point(145, 54)
    Me.cbxAlignment.Name = "cbxAlignment"
    Me.cbxAlignment.Size = New System.Drawing.Size(359, 21)
    Me.cbxAlignment.TabIndex = 3
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(6, 57)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(69, 13)
    Me.Label2.TabIndex = 2
    Me.Label2.Text = "Axe en plan :"
    '
    'cbxCorridor
    '
    Me.cbxCorridor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cbxCorridor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbxCorridor.FormattingEnabled = True
    Me.cbxCorridor.Location = New System.Drawing.Point(145, 19)
    Me.cbxCorridor.Name = "cbxCorridor"
    Me.cbxCorridor.Size = New System.Drawing.Size(359, 21)
    Me.cbxCorridor.TabIndex = 1
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(6, 22)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(57, 13)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "Projet 3D :"
    '
    'GroupBox2
    '
    Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox2.Controls.Add(Me.radParticulier)
    Me.GroupBox2.Controls.Add(Me.radPierre)
    Me.GroupBox2.Controls.Add(Me.radSeparee)
    Me.GroupBox2.Controls.Add(Me.radAU70)
    Me.GroupBox2.Controls.Add(Me.radRouteIsolee)
    Me.GroupBox2.Controls.Add(Me.tbxDecalVise)
    Me.GroupBox2.Controls.Add(Me.Label11)
    Me.GroupBox2.Controls.Add(Me.tbxHautVise)
    Me.GroupBox2.Controls.Add(Me.Label10)
    Me.GroupBox2.Controls.Add(Me.tbxDecalObs)
    Me.GroupBox2.Controls.Add(Me.Label9)
    Me.GroupBox2.Controls.Add(Me.tbxHautObs)
    Me.GroupBox2.Controls.Add(Me.Label8)
    Me.GroupBox2.Controls.Add(Me.tbxV85E)
    Me.GroupBox2.Controls.Add(Me.lblV85)
    Me.GroupBox2.Controls.Add(Me.tbxPasCalcul)
    Me.GroupBox2.Controls.Add(Me.Label6)
    Me.GroupBox2.Location = New System.Drawing.Point(542, 134)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(246, 357)
    Me.GroupBox2.TabIndex = 6
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Paramètres de visibilité"
    '
    'radParticulier
    '
    Me.radParticulier.AutoSize = True
    Me.radParticulier.Location = New System.Drawing.Point(22, 282)
    Me.radParticulier.Name = "radParticulier"
    Me.radParticulier.Size = New System.Drawing.Size(108, 17)
    Me.radParticulier.TabIndex = 16
    Me.radParticulier.Text = "Route particulière"
    Me.radParticulier.UseVisualStyleBackColor = True
    '
    'radPierre
    '
    Me.radPierre.AutoSize = True
    Me.radPierre.Location = New System.Drawing.Point(22, 246)
    Me.radPierre.Name = "radPierre"
    Me.radPierre.Size = New System.Drawing.Size(157, 30)
    Me.radPierre.TabIndex = 15
    Me.radPierre.Text = "Route à obstacle particulier " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(chutes de pierre...)"
    Me.radPierre.UseVisualStyleBackColor = True
    '
    'radSeparee
    '
    Me.radSeparee.AutoSize = True
    Me.radSeparee.Location = New System.Drawing.Point(22, 223)
    Me.radSeparee.Name = "radSeparee"
    Me.radSeparee.Size = New System.Drawing.Size(163, 17)
    Me.radSeparee.TabIndex = 14
    Me.radSeparee.Text = "Route à chaussées séparées"
    Me.radSeparee.UseVisualStyleBackColor = True
    '
    'radAU70
    '
    Me.radAU70.AutoSize = True
    Me.radAU70.Location = New System.Drawing.Point(22, 200)
    Me.radAU70.Name = "radAU70"
    Me.radAU70.Size = New System.Drawing.Size(133, 17)
    Me.radAU70.TabIndex = 13
    Me.radAU70.Text = "Route type R ou AU70"
    Me.radAU70.UseVisualStyleBackColor = True
    '
    'radRouteIsolee
    '
    Me.radRouteIsolee.AutoSize = True
    Me.radRouteIsolee.Checked = True
    Me.radRouteIsolee.Location = New System.Drawing.Point(22, 177)
    Me.radRouteIsolee.Name = "radRouteIsolee"
    Me.radRouteIsolee.Size = New System.Drawing.Size(192, 17)
    Me.radRouteIsolee.TabIndex = 12
    Me.radRouteIsolee.TabStop = True
    Me.radRouteIsolee.Text = "Route isolée de son environnement"
    Me.radRouteIsolee.UseVisualStyleBackColor = True
    '
    'tbxDecalVise
    '
    Me.tbxDecalVise.Location = New System.Drawing.Point(188, 320)
    Me.tbxDecalVise.Name = "tbxDecalVise"
    Me.tbxDecalVise.Size = New System.Drawing.Size(44, 20)
    Me.tbxDecalVise.TabIndex = 11
    Me.tbxDecalVise.Text = "0.75"
    Me.tbxDecalVise.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'Label11
    '
    Me.Label11.Location = New System.Drawing.Point(6, 315)
    Me.Label11.Name = "Label11"
    Me.Label11.Size = New System.Drawing.Size(160, 28)
    Me.Label11.TabIndex = 10
    Me.Label11.Text = "Décalage point observé (m) : Par rapport à l'axe"
    '
    'tbxHautVise
    '
    Me.tbxHautVise.Location = New System.Drawing.Point(188, 148)
    Me.tbxHautVise.Name = "tbxHautVise"
    Me.tbxHautVise.ReadOnly = True
    Me.tbxHautVise.Size = New System.Drawing.Size(44, 20)
    Me.tbxHautVise.TabIndex = 9
    Me.tbxHautVise.Text = "0.70"
    Me.tbxHautVise.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'Label10
    '
    Me.Label10.AutoSize = True
    Me.Label10.Location = New System.Drawing.Point(6, 151)
    Me.Label10.Name = "Label10"
    Me.Label10.Size = New System.Drawing.Size(135, 13)
    Me.Label10.TabIndex = 8
    Me.Label10.Text = "Hauteur point observé (m) :"
    '
    'tbxDecalObs
    '
    Me.tbxDecalObs.Location = New System.Drawing.Point(188, 113)
    Me.tbxDecalObs.Name = "tbxDecalObs"
    Me.tbxDecalObs.Size = New System.Drawing.Size(44, 20)
    Me.tbxDecalObs.TabIndex = 7
    Me.tbxDecalObs.Text = "0.25"
    Me.tbxDecalObs.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'Label9
    '
    Me.Label9.Location = New System.Drawing.Point(6, 111)
    Me.Label9.Name = "Label9"
    Me.Label9.Size = New System.Drawing.Size(174, 28)
    Me.Label9.TabIndex = 6
    Me.Label9.Text = "Décalage point observation (m) : " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Par rapport à l'axe de chaussée"
    '
    'tbxHautObs
    '
    Me.tbxHautObs.Location = New System.Drawing.Point(188, 78)
    Me.tbxHautObs.Name = "tbxHautObs"
    Me.tbxHautObs.Size = New System.Drawing.Size(44, 20)
    Me.tbxHautObs.TabIndex = 5
    Me.tbxHautObs.Text = "1.10"
    Me.tbxHautObs.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'Label8
    '
    Me.Label8.AutoSize = True
    Me.Label8.Location = New System.Drawing.Point(6, 81)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(137, 13)
    Me.Label8.TabIndex = 4
    Me.Label8.Text = "Haut point observation (m) :"
    '
    'tbxV85E
    '
    Me.tbxV85E.Location = New System.Drawing.Point(159, 49)
    Me.tbxV85E.Name = "tbxV85E"
    Me.tbxV85E.Size = New System.Drawing.Size(73, 20)
    Me.tbxV85E.TabIndex = 3
    Me.tbxV85E.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'lblV85
    '
    Me.lblV85.AutoSize = True
    Me.lblV85.Location = New System.Drawing.Point(6, 52)
    Me.lblV85.Name = "lblV85"
    Me.lblV85.Size = New System.Drawing.Size(66, 13)
    Me.lblV85.TabIndex = 2
    Me.lblV85.Text = "V85 (km/h) :"
    '
    'tbxPasCalcul
    '
    Me.tbxPasCalcul.Location = New System.Drawing.Point(159, 19)
    Me.tbxPasCalcul.Name = "tbxPasCalcul"
    Me.tbxPasCalcul.Size = New System.Drawing.Size(73, 20)
    Me.tbxPasCalcul.TabIndex = 1
    Me.tbxPasCalcul.Text = "2.0"
    Me.tbxPasCalcul.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Location = New System.Drawing.Point(6, 22)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(77, 13)
    Me.Label6.TabIndex = 0
    Me.Label6.Text = "Pas de calcul :"
    '
    'GroupBox3
    '
    Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox3.Controls.Add(Me.chkAutres)
    Me.GroupBox3.Controls.Add(Me.chkBiDir)
    Me.GroupBox3.Controls.Add(Me.cbxTypeRoute)
    Me.GroupBox3.Location = New System.Drawing.Point(12, 78)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(516, 50)
    Me.GroupBox3.TabIndex = 0
    Me.GroupBox3.TabStop = False
    Me.GroupBox3.Text = "Type de route"
    '
    'butEnregParam
    '
    Me.butEnregParam.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.butEnregParam.Location = New System.Drawing.Point(12, 499)
    Me.butEnregParam.Name = "butEnregParam"
    Me.butEnregParam.Size = New System.Drawing.Size(120, 23)
    Me.butEnregParam.TabIndex = 8
    Me.butEnregParam.Text = "Sauver paramètres"
    Me.butEnregParam.UseVisualStyleBackColor = True
    '
    'butLoadParam
    '
    Me.butLoadParam.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.butLoadParam.Location = New System.Drawing.Point(138, 499)
    Me.butLoadParam.Name = "butLoadParam"
    Me.butLoadParam.Size = New System.Drawing.Size(120, 23)
    Me.butLoadParam.TabIndex = 9
    Me.butLoadParam.Text = "Charger paramètres"
    Me.butLoadParam.UseVisualStyleBackColor = True
    '
    'pbrRapport
    '
    Me.pbrRapport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.pbrRapport.Location = New System.Drawing.Point(14, 14)
    Me.pbrRapport.Name = "pbrRapport"
    Me.pbrRapport.Size = New System.Drawing.Size(337, 11)
    Me.pbrRapport.TabIndex = 0
    '
    'butRapport
    '
    Me.butRapport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.butRapport.Location = New System.Drawing.Point(631, 499)
    Me.butRapport.Name = "butRapport"
    Me.butRapport.Size = New System.Drawing.Size(76, 23)
    Me.butRapport.TabIndex = 11
    Me.butRapport.Text = "Créer listing"
    Me.butRapport.UseVisualStyleBackColor = True
    '
    'butCancel
    '
    Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.butCancel.Location = New System.Drawing.Point(713, 499)
    Me.butCancel.Name = "butCancel"
    Me.butCancel.Size = New System.Drawing.Size(75, 23)
    Me.butCancel.TabIndex = 12
    Me.butCancel.Text = "Quitter"
    Me.butCancel.UseVisualStyleBackColor = True
    '
    'GroupBox_Create
    '
    Me.GroupBox_Create.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox_Create.Controls.Add(Me.pbrRapport)
    Me.GroupBox_Create.Location = New System.Drawing.Point(268, 493)
    Me.GroupBox_Create.Name = "GroupBox_Create"
    Me.GroupBox_Create.Size = New System.Drawing.Size(357, 30)
    Me.GroupBox_Create.TabIndex = 10
    Me.GroupBox_Create.TabStop = False
    Me.GroupBox_Create.Text = "Création du rapport"
    '
    'tbxReportName
    '
    Me.tbxReportName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tbxReportName.Location = New System.Drawing.Point(86, 95)
    Me.tbxReportName.Name = "tbxReportName"
    Me.tbxReportName.Size = New System.Drawing.Size(388, 20)
    Me.tbxReportName.TabIndex = 1
    '
    'butReportName
    '
    Me.butReportName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.butReportName.Image = My.Resources.Resources.FileSelectionBmp
    Me.butReportName.Location = New System.Drawing.Point(480, 93)
    Me.butReportName.Name = "butReportName"
    Me.butReportName.Size = New System.Drawing.Size(23, 23)
    Me.butReportName.TabIndex = 2
    Me.butReportName.UseVisualStyleBackColor = True
    '
    'Label13
    '
    Me.Label13.AutoSize = True
    Me.Label13.Location = New System.Drawing.Point(7, 98)
    Me.Label13.Name = "Label13"
    Me.Label13.Size = New System.Drawing.Size(73, 13)
    Me.Label13.TabIndex = 0
    Me.Label13.Text = "Fichier listing :"
    '
    'GroupBox4
    '
    Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox4.Controls.Add(Me.tbxReportName)
    Me.GroupBox4.Controls.Add(Me.chkDrawReal)
    Me.GroupBox4.Controls.Add(Me.chkDrawMini)
    Me.GroupBox4.Controls.Add(Me.Label13)
    Me.GroupBox4.Controls.Add(Me.butReportName)
    Me.GroupBox4.Location = New System.Drawing.Point(12, 368)
    Me.GroupBox4.Name = "GroupBox4"
    Me.GroupBox4.Size = New System.Drawing.Size(516, 123)
    Me.GroupBox4.TabIndex = 13
    Me.GroupBox4.TabStop = False
    Me.GroupBox4.Text = "Résultats"
    '
    'chkDrawReal
    '
    Me.chkDrawReal.AutoSize = True
    Me.chkDrawReal.Location = New System.Drawing.Point(9, 55)
    Me.chkDrawReal.Name = "chkDrawReal"
    Me.chkDrawReal.Size = New System.Drawing.Size(203, 30)
    Me.chkDrawReal.TabIndex = 4
    Me.chkDrawReal.Text = "Dessiner les lignes de visibilité réelles " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Vert = OK, Rouge = Erreur)"
    Me.chkDrawReal.UseVisualStyleBackColor = True
    '
    'chkDrawMini
    '
    Me.chkDrawMini.AutoSize = True
    Me.chkDrawMini.Location = New System.Drawing.Point(10, 19)
    Me.chkDrawMini.Name = "chkDrawMini"
    Me.chkDrawMini.Size = New System.Drawing.Size(254, 30)
    Me.chkDrawMini.TabIndex = 3
    Me.chkDrawMini.Text = "Dessiner les lignes de visibilité théoriques " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Bleu = sens de " & _
        "circulation, Cyan = sens inverse)"
    Me.chkDrawMini.UseVisualStyleBackColor = True
    '
    'GroupBox5
    '
    Me.GroupBox5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox5.Controls.Add(Me.radNpvC)
    Me.GroupBox5.Controls.Add(Me.radNpvB)
    Me.GroupBox5.Controls.Add(Me.radNpvA)
    Me.GroupBox5.Location = New System.Drawing.Point(541, 78)
    Me.GroupBox5.Name = "GroupBox5"
    Me.GroupBox5.Size = New System.Drawing.Size(246, 50)
    Me.GroupBox5.TabIndex = 14
    Me.GroupBox5.TabStop = False
    Me.GroupBox5.Text = "Niveau de performance de visibilité"
    '
    'radNpvA
    '
    Me.radNpvA.AutoSize = True
    Me.radNpvA.Checked = True
    Me.radNpvA.Location = New System.Drawing.Point(9, 20)
    Me.radNpvA.Name = "radNpvA"
    Me.radNpvA.Size = New System.Drawing.Size(69, 17)
    Me.radNpvA.TabIndex = 0
    Me.radNpvA.Text = "Niveau A"
    Me.radNpvA.UseVisualStyleBackColor = True
    '
    'radNpvB
    '
    Me.radNpvB.AutoSize = True
    Me.radNpvB.Location = New System.Drawing.Point(85, 20)
    Me.radNpvB.Name = "radNpvB"
    Me.radNpvB.Size = New System.Drawing.Size(69, 17)
    Me.radNpvB.TabIndex = 1
    Me.radNpvB.Text = "Niveau B"
    Me.radNpvB.UseVisualStyleBackColor = True
    '
    'radNpvC
    '
    Me.radNpvC.AutoSize = True
    Me.radNpvC.Location = New System.Drawing.Point(160, 20)
    Me.radNpvC.Name = "radNpvC"
    Me.radNpvC.Size = New System.Drawing.Size(69, 17)
    Me.radNpvC.TabIndex = 2
    Me.radNpvC.Text = "Niveau C"
    Me.radNpvC.UseVisualStyleBackColor = True
    '
    'GroupBox6
    '
    Me.GroupBox6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox6.Controls.Add(Me.Label7)
    Me.GroupBox6.Location = New System.Drawing.Point(12, 12)
    Me.GroupBox6.Name = "GroupBox6"
    Me.GroupBox6.Size = New System.Drawing.Size(775, 60)
    Me.GroupBox6.TabIndex = 15
    Me.GroupBox6.TabStop = False
    Me.GroupBox6.Text = "Description"
    '
    'Label7
    '
    Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Label7.Location = New System.Drawing.Point(7, 18)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(762, 31)
    Me.Label7.TabIndex = 0
    Me.Label7.Text = resources.GetString("Label7.Text")
    '
    'Dlg_Visibility
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(799, 536)
    Me.Controls.Add(Me.GroupBox6)
    Me.Controls.Add(Me.GroupBox5)
    Me.Controls.Add(Me.GroupBox4)
    Me.Controls.Add(Me.GroupBox_Create)
    Me.Controls.Add(Me.butCancel)
    Me.Controls.Add(Me.butLoadParam)
    Me.Controls.Add(Me.butRapport)
    Me.Controls.Add(Me.butEnregParam)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.GroupBox3)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "Dlg_Visibility"
    Me.ShowInTaskbar = False
    Me.Text = "Rapport de visibilité (V85) - CEREMA 2018"
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox2.PerformLayout()
    Me.GroupBox3.ResumeLayout(False)
    Me.GroupBox3.PerformLayout()
    Me.GroupBox_Create.ResumeLayout(False)
    Me.GroupBox4.ResumeLayout(False)
    Me.GroupBox4.PerformLayout()
    Me.GroupBox5.ResumeLayout(False)
    Me.GroupBox5.PerformLayout()
    Me.GroupBox6.ResumeLayout(False)
    Me.ResumeLayout(False)

	End Sub

	Friend WithEvents chkAutres As System.Windows.Forms.RadioButton
	Friend WithEvents chkBiDir As System.Windows.Forms.RadioButton
	Friend WithEvents cbxTypeRoute As System.Windows.Forms.ComboBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents cbxAlignment As System.Windows.Forms.ComboBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents cbxCorridor As System.Windows.Forms.ComboBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxSurface As System.Windows.Forms.ComboBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents tbxPasCalcul As System.Windows.Forms.TextBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents tbxHautObs As System.Windows.Forms.TextBox
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents tbxV85E As System.Windows.Forms.TextBox
    Friend WithEvents lblV85 As System.Windows.Forms.Label
	Friend WithEvents tbxDecalObs As System.Windows.Forms.TextBox
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents tbxHautVise As System.Windows.Forms.TextBox
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents tbxDecalVise As System.Windows.Forms.TextBox
	Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Friend WithEvents butEnregParam As System.Windows.Forms.Button
    Friend WithEvents butLoadParam As System.Windows.Forms.Button
	Friend WithEvents pbrRapport As System.Windows.Forms.ProgressBar
    Friend WithEvents butRapport As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butSelBordD As System.Windows.Forms.Button
    Friend WithEvents tbxBordD As System.Windows.Forms.TextBox
    Friend WithEvents chkBordSel As System.Windows.Forms.RadioButton
    Friend WithEvents chkPtCode As System.Windows.Forms.RadioButton
    Friend WithEvents butSelBordG As System.Windows.Forms.Button
    Friend WithEvents tbxBordG As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents GroupBox_Create As System.Windows.Forms.GroupBox
    Friend WithEvents tbxReportName As System.Windows.Forms.TextBox
    Friend WithEvents butReportName As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents chkDrawMini As System.Windows.Forms.CheckBox
    Friend WithEvents chkDrawReal As System.Windows.Forms.CheckBox
    Friend WithEvents radParticulier As System.Windows.Forms.RadioButton
    Friend WithEvents radPierre As System.Windows.Forms.RadioButton
    Friend WithEvents radSeparee As System.Windows.Forms.RadioButton
    Friend WithEvents radAU70 As System.Windows.Forms.RadioButton
    Friend WithEvents radRouteIsolee As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents radNpvC As System.Windows.Forms.RadioButton
    Friend WithEvents radNpvB As System.Windows.Forms.RadioButton
	Friend WithEvents radNpvA As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class
