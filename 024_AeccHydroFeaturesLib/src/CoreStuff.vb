' Helpers for the active AutoCAD document: user prompts that pick polylines or alignments, layer
' lookup, creation, switching and deletion, adding lines and lightweight polylines to the current
' space, and building a table from plain structures. Most writing helpers lock the document, open
' an OpenCloseTransaction, commit on success or abort in a Catch, and then release the lock.
' Failures come back as False, an empty string or ObjectId.Null rather than as exceptions.
' SelectSinglePolylineOrAlignment stores its pick in the shared m_SelectionSets slots, which
' ClearSelectionSet empties. SelectPolylines turns its picks into PlineData through
' ConvertLWPolylineToPlineData, and CreateTable resolves its style through GetTableStyleId before
' it builds anything.
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module CoreStuff
    'Utility Class for Managing AutoCAD Stuff


    Public m_SelectionSets(1) As SelectionSet

    ''' <summary>
    ''' Values follow a 3x3 grid numbered row by row, from top-left 1 to bottom-right 9. CreateTable
    ''' assigns them directly to cell Alignment, so the numbers must stay as they are.
    ''' </summary>
    Public Enum eCellAlignment
        kBottomCenter = 8
        kBottomLeft = 7
        kBottomRight = 9
        kMiddleCenter = 5
        kMiddleLeft = 4
        kMiddleRight = 6
        kTopCenter = 2
        kTopLeft = 1
        kTopRight = 3
    End Enum

    ''' <summary>
    ''' Prompts until the user picks one polyline or alignment or cancels. On success it stores the
    ''' selection set in m_SelectionSets at Index and returns True. Cancel returns False and leaves
    ''' the slot untouched, and an Index outside 0..1 throws in SetValue, which the inner Catch
    ''' turns into False.
    ''' </summary>
    Public Function SelectSinglePolylineOrAlignment(ByVal PromptString As String, ByVal Index As Integer, ByRef Emsg As String) As Boolean
        Dim bRet As Boolean = False
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim oTrans As OpenCloseTransaction
            Dim TransMgr As TransactionManager = doc.TransactionManager


            oTrans = TransMgr.StartOpenCloseTransaction()
            Try
                Dim ed As Editor = doc.Editor
                ' The filter brackets three entity type names between "<or" and "or>", so only
                ' old-style polylines, lightweight polylines and Civil 3D alignments can be
                ' picked. The array size 4 gives exactly five elements.
                Dim AlignTypValue As New TypedValue(DxfCode.Operator, "<or")
                Dim PlineTypedValue As New TypedValue(DxfCode.Start, "Polyline")
                Dim LwPlineTypedValue As New TypedValue(DxfCode.Start, "LWPolyline")
                Dim AlignTypedValue As New TypedValue(DxfCode.Start, "AECC_ALIGNMENT")
                Dim OrSelectFilter As New TypedValue(DxfCode.Operator, "or>")
                Dim tvs As TypedValue() = New TypedValue(4) {AlignTypValue, PlineTypedValue, LwPlineTypedValue, AlignTypedValue, OrSelectFilter}
                Dim SelFilters As New SelectionFilter(tvs)
                Dim Opts As New PromptSelectionOptions
                Opts.MessageForAdding = PromptString
                ' SingleOnly ends the prompt after the first pick, so a successful result normally
                ' holds one object.
                Opts.SingleOnly = True
                Dim bEscape As Boolean = False
                ' The loop repeats on any status other than OK or Cancel, showing a warning each
                ' time, so it ends only with a valid pick or a cancel.
                While bEscape = False
                    Dim oPtsRes As PromptSelectionResult = ed.GetSelection(Opts, SelFilters)
                    ' CmdLine redraws the command line prompt after each GetSelection returns.
                    CmdLine("")
                    Select Case (oPtsRes.Status)
                        Case PromptStatus.OK
                            Dim sset As SelectionSet = oPtsRes.Value
                            ' Only this branch ends the loop with success; a selection with two or
                            ' more objects shows a warning and prompts again.
                            If sset.Count < 2 Then
                                m_SelectionSets.SetValue(sset, Index)
                                bEscape = True
                                bRet = True
                            ElseIf sset.Count >= 2 Then
                                MsgBox(My.Resources.AeccHFL_MoreThanOnePLineOrAlignmentSelected, MsgBoxStyle.Exclamation, C3DFuncs.GetCivilAppName())
                            Else
                                MsgBox(My.Resources.AeccHFL_NoPlineOrAlignmentSelected, MsgBoxStyle.Exclamation, C3DFuncs.GetCivilAppName())
                            End If

                        Case PromptStatus.Cancel
                            bEscape = True
                        Case Else
                            MsgBox(My.Resources.AeccHFL_NoPlineOrAlignmentSelected, MsgBoxStyle.Exclamation, C3DFuncs.GetCivilAppName())
                    End Select
                End While
                ' The transaction opens no objects here, so committing it changes nothing in the
                ' drawing.
                oTrans.Commit()

            Catch ex As System.Exception
                oTrans.Abort()
                bRet = False
            End Try


        Catch ex As Exception
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Prompts for any number of polylines, optionally moves each one to NewLayerName, and appends
    ''' a PlineData for each one to Plines without clearing it first. If Plines is Nothing, nothing
    ''' is prompted and the function returns False. The return value reflects only the last
    ''' conversion attempted.
    ''' </summary>
    Public Function SelectPolylines(ByVal PromptString As String, ByVal bChangeLayer As Boolean, ByVal NewLayerName As String, _
                                    ByRef Plines As List(Of PlineData), ByRef Emsg As String) As Boolean
        Dim bRet As Boolean = False
        If (Plines Is Nothing = False) Then
            Try
                Dim doc As Document = Application.DocumentManager.MdiActiveDocument
                ' AutoWrite locking is needed because the picked entities are opened for write and
                ' their layer may change.
                Dim docLock As DocumentLock = doc.LockDocument(DocumentLockMode.AutoWrite, Nothing, Nothing, False)
                Try
                    Dim oTrans As OpenCloseTransaction
                    Dim TransMgr As TransactionManager = doc.TransactionManager


                    oTrans = TransMgr.StartOpenCloseTransaction()
                    Try
                        Dim ed As Editor = doc.Editor
                        Dim PlineTypedValue As New TypedValue(DxfCode.Start, "Polyline")
                        Dim LwPlineTypedValue As New TypedValue(DxfCode.Start, "LWPolyline")
                        Dim OrSelectFilter As New TypedValue(DxfCode.Operator, "or>")
                        Dim AlignTypValue As New TypedValue(DxfCode.Operator, "<or")
                        ' Same OR filter as the single-pick version but without alignments: four
                        ' elements, polylines and lightweight polylines only.
                        Dim tvs As TypedValue() = New TypedValue(3) {AlignTypValue, PlineTypedValue, LwPlineTypedValue, OrSelectFilter}
                        Dim SelFilters As New SelectionFilter(tvs)
                        Dim Opts As New PromptSelectionOptions
                        Opts.MessageForAdding = PromptString
                        Dim bEscape As Boolean = False
                        While bEscape = False
                            Dim oPtsRes As PromptSelectionResult = ed.GetSelection(Opts, SelFilters)
                            CmdLine("")
                            Select Case (oPtsRes.Status)
                                Case PromptStatus.OK
                                    Dim sset As SelectionSet = oPtsRes.Value
                                    If sset.Count > 0 Then
                                        Dim ThisObj As SelectedObject
                                        Dim objID As ObjectId

                                        For Each ThisObj In sset
                                            objID = ThisObj.ObjectId
                                            If (objID.IsNull = False) Then
                                                ' Entities are opened ForWrite even when the layer
                                                ' is not changed, because the layer assignment below
                                                ' may modify them.
                                                Dim oEnt As Entity = DirectCast(oTrans.GetObject(objID, OpenMode.ForWrite), Entity)
                                                If bChangeLayer Then
                                                    ' The layer change is applied to the original entity
                                                    ' before any conversion, so it persists when the
                                                    ' transaction commits.
                                                    oEnt.Layer = NewLayerName
                                                End If
                                                Dim oPline As Polyline = TryCast(oEnt, Polyline)
                                                ' An old-style 2D polyline is copied into a
                                                ' temporary lightweight Polyline. False in
                                                ' ConvertFrom keeps the copy out of the database, so
                                                ' the original stays untouched. Entities that are
                                                ' neither kind leave oPline as Nothing, and the
                                                ' conversion then fails inside its own Try and
                                                ' returns False, so nothing is added for them.
                                                If oPline Is Nothing AndAlso TypeOf oEnt Is Polyline2d Then
                                                    oPline = New Polyline()
                                                    oPline.ConvertFrom(oEnt, False)
                                                End If

                                                Dim oPlineData As New PlineData
                                                bRet = ConvertLWPolylineToPlineData(oPline, oPlineData)
                                                If bRet Then
                                                    Plines.Add(oPlineData)
                                                End If
                                                ' Only the temporary copy has a null ObjectId; a
                                                ' lightweight polyline opened from the database is
                                                ' owned by the transaction and must not be disposed
                                                ' here.
                                                If oPline IsNot Nothing AndAlso oPline.ObjectId.IsNull Then
                                                    oPline.Dispose()
                                                End If

                                                ' Any non-empty selection with at least one valid id
                                                ' ends the loop, so the user is prompted again only
                                                ' when the selection is empty or the prompt failed.
                                                bEscape = True
                                            End If
                                        Next

                                    Else
                                        MsgBox(My.Resources.AeccHFL_NoPlineSelected, MsgBoxStyle.Exclamation, C3DFuncs.GetCivilAppName())
                                    End If

                                Case PromptStatus.Cancel
                                    bEscape = True
                                Case Else
                                    MsgBox(My.Resources.AeccHFL_NoPlineSelected, MsgBoxStyle.Exclamation, C3DFuncs.GetCivilAppName())
                            End Select
                        End While


                        oTrans.Commit()
                        ' The lock is released on every path: after commit, in the inner Catch,
                        ' and in the outer Catch.
                        docLock.Dispose()

                    Catch ex As System.Exception
                        oTrans.Abort()
                        docLock.Dispose()
                        bRet = False
                    End Try
                Catch ex As System.Exception
                    docLock.Dispose()
                    bRet = False
                End Try

            Catch ex As System.Exception
                bRet = False
            End Try
        End If
        Return bRet
    End Function


    ''' <summary>
    ''' Empties slot Index of m_SelectionSets and always returns True. There is no Try here, so an
    ''' index outside 0..1 throws to the caller.
    ''' </summary>
    Public Function ClearSelectionSet(ByVal Index As Integer) As Boolean
        Dim bRet As Boolean = False

        m_SelectionSets.SetValue(Nothing, Index)
        bRet = True


        Return bRet
    End Function

    ''' <summary>
    ''' Returns the folder of the active drawing's file name, or an empty string if any step throws.
    ''' </summary>
    Public Function GetDwgPath() As String
        Dim RetVal As String = ""
        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument

            RetVal = System.IO.Path.GetDirectoryName(doc.Database.Filename)


        Catch ex As Exception
            RetVal = ""
        End Try

        Return RetVal
    End Function

    ''' <summary>
    ''' Returns the active Document's Name, or an empty string if there is no active document or the
    ''' call throws.
    ''' </summary>
    Public Function GetDwgName() As String

        Dim RetVal As String = ""
        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument

            RetVal = doc.Name

        Catch ex As Exception
            RetVal = ""
        End Try

        Return RetVal
    End Function


    ''' <summary>
    ''' Finds the layer named LName, creating it if absent, and makes it the drawing's current
    ''' layer. Returns True when a layer id was found or created.
    ''' </summary>
    Public Function SetCurrentLayer(ByVal LName As String) As Boolean
        Dim bRet As Boolean = False
        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim docLock As DocumentLock = doc.LockDocument(DocumentLockMode.AutoWrite, Nothing, Nothing, False)
            Try
                Dim oTrans As OpenCloseTransaction
                Dim TransMgr As TransactionManager = doc.TransactionManager


                oTrans = TransMgr.StartOpenCloseTransaction()
                Try
                    ' Create a LayerTable object and a LayerTableRecord
                    ' object to set as the current working layer.
                    Dim acLyrTbl As LayerTable

                    acLyrTbl = oTrans.GetObject(doc.Database.LayerTableId, OpenMode.ForWrite)

                    Dim LayerId As ObjectId = ObjectId.Null

                    For Each objId As ObjectId In acLyrTbl

                        Dim acLyrTblRec As LayerTableRecord
                        acLyrTblRec = oTrans.GetObject(objId, OpenMode.ForRead)
                        ' Matching ignores case, so "Water" reuses an existing layer "WATER"
                        ' instead of creating a second one.
                        If String.Equals(acLyrTblRec.Name, LName, StringComparison.OrdinalIgnoreCase) Then
                            LayerId = objId
                            Exit For
                        End If
                    Next

                    If LayerId.IsNull Then
                        'Create the Layer
                        Dim pLayer As New LayerTableRecord
                        pLayer.Name = LName
                        ' A new record gets only its name; colour, linetype and other properties
                        ' are left at their defaults.
                        LayerId = acLyrTbl.Add(pLayer)
                        oTrans.AddNewlyCreatedDBObject(pLayer, True)
                    End If

                    bRet = (LayerId.IsNull = False)

                    ' Clayer is set after Commit, so a newly created layer is already part of the
                    ' database when it becomes current. The document lock is still held at that
                    ' point.
                    oTrans.Commit()
                    ' Set the current layer.
                    doc.Database.Clayer = LayerId
                    docLock.Dispose()


                Catch ex As System.Exception
                    oTrans.Abort()
                    docLock.Dispose()
                    bRet = False
                End Try
            Catch ex As System.Exception
                docLock.Dispose()
                bRet = False
            End Try
        Catch ex As Exception
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Reads the current layer's name through a read-only transaction without locking the document;
    ''' returns an empty string on any failure.
    ''' </summary>
    Public Function GetCurrentLayerName() As String

        Dim RetVal As String = ""
        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument

            Dim oTrans As OpenCloseTransaction
            Dim transMgr As TransactionManager = doc.TransactionManager

            oTrans = transMgr.StartOpenCloseTransaction()
            Try

                Dim LayerObjId As ObjectId = doc.Database.Clayer
                ' Clayer holds the ObjectId of the current layer's record, which is opened here
                ' only to read its Name.
                Dim LayerTableRec As LayerTableRecord = DirectCast(oTrans.GetObject(LayerObjId, OpenMode.ForRead), LayerTableRecord)
                RetVal = LayerTableRec.Name

                oTrans.Commit()


            Catch ex As System.Exception
                oTrans.Abort()
                RetVal = ""
            End Try


        Catch ex As Exception
            RetVal = ""
        End Try

        Return RetVal
    End Function

    ''' <summary>
    ''' Same find-or-create step as SetCurrentLayer but leaves the current layer unchanged; returns
    ''' True when the layer exists afterwards.
    ''' </summary>
    Public Function EnsureLayer(ByVal LName As String) As Boolean
        Dim bRet As Boolean = False
        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim docLock As DocumentLock = doc.LockDocument(DocumentLockMode.AutoWrite, Nothing, Nothing, False)
            Try
                Dim oTrans As OpenCloseTransaction
                Dim TransMgr As TransactionManager = doc.TransactionManager


                oTrans = TransMgr.StartOpenCloseTransaction()
                Try
                    Dim acLyrTbl As LayerTable

                    acLyrTbl = oTrans.GetObject(doc.Database.LayerTableId, OpenMode.ForWrite)

                    Dim LayerId As ObjectId = ObjectId.Null

                    For Each objId As ObjectId In acLyrTbl

                        Dim acLyrTblRec As LayerTableRecord
                        acLyrTblRec = oTrans.GetObject(objId, OpenMode.ForRead)
                        If String.Equals(acLyrTblRec.Name, LName, StringComparison.OrdinalIgnoreCase) Then
                            LayerId = objId
                            Exit For
                        End If
                    Next

                    If LayerId.IsNull Then
                        'Create the Layer
                        Dim pLayer As New LayerTableRecord
                        pLayer.Name = LName
                        LayerId = acLyrTbl.Add(pLayer)
                        oTrans.AddNewlyCreatedDBObject(pLayer, True)
                    End If

                    bRet = (LayerId.IsNull = False)

                    oTrans.Commit()

                    docLock.Dispose()


                Catch ex As System.Exception
                    oTrans.Abort()
                    docLock.Dispose()
                    bRet = False
                End Try
            Catch ex As System.Exception
                docLock.Dispose()
                bRet = False
            End Try
        Catch ex As Exception
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Looks up LName case-insensitively in MyDb using the caller's transaction manager and takes
    ''' no document lock itself. When bForce is True and the layer is missing, it creates it. It
    ''' returns ObjectId.Null when the layer is absent and not forced, or when anything throws.
    ''' </summary>
    Public Function GetLayerId(ByVal LName As String, ByVal bForce As Boolean, ByRef MyDb As Database, ByRef CurTransactionMgr As TransactionManager) As ObjectId
        Dim ResultID As ObjectId = ObjectId.Null
        Dim oTrans As OpenCloseTransaction
        oTrans = CurTransactionMgr.StartOpenCloseTransaction()
        Try
            'get the layer table

            Dim oLayerTable As LayerTable = DirectCast(oTrans.GetObject(MyDb.LayerTableId, OpenMode.ForWrite), LayerTable)
            ' See if the layer already exists, if yes get its id

            For Each objId As ObjectId In oLayerTable

                Dim acLyrTblRec As LayerTableRecord = DirectCast(oTrans.GetObject(objId, OpenMode.ForRead), LayerTableRecord)
                If String.Equals(acLyrTblRec.Name, LName, StringComparison.OrdinalIgnoreCase) Then
                    ResultID = objId

                    Exit For
                End If
            Next
            ' With bForce False, a missing layer simply leaves ResultID null; the caller must
            ' check IsNull.
            If bForce Then
                'NOW, Maybe, we have an object ID or Not.  But if we are forcing the existence, create the layer if needed
                If (ResultID.IsNull = True) Then
                    'Create the Layer
                    Dim pLayer As New LayerTableRecord
                    pLayer.Name = LName
                    ResultID = oLayerTable.Add(pLayer)
                    oTrans.AddNewlyCreatedDBObject(pLayer, True)

                End If
            End If
            oTrans.Commit()
        Catch ex As Exception
            oTrans.Abort()
            ' The message is built only into a local variable and the caller receives just the
            ' null id.
            Dim emsg As String = "GetLayerId(...) failed - " + ex.Message
            ResultID = ObjectId.Null
        End Try
        Return ResultID

    End Function


    ''' <summary>
    ''' Erases the first layer whose name matches LName, ignoring case. Returns False when no layer
    ''' matches, or when anything throws, in which case the transaction is aborted and nothing is
    ''' erased.
    ''' </summary>
    Public Function DeleteLayer(ByVal LName As String) As Boolean
        Dim bRet As Boolean = False
        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim oTrans As OpenCloseTransaction
            Dim TransMgr As TransactionManager = doc.TransactionManager


            oTrans = TransMgr.StartOpenCloseTransaction()
            Try
                Dim acLyrTbl As LayerTable

                acLyrTbl = oTrans.GetObject(doc.Database.LayerTableId, OpenMode.ForRead)

                Dim LayerId As ObjectId = ObjectId.Null

                For Each objId As ObjectId In acLyrTbl

                    Dim acLyrTblRec As LayerTableRecord
                    ' Each record is opened ForWrite while scanning so that a match can be erased
                    ' without reopening it.
                    acLyrTblRec = oTrans.GetObject(objId, OpenMode.ForWrite)
                    If String.Equals(acLyrTblRec.Name, LName, StringComparison.OrdinalIgnoreCase) Then
                        acLyrTblRec.Erase()
                        bRet = True
                        Exit For
                    End If
                Next


                oTrans.Commit()


            Catch ex As System.Exception
                oTrans.Abort()
                bRet = False
            End Try
        Catch ex As Exception
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Draws one Line in the current space from StartLine to EndLine; each array supplies the X, Y
    ''' and Z passed to the Point3d constructor.
    ''' </summary>
    Public Function AddLine(ByVal StartLine As Double(), ByVal EndLine As Double()) As Boolean
        Dim bRet As Boolean = False
        Try

            Dim LineStartPt As New Point3d(StartLine)
            Dim LineEndPt As New Point3d(EndLine)
            ' The Line is built before the document is locked; it enters the database only through
            ' AppendEntity below.
            Dim oLine As New Line(LineStartPt, LineEndPt)


            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim docLock As DocumentLock = doc.LockDocument(DocumentLockMode.AutoWrite, Nothing, Nothing, False)
            Try
                Dim oTrans As OpenCloseTransaction
                Dim TransMgr As TransactionManager = doc.TransactionManager
                oTrans = TransMgr.StartOpenCloseTransaction()
                Try
                    'get blocktable record for current space

                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = oTrans.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite)

                    ' True when AppendEntity returns a non-null id; AddNewlyCreatedDBObject then
                    ' registers the entity with the transaction so Commit finalises it.
                    bRet = (acBlkTblRec.AppendEntity(oLine).IsNull = False)
                    oTrans.AddNewlyCreatedDBObject(oLine, True)
                    oTrans.Commit()

                    docLock.Dispose()
                Catch ex As System.Exception
                    oTrans.Abort()
                    docLock.Dispose()
                    bRet = False
                End Try
            Catch ex As System.Exception
                docLock.Dispose()
                bRet = False
            End Try

        Catch ex As Exception
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Builds a lightweight polyline through Points, in order, and appends it to MyDb's current
    ''' space through the caller's transaction manager, without a document lock. Returns the new
    ''' ObjectId, or ObjectId.Null on failure.
    ''' </summary>
    Public Function CreateLWPolyline(ByVal Points As Point2dCollection, ByRef MyDb As Database, ByRef CurTransactionMgr As TransactionManager) As ObjectId
        Dim ResultID As ObjectId = ObjectId.Null
        Try
            Dim LWpline As New Polyline(Points.Count)
            Dim cnt As Integer = 0
            For Each pt As Point2d In Points
                ' Each vertex gets bulge 0, so every segment is straight, and start and end width
                ' 1; three points yield vertices 0, 1 and 2.
                LWpline.AddVertexAt(cnt, pt, 0, 1, 1)
                cnt = cnt + 1
            Next

            ' Add the new object to the current space and the transaction
            Dim BlockTableRecordId As ObjectId = MyDb.CurrentSpaceId
            Dim oTrans As OpenCloseTransaction = CurTransactionMgr.StartOpenCloseTransaction()
            Try
                Dim bt As BlockTableRecord = DirectCast(oTrans.GetObject(BlockTableRecordId, OpenMode.ForWrite), BlockTableRecord)
                ResultID = bt.AppendEntity(LWpline)
                oTrans.AddNewlyCreatedDBObject(LWpline, True)
                oTrans.Commit()

            Catch ex As Exception
                oTrans.Abort()
                Dim emsg As String = "AddLWPolyline(...) failed - " + ex.Message
                LWpline = Nothing
                ResultID = ObjectId.Null
            End Try
        Catch ex As Exception
            Dim emsg As String = "AddLWPolyline(...) failed - " + ex.Message
            ResultID = ObjectId.Null
        End Try
        Return ResultID
    End Function

    ''' <summary>
    ''' A plain snapshot of a lightweight polyline: its elevation, its area, and one [X, Y] pair per
    ''' vertex in vertex order.
    ''' </summary>
    Public Structure PlineData
        Dim Elevation As Double
        Dim Area As Double
        Dim Coordinates As List(Of List(Of Double))
    End Structure

    ''' <summary>
    ''' Fills PlineDataObj from Pline and returns True. An existing Coordinates list is cleared and
    ''' reused, otherwise a new one is created. Example: a closed square with four vertices gives
    ''' four two-element lists, and the first vertex is not repeated at the end. A Nothing Pline
    ''' throws on the first access and returns False.
    ''' </summary>
    Public Function ConvertLWPolylineToPlineData(ByVal Pline As Polyline, ByRef PlineDataObj As PlineData) As Boolean
        Dim bRet As Boolean = False
        Try
            With PlineDataObj
                .Area = Pline.Area
                .Elevation = Pline.Elevation
                If .Coordinates Is Nothing Then
                    .Coordinates = New List(Of List(Of Double))
                Else
                    .Coordinates.Clear()
                End If

                ' Only X and Y are taken per vertex; the shared Z is kept once as Elevation.
                If Pline.NumberOfVertices > 0 Then
                    Dim i As Integer
                    For i = 0 To Pline.NumberOfVertices - 1
                        Dim pt2d As Point2d = Pline.GetPoint2dAt(i)
                        Dim ptList As New List(Of Double)
                        ptList.Add(pt2d.X)
                        ptList.Add(pt2d.Y)
                        .Coordinates.Add(ptList)
                    Next
                End If
            End With
            bRet = True
        Catch ex As Exception
            bRet = False
        End Try
        Return bRet
    End Function

#Region "Worst Table in the world is made in 2012"

    ''' <summary>
    ''' Describes the whole table. Row 0 is the title, row 1 is the headers from m_HeaderDatas, and
    ''' each RowData becomes one data row from row 2 on. The header count sets the number of
    ''' columns.
    ''' </summary>
    Public Structure TableData
        Dim m_Location As Point3d
        Dim m_Title As String
        Dim m_TitleHeight As Double
        Dim m_TitleAlignment As eCellAlignment
        Dim m_HeaderRowHeight As Double
        Dim m_HeaderDatas As List(Of HeaderData)
        Dim m_RowDatas As List(Of RowData)
    End Structure
    ''' <summary>
    ''' One column: its header text, its starting width, its text height and its alignment.
    ''' </summary>
    Public Structure HeaderData
        Dim m_Value As String
        Dim m_Width As Double
        Dim m_TextHeight As Double
        Dim m_kAlignment As eCellAlignment
    End Structure

    ''' <summary>
    ''' One data row; it is filled only when its cell count equals the table's column count.
    ''' </summary>
    Public Structure RowData
        Dim m_RowHeight As Double
        Dim m_Cells As List(Of CellData)
    End Structure

    Public Structure CellData
        Dim m_Value As String
        Dim m_kAlignment As eCellAlignment
        Dim m_TextHeight As Double
    End Structure

    ''' <summary>
    ''' Builds a Table from TableDataObj in the current space, styled by TableStyleName, whose
    ''' margins are raised to at least CellMarginSize. Returns True when the table was appended. An
    ''' empty m_HeaderDatas or a Nothing m_RowDatas throws on access, and the function then returns
    ''' False.
    ''' </summary>
    Public Function CreateTable(ByVal TableDataObj As TableData, ByVal TableStyleName As String, ByVal CellMarginSize As Double) As Boolean
        Dim bRet As Boolean = False
        ' The style is resolved first, under its own lock and transaction, before this function
        ' locks the document and starts building.
        Dim tabStyleID As ObjectId = GetTableStyleId(TableStyleName, CellMarginSize, True)

        ' Get the current document and database
        Try
            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.AutoWrite, Nothing, Nothing, False)
            Try
                Dim acTransMgr As TransactionManager = acDoc.TransactionManager
                Dim acTrans As OpenCloseTransaction = acTransMgr.StartOpenCloseTransaction
                Dim acCurDb As Database = acDoc.Database

                Try
                    ' Open the current space block table record for write
                    Dim acBlkTblRec As BlockTableRecord = DirectCast(acTrans.GetObject(acCurDb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                    ' Create a table object
                    Dim acTable As New Table
                    acTable.TableStyle = tabStyleID
                    acTable.Position = TableDataObj.m_Location

                    'Deal with Title thingy 
                    acTable.Rows.Item(0).Height = TableDataObj.m_TitleHeight
                    ' The code relies on a new Table starting with row 0 and column 0; those
                    ' become the title row and the first column.
                    acTable.Columns.Item(0).Width = TableDataObj.m_HeaderDatas(0).m_Width
                    ' Rows and columns are inserted before any cell is filled. With 2 headers and
                    ' 3 data rows, this gives rows 0..4 and columns 0..1.
                    acTable.InsertRows(1, TableDataObj.m_HeaderRowHeight, 1)

                    For i As Integer = 0 To TableDataObj.m_RowDatas.Count - 1
                        acTable.InsertRows(i + 2, TableDataObj.m_RowDatas(i).m_RowHeight, 1)
                    Next

                    For c As Integer = 1 To TableDataObj.m_HeaderDatas.Count - 1
                        acTable.InsertColumns(c, TableDataObj.m_HeaderDatas(c).m_Width, 1)
                    Next
                    ' Row 0 is merged only after every column exists, so the title spans the full
                    ' width.
                    Dim CellRng As CellRange = acTable.Rows.Item(0)
                    acTable.MergeCells(CellRng)
                    ' A new cell has no content item, so Contents.Add() must come before
                    ' Contents.Item(0) is used.
                    acTable.Cells.Item(0, 0).Contents.Add()
                    acTable.Cells.Item(0, 0).Contents.Item(0).Value = TableDataObj.m_Title
                    acTable.Cells.Item(0, 0).Contents.Item(0).TextHeight = TableDataObj.m_TitleHeight
                    acTable.Cells.Item(0, 0).Alignment = TableDataObj.m_TitleAlignment
                    For c As Integer = 0 To TableDataObj.m_HeaderDatas.Count - 1

                        acTable.Cells.Item(1, c).Contents.Add()
                        acTable.Cells.Item(1, c).Contents.Item(0).Value = TableDataObj.m_HeaderDatas(c).m_Value
                        acTable.Cells.Item(1, c).Contents.Item(0).TextHeight = TableDataObj.m_HeaderDatas(c).m_TextHeight
                        acTable.Cells.Item(1, c).Alignment = TableDataObj.m_HeaderDatas(c).m_kAlignment
                    Next

                    'End of the header stuff...now for ze datas

                    Dim ColumnWidthTextHeightMultiplier As Double = 5.5
                    Dim iRow As Integer = 2
                    For Each ThisRow As RowData In TableDataObj.m_RowDatas
                        ' A row whose cell count differs from the column count is left empty, but
                        ' iRow still advances, so later rows keep their positions.
                        If ThisRow.m_Cells.Count = acTable.Columns.Count Then
                            For c As Integer = 0 To TableDataObj.m_HeaderDatas.Count - 1
                                Dim thiscell As CellData = ThisRow.m_Cells(c)
                                acTable.Cells.Item(iRow, c).Contents.Add()
                                acTable.Cells.Item(iRow, c).Contents.Item(0).Value = thiscell.m_Value
                                ' Example: "123.45" has 6 characters, giving 6 × 5.5 = 33. A
                                ' column that is 25 wide grows to 33, while one that is 40 wide
                                ' stays 40. Widths only grow, and header text is not measured.
                                Dim ValWidth As Double = (CType(thiscell.m_Value.Length, Double) * ColumnWidthTextHeightMultiplier)

                                If ValWidth > acTable.Columns.Item(c).Width Then
                                    acTable.Columns.Item(c).Width = ValWidth
                                End If
                                acTable.Cells.Item(iRow, c).Alignment = thiscell.m_kAlignment
                                acTable.Cells.Item(iRow, c).Contents.Item(0).TextHeight = thiscell.m_TextHeight
                            Next
                        End If
                        iRow = iRow + 1
                    Next

                    ' Add the new object to the block table record and the transaction
                    Dim TableObjId As ObjectId = acBlkTblRec.AppendEntity(acTable)
                    bRet = (TableObjId.IsNull = False)
                    acTrans.AddNewlyCreatedDBObject(acTable, True)
                    acTrans.Commit()

                    acDocLock.Dispose()
                Catch ex As Exception
                    acTrans.Abort()
                    acDocLock.Dispose()
                    bRet = False
                End Try
            Catch ex As Exception
                acDocLock.Dispose()
                bRet = False
            End Try
        Catch ex As Exception
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Returns the id of the table style named TableStyleName. If it exists, its vertical and
    ''' horizontal margins are raised to at least MarginSize; if it is missing and bForce is True, a
    ''' new style is created with both margins set to MarginSize. A missing style without bForce, or
    ''' any failure, gives ObjectId.Null.
    ''' </summary>
    Public Function GetTableStyleId(ByVal TableStyleName As String, ByVal MarginSize As Double, bForce As Boolean) As ObjectId
        Dim ResultID As ObjectId = ObjectId.Null
        Try
            'get the table style 
            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.AutoWrite, Nothing, Nothing, False)
            Try
                Dim acCurDb As Database = acDoc.Database

                Dim TSDOBJId As ObjectId = acCurDb.TableStyleDictionaryId
                Dim acTransMgr As TransactionManager = acDoc.TransactionManager
                Dim acTrans As OpenCloseTransaction = acTransMgr.StartOpenCloseTransaction
                Try
                    Dim dTabStyleDict As DBDictionary = DirectCast(acTrans.GetObject(TSDOBJId, OpenMode.ForWrite), DBDictionary)
                    Try
                        ' GetAt throws when the name is absent; the empty Catch turns that into a
                        ' null ResultID so the create branch below can run.
                        ResultID = dTabStyleDict.GetAt(TableStyleName)
                    Catch ex As Exception
                    End Try

                    If ResultID.IsNull Then
                        If bForce = True Then
                            Dim acTableStyle As New TableStyle()
                            If acTableStyle IsNot Nothing Then

                                ' Set the limits of TableStyle object
                                acTableStyle.VerticalCellMargin = MarginSize
                                acTableStyle.HorizontalCellMargin = MarginSize
                                ' SetAt adds the style under the given name and returns its id,
                                ' which then has to be registered with the transaction.
                                ResultID = dTabStyleDict.SetAt(TableStyleName, acTableStyle)
                                acTrans.AddNewlyCreatedDBObject(acTableStyle, True)
                            End If
                        End If
                    Else
                        Dim myTabStyle As TableStyle = DirectCast(acTrans.GetObject(ResultID, OpenMode.ForWrite), TableStyle)
                        ' Margins are only raised, never lowered. An existing 0.06 with MarginSize
                        ' 0.1 becomes 0.1, while an existing 0.2 stays 0.2.
                        If myTabStyle.VerticalCellMargin < MarginSize Then
                            myTabStyle.VerticalCellMargin = MarginSize
                        End If
                        If myTabStyle.HorizontalCellMargin < MarginSize Then
                            myTabStyle.HorizontalCellMargin = MarginSize
                        End If
                    End If

                    acTrans.Commit()
                    acDocLock.Dispose()
                Catch ex As Exception
                    acTrans.Abort()
                    acDocLock.Dispose()
                    ResultID = ObjectId.Null
                End Try
            Catch ex As Exception
                acDocLock.Dispose()
                ResultID = ObjectId.Null
            End Try
        Catch ex As Exception
            ResultID = ObjectId.Null
        End Try
        Return ResultID
    End Function
#End Region

    ''' <summary>
    ''' Writes msg to the active editor followed by line breaks and a fresh "Command:" prompt, so
    ''' the command line looks ready after a selection prompt.
    ''' </summary>
    Public Sub CmdLine(ByVal msg As String)
        Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(msg + vbCr + vbCrLf + "Command:")

    End Sub
    ''' <summary>
    ''' Asks the user for a point with msg as the prompt. Only on OK is ResultPt set and True
    ''' returned; on cancel or error, ResultPt keeps whatever value the caller passed in.
    ''' </summary>
    Public Function GetPickPoint(ByVal msg As String, ByRef ResultPt As Point3d) As Boolean
        Dim bRet As Boolean = False
        Try
            Dim prPnt As New PromptPointOptions(msg)
            ' Ask the user to pick a point.

            Dim prPntRes As PromptPointResult = Application.DocumentManager.MdiActiveDocument.Editor.GetPoint(prPnt)
            If prPntRes.Status = PromptStatus.OK Then
                ResultPt = prPntRes.Value
                bRet = True
            End If
        Catch ex As Exception
            bRet = False
        End Try
        Return bRet
    End Function

End Module
