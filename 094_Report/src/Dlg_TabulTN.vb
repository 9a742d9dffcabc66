' Builds a terrain-tabulation report for sample line groups as HTML, converts it to the chosen
' file and opens it. TabulTN_RunReport shows the dialog only when CanOpen finds an alignment with
' at least one sample line group. Load wires the station boxes, the list view controller, the
' save-file controller and the progress bar. On Create, WriteHtmlReport walks the checked rows and
' calls AppendReport for each matching group. AppendReport fills TabulTN_DataExtractor's shared
' data and then renders one table per sample line.
Imports Autodesk.AECC.Interop.Land

Public Class Dlg_TabulTN

#Region "variables locales"
	Private ctlProgressBar As CtrlProgressBar
	Private ctlSaveReport As CtrlSaveReportFile
	Private ctlStartStation As CtrlStationTextBox
	Private ctlEndStation As CtrlStationTextBox
	''' <summary>
	''' This controller is given the two station controllers when the form loads, so they must exist
	''' before it does.
	''' </summary>
	Private ctlSLGroupListView As CtrlSLGroupListView

	'ITEMS LISTVIEW
	Private Const nIncludeIndex As Integer = 0
	''' <summary>
	''' These are column positions in the list view. Column 0 is the item's own text and check box,
	''' so the subitems added in FillGrid take positions 1 to 5 in order.
	''' </summary>
	Private Const nNameIndex As Integer = 1
	Private Const nDescriptionIndex As Integer = 2
	Private Const nStationStartIndex As Integer = 3
	Private Const nStationEndIndex As Integer = 4
	Private Const nAlignNameIndex As Integer = 5
	Private Const nLastIndex As Integer = 5
	Private sCaptionArr() As String
	''' <summary>
	''' FillGrid grows this array by one for each row it adds, so entry k holds the group shown in
	''' row k.
	''' </summary>
	Private g_oSampleLineGroupeArr() As Object

#End Region

#Region "Lancement commande depuis le menu "

	Public Shared Sub TabulTN_RunReport()
		Dim dlg As New Dlg_TabulTN
		' The form is disposed whether or not it was shown; when no group exists it is closed
		' without ever being displayed.
		If dlg.CanOpen() Then
			dlg.ShowDialog()
		Else
			dlg.Close()
		End If
		dlg.Dispose()
		dlg = Nothing
	End Sub

	''' <summary>
	''' The scan covers siteless alignments and every alignment of every site, and it does not stop
	''' at the first match.
	''' </summary>
	Private Function CanOpen() As Boolean
		Dim bHasAlign As Boolean = False

		For Each oAlign As AeccAlignment In ReportApplication.AeccXDocument.AlignmentsSiteless
			If oAlign.SampleLineGroups.Count > 0 Then bHasAlign = True
		Next

		For Each oSite As AeccSite In ReportApplication.AeccXDatabase.Sites
			For Each oAlign As AeccAlignment In oSite.Alignments
				If oAlign.SampleLineGroups.Count > 0 Then bHasAlign = True
			Next
		Next

		Return bHasAlign
	End Function
#End Region

#Region "initialisation de la ligne de commande "

	Private Sub Dlg_InfoProfil_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		'controleur de lignes
		ctlStartStation = New CtrlStationTextBox
		ctlStartStation.Initialize(Me.StartStaEdit)
		ctlEndStation = New CtrlStationTextBox
		ctlEndStation.Initialize(Me.EndStaEdit)

		'controleur de listview
		ctlSLGroupListView = New CtrlSLGroupListView
		ctlSLGroupListView.Initialize(Me.ListView, ctlStartStation, ctlEndStation)

		'controleur de sauvegarde de fichier Nom et Browse
		ctlSaveReport = New CtrlSaveReportFile(Me.tbxReportName, Me.butReportName)

		'pergbar
		ctlProgressBar = New CtrlProgressBar
		ctlProgressBar.Initialize(pbrRapport, Me.GroupBox_Create)

	End Sub

#End Region

#Region "Button"

	Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCreate.Click
		' Only an empty list is rejected here; a list with every row unchecked still produces a
		' report with no groups.
		If ListView.Items.Count = 0 Then
			ReportUtilities.QUADATORMsgBox(My.Resources.LocalizedStrings.Alignment_Msg_SelectOneFirst, Nothing, MsgBoxStyle.OkOnly)
			Return
		End If


		' Progress is begun with 1, and WriteHtmlReport calls PerformStep once for each group it
		' appends.
		ctlProgressBar.ProgressBegin(1)

		Try
			' The HTML goes to a random temporary path first, then GenerateReportFileFromHTML
			' turns it into SavePath in ReportFileType.
			Dim HtmlFile As String = ReportConverter.GetRandomTempHtmlPath()

			WriteHtmlReport(HtmlFile)
			ReportConverter.GenerateReportFileFromHTML(HtmlFile, ctlSaveReport.SavePath, ctlSaveReport.ReportFileType)

		Catch ex As System.Exception
			' On failure this ends the progress, shows the message and returns before opening the
			' file. The assert shows only in debug builds.
			System.Diagnostics.Debug.Assert(False, ex.Message)
			ctlProgressBar.ProgressEnd()
			ReportUtilities.QUADATORMsgBox(ex.Message, Nothing, MsgBoxStyle.OkOnly)
			Return
		End Try

		' This point is reached only on success, so the browser opens a file that was fully
		' written.
		ctlProgressBar.ProgressEnd()
		ReportUtilities.OpenFileByDefaultBrowser(ctlSaveReport.SavePath)
	End Sub

	Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butQuit.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub

#End Region

#Region "Creation Rapport HTML"
	Private Sub WriteHtmlReport(ByVal fileName As String)
		'init
		Dim oHtmlWriter As ReportWriter = New ReportWriter(fileName)

		' The writer calls are ordered to match the HTML structure: document, header, body, title,
		' settings and date, then the groups, then the closing tags.
		oHtmlWriter.HtmlBegin()
		oHtmlWriter.RenderHeader(My.Resources.LocalizedStrings.TabulTN_Fra_Html_Title)
		oHtmlWriter.BodyBegin()
		oHtmlWriter.RenderH(My.Resources.LocalizedStrings.TabulTN_Fra_Html_Title, 1, "center")

		'user setting
		oHtmlWriter.RenderUserSetting()

		'date
		oHtmlWriter.RenderDateInfo()

		'pour chaque axe
		Dim i As Integer
		For Each oItem As ListViewItem In ListView.Items
			If oItem.Checked Then
				' DirectCast requires the row's Tag to be an AeccAlignment; anything else raises
				' InvalidCastException, which reaches the Create handler's catch.
				Dim oAlign As AeccAlignment = DirectCast(oItem.Tag, AeccAlignment)
				'pour chaque bande
				For i = 0 To oAlign.SampleLineGroups.Count - 1
					Dim oSLG As AeccSampleLineGroup = oAlign.SampleLineGroups.Item(i)

					Dim StationDebut As Double
					Dim StationFin As Double

					'si on a bien trouvé le groupe de tabulations en cours
					' The rows come from CtrlSLGroupListView, which puts the group's name in column 5.
					If Not oSLG Is Nothing And oItem.SubItems(nAlignNameIndex).Text = oSLG.Name Then
						'station de début
						StationDebut = ReportUtilities.GetRawStation(oItem.SubItems(nStationStartIndex).Text, oSLG.Parent.StationIndexIncrement, Nothing)
						'station de fin
						StationFin = ReportUtilities.GetRawStation(oItem.SubItems(nStationEndIndex).Text, oSLG.Parent.StationIndexIncrement, Nothing)
						' A failure in one group is passed on to the caller, so an incomplete
						' report is never presented.
						Try
							AppendReport(oSLG, StationDebut, StationFin, oHtmlWriter)
							ctlProgressBar.PerformStep()
						Catch ex As System.Exception
							System.Diagnostics.Debug.Assert(False, ex.Message)
							Throw
						End Try
					End If
				Next i
			End If
		Next oItem

		'fin
		oHtmlWriter.BodyEnd()
		oHtmlWriter.HtmlEnd()
	End Sub

	Private Sub AppendReport(ByVal oSLG As AeccSampleLineGroup, ByVal stationStart As Double, ByVal stationEnd As Double, ByVal oHtmlWriter As ReportWriter)
		' The guard returns silently, so a missing group or writer adds nothing to the report.
		If oSLG Is Nothing Or oHtmlWriter Is Nothing Then Return

		'ecrit le nom de l'axe
		oHtmlWriter.RenderHr()

		Dim sLine As String = My.Resources.LocalizedStrings.AxePlan_Html_Align_Name

		sLine += " " + oSLG.Parent.Name
		oHtmlWriter.RenderLine(sLine, False)

		'description de l'axe
		sLine = String.Format(My.Resources.LocalizedStrings.Common_Html_Description_One_Param, oSLG.Parent.Description)
		oHtmlWriter.RenderLine(sLine, False)

		'Lecture des données
		sLine = String.Format(My.Resources.LocalizedStrings.TabulTN_Html_Plage_Abscisse, oSLG.Parent.GetStationStringWithEquations(stationStart), oSLG.Parent.GetStationStringWithEquations(stationEnd))
		oHtmlWriter.RenderLine(sLine, False)
		oHtmlWriter.RenderBr()
		' ExtractData fills the shared TabulTN_DataExtractor.g_oSampleLineDataArr, which is read
		' immediately below. Each group replaces the previous group's data, so extraction must
		' come right before the loop.
		TabulTN_DataExtractor.ExtractData(oSLG, stationStart, stationEnd)


		For Each oData As Object() In TabulTN_DataExtractor.g_oSampleLineDataArr.Values
			'verif fin de liste
			If oData Is Nothing Then Exit For

			Dim i As Integer
			oHtmlWriter.TrBegin()

			'Ligne 1 : Profil
			oHtmlWriter.RenderTd("PROFIL N° " & oData(0) & " : S=" & oData(1) & " ZTN=" & oData(2) & "  X=" & oData(3) & " Y=" & oData(4), True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)

			oHtmlWriter.TrEnd()
			oHtmlWriter.TrBegin()

			'Ligne 1 : terrain
			oHtmlWriter.RenderTd(" / TERRAIN " & oData(5) & " POINTS", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)

			oHtmlWriter.TrEnd()
			oHtmlWriter.TableBegin("1", "100%")
			oHtmlWriter.TrBegin()
			oHtmlWriter.RenderTd("ABSC", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)

			'Ligne 2 : Distance
			For i = 0 To oData(5) - 1
				oHtmlWriter.RenderTd(oData(5 + 2 * i + 1), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
			Next
			' This pads the row to ten data cells: it runs from n-1 to 8, giving 10-n blanks. For
			' example, n=3 gives 7 blanks, n=10 gives none, and n=0 gives 10.
			For i = oData(5) - 1 To 8
				oHtmlWriter.RenderTd("", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
			Next

			oHtmlWriter.TrEnd()
			oHtmlWriter.TrBegin()
			oHtmlWriter.RenderTd("COTE", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)

			'Ligne 3 : Cote
			For i = 0 To oData(5) - 1
				' The elevation of point i is at 5+2i+2. For example, with n=3 the elevations sit
				' at indexes 7, 9 and 11.
				oHtmlWriter.RenderTd(oData(5 + 2 * i + 2), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
			Next
			For i = oData(5) - 1 To 8
				oHtmlWriter.RenderTd("", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
			Next

			oHtmlWriter.TrEnd()

			oHtmlWriter.TableEnd()
			oHtmlWriter.RenderBr()
		Next oData
	End Sub



#End Region


#Region "Fonctions pour ListView"
	''' <summary>
	''' Siteless alignments are listed first, then site alignments. Each row starts checked, and its
	''' group is kept in g_oSampleLineGroupeArr at the row's index.
	''' </summary>
	Private Sub FillGrid()
		Dim oAlignment As AeccAlignment
		Dim oSLG As AeccSampleLineGroup
		Dim i As Integer
		Dim MaxArray As Long
		MaxArray = -1


		' From here on, any failing statement is skipped and execution continues. A group whose
		' properties fail can therefore still get a partly filled row.
		On Error Resume Next


		'remplissage de la Grid à partir de la base de données
		If ReportApplication.AeccXDocument.AlignmentsSiteless.Count > 0 Then
			For Each oAlignment In ReportApplication.AeccXDocument.AlignmentsSiteless
				For i = 0 To oAlignment.SampleLineGroups.Count - 1
					oSLG = oAlignment.SampleLineGroups.Item(i)
					Dim oItem As New ListViewItem
					oItem.SubItems.Add(oSLG.Name)
					oItem.SubItems.Add(oSLG.Description)
					oItem.SubItems.Add(oAlignment.GetStationStringWithEquations(oAlignment.StartingStation))
					oItem.SubItems.Add(oAlignment.GetStationStringWithEquations(oAlignment.EndingStation))
					oItem.SubItems.Add(oAlignment.Name)
					oItem.Checked = True
					Me.ListView.Items.Add(oItem)
					MaxArray = MaxArray + 1
					' ReDim Preserve keeps the existing entries while adding one slot, so array
					' indexes stay aligned with row order.
					ReDim Preserve g_oSampleLineGroupeArr(CInt(MaxArray))
					g_oSampleLineGroupeArr(CInt(MaxArray)) = oSLG
				Next       'Next SLG
			Next       'Next alignement
		End If

		Dim oSite As AeccSite
		' There is no count check here: For Each over an empty site collection simply does
		' nothing.
		For Each oSite In ReportApplication.AeccXDatabase.Sites
			For Each oAlignment In oSite.Alignments
				For i = 0 To oAlignment.SampleLineGroups.Count - 1
					oSLG = oAlignment.SampleLineGroups.Item(i)
					Dim oItem As New ListViewItem
					oItem.SubItems.Add(oSLG.Name)
					oItem.SubItems.Add(oSLG.Description)
					oItem.SubItems.Add(oAlignment.GetStationStringWithEquations(oAlignment.StartingStation))
					oItem.SubItems.Add(oAlignment.GetStationStringWithEquations(oAlignment.EndingStation))
					oItem.SubItems.Add(oAlignment.Name)
					oItem.Checked = True
					Me.ListView.Items.Add(oItem)
					MaxArray = MaxArray + 1
					ReDim Preserve g_oSampleLineGroupeArr(CInt(MaxArray))
					g_oSampleLineGroupeArr(CInt(MaxArray)) = oSLG
				Next
			Next
		Next

		'on a trouvé zéro groupe de tabulations
		If MaxArray < 0 Then
			MsgBox("Pas de groupe de tabulations présent dans ce dessin")
			Err.Number = 1
		Else
			Err.Clear()
		End If
	End Sub

	'entetes pour la ListView
	Private Sub GetCaptions()
		' ReDim to 5 gives six slots, 0 to 5, one for each column constant.
		ReDim sCaptionArr(5)
		sCaptionArr(nIncludeIndex) = "Inclure"
		sCaptionArr(nNameIndex) = "Groupe Tabulation"
		sCaptionArr(nDescriptionIndex) = "Description"
		sCaptionArr(nStationStartIndex) = "Abscisse Début"
		sCaptionArr(nStationEndIndex) = "Abscisse Fin"
		sCaptionArr(nAlignNameIndex) = "Axe"
	End Sub
#End Region

End Class
