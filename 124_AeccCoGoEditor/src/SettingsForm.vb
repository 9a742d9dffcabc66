' Lets the user edit persisted preferences: four precision choices, nine ACI colours for temporary
' graphics, three draw toggles and the chain, traverse and side-shot layers. The constructor
' copies My.Settings into the controls and fills the layer combos from the active drawing. Colour
' buttons hold each pending colour in their BackColor through one shared picker until the OK
' handler converts them back and saves everything. The CloseButton handler reloads only the combo
' and check box values from My.Settings.
Imports Autodesk.AutoCAD.DatabaseServices


Friend Class SettingsForm

    ''' <summary>
    ''' InitializeComponent must run first so the controls exist. Each saved precision index must be
    ''' -1 or within its combo's item count, because an out-of-range SelectedIndex throws and
    ''' nothing in the constructor catches it.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim rec As Autodesk.AutoCAD.Colors.Color
        Dim xycoord As Integer
        Dim distance As Integer
        Dim direction As Integer
        Dim angle As Integer

        'load the combo boxes and buttons with users previous settings
        xycoord = My.Settings.iCoordAccu
        distance = My.Settings.iDistAccu
        direction = My.Settings.iDirectionAccu
        angle = My.Settings.iAngleAccu

        cboCoordXY.SelectedIndex = xycoord
        cboDistance.SelectedIndex = distance
        cboDirection.SelectedIndex = direction
        cboAngle.SelectedIndex = angle

        ' Each saved colour is an ACI number. FromColorIndex with ByAci builds an AutoCAD colour,
        ' and its ColorValue is the System.Drawing colour the button displays.
        rec = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, My.Settings.TempGraphicsTraverse)
        Me.ColorButtonTraverse.BackColor = rec.ColorValue

        rec = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, My.Settings.TempGraphicsSolution1)
        Me.ColorButtonOption1.BackColor = rec.ColorValue

        rec = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, My.Settings.TempGraphicsSolution2)
        Me.ColorButtonOption2.BackColor = rec.ColorValue

        rec = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, My.Settings.TempGraphicsSideShots)
        Me.ColorButtonSideShots.BackColor = rec.ColorValue

        rec = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, My.Settings.TempGraphicsChain)
        Me.ColorButtonChain.BackColor = rec.ColorValue

        rec = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, My.Settings.TempGraphicsPOB)
        Me.ColorPOBButton.BackColor = rec.ColorValue

        rec = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, My.Settings.TempGraphicsCurrentSide)
        Me.ColorCurrentSideButton.BackColor = rec.ColorValue

        rec = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, My.Settings.TempGraphicsPOC)
        Me.ColorPOCButton.BackColor = rec.ColorValue

        rec = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, My.Settings.TempGraphicsBalance)
        Me.ColorButtonBalanced.BackColor = rec.ColorValue

        Me.DrawChainCheckBox.Checked = My.Settings.DrawChain
        Me.TraverseCheckBox.Checked = My.Settings.DrawTraverse
        Me.SideShotCheckBox.Checked = My.Settings.DrawSideShot

        ' Filling the layers needs an active drawing; on any error LoadLayers leaves the three
        ' layer combos as filled so far.
        LoadLayers()

    End Sub

    ''' <summary>
    ''' Writes every control back into My.Settings and then saves.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Try

            Dim rec As Autodesk.AutoCAD.Colors.Color
            Dim cor As System.Drawing.Color

            cor = ColorButtonTraverse.BackColor
            ' The button colour is rebuilt as an RGB AutoCAD colour, and its ColorIndex is stored
            ' so the setting again holds the kind of value the constructor reads with
            ' FromColorIndex.
            rec = Autodesk.AutoCAD.Colors.Color.FromRgb(cor.R, cor.G, cor.B)
            My.Settings.TempGraphicsTraverse = rec.ColorIndex

            cor = ColorButtonOption1.BackColor
            rec = Autodesk.AutoCAD.Colors.Color.FromRgb(cor.R, cor.G, cor.B)
            My.Settings.TempGraphicsSolution1 = rec.ColorIndex

            cor = ColorButtonOption2.BackColor
            rec = Autodesk.AutoCAD.Colors.Color.FromRgb(cor.R, cor.G, cor.B)
            My.Settings.TempGraphicsSolution2 = rec.ColorIndex

            cor = ColorButtonSideShots.BackColor
            rec = Autodesk.AutoCAD.Colors.Color.FromRgb(cor.R, cor.G, cor.B)
            My.Settings.TempGraphicsSideShots = rec.ColorIndex

            cor = ColorButtonChain.BackColor
            rec = Autodesk.AutoCAD.Colors.Color.FromRgb(cor.R, cor.G, cor.B)
            My.Settings.TempGraphicsChain = rec.ColorIndex

            cor = ColorPOBButton.BackColor
            rec = Autodesk.AutoCAD.Colors.Color.FromRgb(cor.R, cor.G, cor.B)
            My.Settings.TempGraphicsPOB = rec.ColorIndex

            cor = ColorCurrentSideButton.BackColor
            rec = Autodesk.AutoCAD.Colors.Color.FromRgb(cor.R, cor.G, cor.B)
            My.Settings.TempGraphicsCurrentSide = rec.ColorIndex

            cor = ColorPOCButton.BackColor
            rec = Autodesk.AutoCAD.Colors.Color.FromRgb(cor.R, cor.G, cor.B)
            My.Settings.TempGraphicsPOC = rec.ColorIndex

            cor = ColorButtonBalanced.BackColor
            rec = Autodesk.AutoCAD.Colors.Color.FromRgb(cor.R, cor.G, cor.B)
            My.Settings.TempGraphicsBalance = rec.ColorIndex

            ' SelectedIndex is -1 when a combo has no selection; CShort keeps -1, which reloads
            ' later as no selection.
            My.Settings.iCoordAccu = CShort(cboCoordXY.SelectedIndex)
            My.Settings.iDistAccu = CShort(cboDistance.SelectedIndex)
            My.Settings.iDirectionAccu = CShort(cboDirection.SelectedIndex)
            My.Settings.iAngleAccu = CShort(cboAngle.SelectedIndex)

            My.Settings.DrawChain = DrawChainCheckBox.Checked
            My.Settings.DrawTraverse = TraverseCheckBox.Checked
            My.Settings.DrawSideShot = SideShotCheckBox.Checked

            ' These names come from the layer table that LoadLayers read when the form was built.
            ' A combo with no selection keeps the name already saved.
            My.Settings.ChainLayer = If(Me.ChainLayerCombo.SelectedItem Is Nothing, My.Settings.ChainLayer, Me.ChainLayerCombo.SelectedItem.ToString)
            My.Settings.TraverseLayer = If(Me.TraverseLayerCombo.SelectedItem Is Nothing, My.Settings.TraverseLayer, Me.TraverseLayerCombo.SelectedItem.ToString)
            My.Settings.SideShotLayer = If(Me.SideShotCombo.SelectedItem Is Nothing, My.Settings.SideShotLayer, Me.SideShotCombo.SelectedItem.ToString)

            ' Save persists the values for later sessions. Because every write shares one Try, an
            ' exception partway skips the remaining writes and Save with no message.
            My.Settings.Save()

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Restores only the four precision combos and three check boxes from the saved settings.
    ''' Colour buttons and layer combos keep what the user changed.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Call LoadSettings()
    End Sub

    ''' <summary>
    ''' Shows AutoCAD's colour dialog modally and copies the choice onto the given control's
    ''' BackColor.
    ''' </summary>
    Private Sub SetColor(ByVal button As Control)
        Dim Dialog As New Autodesk.AutoCAD.Windows.ColorDialog
        ' Limiting the dialog to the ACI tab keeps the picked colour an index colour, matching how
        ' the OK handler stores colours.
        Dialog.SetDialogTabs(Autodesk.AutoCAD.Windows.ColorDialog.ColorTabs.ACITab)
        Dim resp As DialogResult = Dialog.ShowDialog
        ' Cancelling leaves the button's colour, and so the pending setting, unchanged.
        If resp = DialogResult.OK Then
            button.BackColor = Dialog.Color.ColorValue
        End If
    End Sub

    ''' <summary>
    ''' Each colour button passes itself to SetColor. The button's BackColor is the only place its
    ''' pending choice is held.
    ''' </summary>
    Private Sub ColorButtonTraverse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorButtonTraverse.Click
        SetColor(Me.ColorButtonTraverse)
    End Sub

    Private Sub ColorButtonOption1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorButtonOption1.Click
        SetColor(Me.ColorButtonOption1)
    End Sub

    Private Sub ColorButtonOption2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorButtonOption2.Click
        SetColor(ColorButtonOption2)
    End Sub

    Private Sub ColorButtonSideShots_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorButtonSideShots.Click
        SetColor(ColorButtonSideShots)
    End Sub

    Private Sub ColorButtonChain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorButtonChain.Click
        SetColor(ColorButtonChain)
    End Sub

    Private Sub ColorPOBButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorPOBButton.Click
        SetColor(ColorPOBButton)
    End Sub

    Private Sub ColorPOCButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorPOCButton.Click
        SetColor(ColorPOCButton)
    End Sub

    Private Sub ColorCurrentSideButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorCurrentSideButton.Click
        SetColor(ColorCurrentSideButton)
    End Sub

    Private Sub ColorButtonBalanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorButtonBalanced.Click
        SetColor(ColorButtonBalanced)
    End Sub

    ''' <summary>
    ''' Any exception, such as a saved index outside a combo's range, stops the remaining
    ''' assignments silently.
    ''' </summary>
    Private Sub LoadSettings()
        Try
            cboCoordXY.SelectedIndex = My.Settings.iCoordAccu
            cboDistance.SelectedIndex = My.Settings.iDistAccu
            cboDirection.SelectedIndex = My.Settings.iDirectionAccu
            cboAngle.SelectedIndex = My.Settings.iAngleAccu

            DrawChainCheckBox.Checked = My.Settings.DrawChain
            TraverseCheckBox.Checked = My.Settings.DrawTraverse
            SideShotCheckBox.Checked = My.Settings.DrawSideShot
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Lists every layer of the active drawing in all three layer combos and selects each combo's
    ''' saved layer name. The lists are appended, so this should run once per form, on empty combos.
    ''' </summary>
    Private Sub LoadLayers()
        Try
            Dim docs As Autodesk.AutoCAD.ApplicationServices.DocumentCollection
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database
            Dim chnlyr, sslyr, txlyr As String
            Dim acCurEd As Autodesk.AutoCAD.EditorInput.Editor
            docs = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager
            acCurEd = docs.MdiActiveDocument.Editor
            db = docs.MdiActiveDocument.Database
            chnlyr = My.Settings.ChainLayer
            txlyr = My.Settings.TraverseLayer
            sslyr = My.Settings.SideShotLayer

            Dim myTransactionManager As TransactionManager = db.TransactionManager
            ' The layer table and its records are opened only ForRead, so the transaction reads
            ' the drawing without changing it.
            Using myTrans As Transaction = myTransactionManager.StartTransaction()
                Dim lyrtable As LayerTable
                lyrtable = myTrans.GetObject(db.LayerTableId, OpenMode.ForRead, False)

                Dim o As New ObjectIdCollection
                ' Items are appended in table order, so counter equals the index the current layer
                ' name gets in each combo.
                Dim counter As Integer = 0
                For Each lyr As ObjectId In lyrtable
                    Dim loopBlock As LayerTableRecord
                    loopBlock = myTrans.GetObject(lyr, OpenMode.ForRead, False)

                    ChainLayerCombo.Items.Add(loopBlock.Name.ToString)
                    ' With layers 0, Chain and Traverse and ChainLayer set to Chain, the match
                    ' comes at counter 1 and ChainLayerCombo.SelectedIndex becomes 1. A saved name
                    ' that matches no layer leaves the combo without a selection.
                    If loopBlock.Name.ToString = chnlyr Then
                        ChainLayerCombo.SelectedIndex = counter
                    End If

                    TraverseLayerCombo.Items.Add(loopBlock.Name.ToString)
                    If loopBlock.Name.ToString = txlyr Then
                        TraverseLayerCombo.SelectedIndex = counter
                    End If

                    SideShotCombo.Items.Add(loopBlock.Name.ToString)
                    If loopBlock.Name.ToString = sslyr Then
                        SideShotCombo.SelectedIndex = counter
                    End If

                    ' Each record is disposed once its name has been copied; the combos keep only
                    ' the strings.
                    loopBlock.Dispose()
                    counter += 1
                Next

                ' Commit the transaction x-> does not modify the db
                myTrans.Commit()
                myTrans.Dispose()
                myTransactionManager.Dispose()
            End Using

        Catch

        End Try
    End Sub

End Class
