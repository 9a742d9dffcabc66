' Turns lightweight polylines into Civil 3D-aware mass elements that rise from the lowest sampled
' ground point up to each polyline's elevation. P2M connects to the Civil COM document, then asks
' for a surface, a mass element style and a set of polylines, in that order; a cancel or empty
' answer at any step ends the command with nothing created. ConvertPolylinesToMassElement builds
' every element inside one transaction. For each polyline, GetElevSurf passes back the lowest
' surface elevation through a ByRef argument. CreateMassElementFromPoyline uses that value both
' for the element's height and for its base Z.
Imports System.Runtime.InteropServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Aec.DatabaseServices

Imports Quadator = Autodesk.AutoCAD.Interop.QuadatorApplication
Imports AecLand = Autodesk.AECC.Interop


Public Class CmdPolyToMass

    ''' <summary>
    ''' The COM objects are set up first because SelectSingleSurface needs the Civil document to
    ''' resolve a picked entity's handle into a surface. Any failure during setup shows the message
    ''' and stops before the user is prompted.
    ''' </summary>
    Public Shared Sub P2M()
        'Init objet Civil
        Dim cvApp As AecLand.UiLand.AeccApplication
        Dim cvDoc As AecLand.UiLand.AeccDocument
        Try
            Dim acApp As Autodesk.AutoCAD.Interop.IQuadatorApplication = CType(Autodesk.AutoCAD.ApplicationServices.Application.QuadatorApplication, Autodesk.AutoCAD.Interop.IQuadatorApplication) ' first cast the quadator app ?
            cvApp = CType(New AecLand.UiLand.AeccApplication(), AecLand.UiLand.AeccApplication) ' New pour le VBA Syntax
            ' Init binds the Civil application object to the running AutoCAD instance, and this
            ' must happen before ActiveDocument is read.
            cvApp.Init(acApp)
            cvDoc = cvApp.ActiveDocument
        Catch ex As Exception
            MsgBox("Erreur de connexion avec Civil3D!" + vbCrLf + ex.Message)
            Exit Sub
        End Try

        'End of init 
        Dim acCurDb As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Try

            ' Select a single surface
            Dim surf As AecLand.Land.AeccSurface = SelectSingleSurface(ed, acCurDb, cvDoc)
            If surf Is Nothing Then
                Exit Sub
            End If

            ' Allow users to select a Mass Element style
            Dim styleId As ObjectId = SelectMassElemStyle(ed, acCurDb)
            If styleId.IsNull Then
                Exit Sub
            End If


            ' Ask user to select polylines
            Dim psRes As PromptSelectionResult = SelectPolylines(ed, acCurDb)
            ' A selection can succeed yet hold nothing, so the count is checked as well as the
            ' status before any conversion runs.
            If psRes.Status <> PromptStatus.OK OrElse psRes.Value Is Nothing OrElse psRes.Value.Count = 0 Then
                Exit Sub
            End If

            ' Convert selected polylines to Masse Elements
            ConvertPolylinesToMassElement(ed, acCurDb, psRes, styleId, surf)

        Catch ex As System.Exception
            MsgBox("Generic Exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The loop ends only when a pick resolves to a surface or the prompt is not OK. A non-surface
    ''' pick makes the cast fail, shows the message and prompts again. A cancel returns Nothing,
    ''' which makes P2M stop.
    ''' </summary>
    Private Shared Function SelectSingleSurface(ByVal ed As Editor, ByVal db As Database, docLand As AecLand.UiLand.AeccDocument) As AecLand.Land.AeccSurface
        Dim oSurf As AecLand.Land.AeccSurface = Nothing
        Dim isSelected As Boolean = False

        While Not isSelected
            Dim peo As New PromptEntityOptions(vbLf & "Selectionner la surface sur laquelle projeter")
            Dim per As PromptEntityResult = ed.GetEntity(peo)
            If per.Status = PromptStatus.OK Then
                Try
                    ' The COM side identifies objects by handle string rather than ObjectId, so
                    ' the handle is converted here.
                    oSurf = CType(docLand.HandleToObject(per.ObjectId.Handle.ToString()), AecLand.Land.AeccSurface)
                    isSelected = True
                Catch
                    MsgBox("L'objet sélectionné n'est pas une surface Civil, veuillez recommencer!")
                End Try

            Else
                oSurf = Nothing
                isSelected = True
            End If
        End While

        Return oSurf
    End Function

    ''' <summary>
    ''' Returns ObjectId.Null on a cancelled prompt or an unknown name, and P2M treats Null as a
    ''' stop. A Return inside the Using disposes the transaction without commit, which discards only
    ''' reads here.
    ''' </summary>
    Private Shared Function SelectMassElemStyle(ByVal ed As Editor, ByVal db As Database) As ObjectId
        ' Select style Id to be used
        '    Copier la liste en mode Texte
        Dim styleId As ObjectId = ObjectId.Null
        Dim styleName As String = ""
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            Dim listeStyles As String = "Styles de Masse Elémentaire disponibles:"
            Dim mes As New DictionaryMassElementStyle(db)
            ' Every style record in the dictionary is opened only to collect its name for the
            ' printed list.
            For Each recId As ObjectId In mes.Records
                Dim mes1 As MassElementStyle = DirectCast(tr.GetObject(recId, OpenMode.ForRead), MassElementStyle)
                listeStyles &= vbCrLf & "  " & mes1.Name
            Next
            ed.WriteMessage(vbCrLf & listeStyles)

            Dim pso As New PromptStringOptions(vbCrLf & "Entrer le nom du style de Masse Elémentaire (ou copie depuis la liste):")
            pso.AllowSpaces = True
            ' Pressing Enter accepts "Standard", which still has to exist in the dictionary to
            ' pass the Has check.
            pso.DefaultValue = "Standard"
            pso.UseDefaultValue = True
            Dim pr As PromptResult = ed.GetString(pso)
            If pr.Status <> PromptStatus.OK Then
                Return ObjectId.Null
            Else
                styleName = pr.StringResult

                ' Get the style Id
                If Not mes.Has(styleName, tr) Then
                    MsgBox("Le style n'existe pas, erreur")
                    Return ObjectId.Null
                End If
                styleId = mes.GetAt(styleName)
            End If
            tr.Commit()
        End Using ' The end of the transaction
        ed.WriteMessage(vbCrLf & "Style Sélectionné/Id = " & styleName & "/" & styleId.ToString())
        Return styleId
    End Function


    Private Shared Function SelectPolylines(ByVal ed As Editor, ByVal db As Database) As PromptSelectionResult

        ' Invite utilisateur à choisir la ligne à extruder
        Dim pso = New PromptSelectionOptions()
        pso.MessageForAdding = vbLf & "Selectionner la Polyline à extruder or Echap pour annuler"
        Dim filList(0) As TypedValue
        ' Group code 0 filters on the DXF entity type, so only lightweight polylines are picked,
        ' which the later cast to Polyline relies on.
        filList(0) = New TypedValue(0, "LWPOLYLINE")
        Dim selFilter As SelectionFilter = New SelectionFilter(filList)
        Return ed.GetSelection(pso, selFilter)
    End Function

    ''' <summary>
    ''' One transaction covers the whole set. A polyline rejected for height gets Nothing back and
    ''' is skipped while the rest are still committed. An exception instead reaches P2M's handler,
    ''' and then the transaction is disposed uncommitted and none are kept.
    ''' </summary>
    Private Shared Sub ConvertPolylinesToMassElement(ed As Editor, db As Database, sset As PromptSelectionResult, idStyle As ObjectId, surf As AecLand.Land.AeccSurface)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim arrOid() As ObjectId = sset.Value.GetObjectIds()
            For i As Integer = 0 To arrOid.Length - 1
                Dim pline = DirectCast(tr.GetObject(arrOid(i), OpenMode.ForRead), Polyline)
                Dim massElem As MassElement = CreateMassElementFromPoyline(tr, ed, db, pline, idStyle, surf)
            Next
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The profile is taken from the polyline in its own ECS. Height is poly.Elevation minus the
    ''' lowest surface sample. For example, elevation 120 over a lowest sample of 112.5 gives 7.5,
    ''' while a lowest sample of 121 gives -1 and is rejected. A rejected element was never added to
    ''' the database, so it is disposed here.
    ''' </summary>
    Private Shared Function CreateMassElementFromPoyline(tr As Transaction, ed As Editor, db As Database, poly As Polyline, idStyle As ObjectId, surf As AecLand.Land.AeccSurface) As Autodesk.Aec.DatabaseServices.MassElement
        'Objet CivilProfile à base de poly (Profile Masse 3D)
        Dim acProfile As Autodesk.Aec.Geometry.Profile = Autodesk.Aec.Geometry.Profile.CreateFromEntity(poly, poly.Ecs)

        'Objet masseElem Aec extrusion 3D du profil acProfile
        Dim massElem As MassElement = MassElement.Create(ShapeType.Custom, acProfile)
        massElem.SetDatabaseDefaults(db)
        massElem.StyleId = idStyle

        'Calcul de la hauteur avec MNT
        Dim surfZmin As Double
        Dim hauteur As Double
        If Not (GetElevSurf(poly, surf, surfZmin, ed)) Then
            MsgBox("Erreur de projection sur la MNT! Masse élémentaire non crée")
            massElem.Dispose()
            massElem = Nothing
            Return Nothing
        End If
        hauteur = poly.Elevation - surfZmin
        If hauteur <= 0 Then
            MsgBox("Polyligne sous le MNT! Masse élémentaire non crée")
            massElem.Dispose()
            massElem = Nothing
            Return Nothing
        End If
        massElem.Height = hauteur

        'Position X Y et Z de la Masse ( X,Y via le centre du polygon , Z au point le plus bas du MNT)
        Dim min As Point2d, max As Point2d
        acProfile.Extent(min, max)
        ' The element is moved by the centre of the profile's bounding box, with Z set to the
        ' surface minimum. For example, an extent from (10,20) to (30,40) gives a displacement of
        ' (20,30,surfZmin).
        Dim mtxTransf As Matrix3d = Matrix3d.Displacement(New Vector3d((min.X + max.X) / 2, (min.Y + max.Y) / 2, surfZmin))
        massElem.TransformBy(mtxTransf)

        ' Add the new objects to the block table record and the transaction
        Dim bt As BlockTable = DirectCast(db.TransactionManager.GetObject(db.BlockTableId, OpenMode.ForRead, False), BlockTable)
        Dim btr As BlockTableRecord = DirectCast(db.TransactionManager.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite, False), BlockTableRecord)
        btr.AppendEntity(massElem)
        ' Registering the new element with the transaction lets the caller's single Commit persist
        ' it.
        tr.AddNewlyCreatedDBObject(massElem, True)

        Return massElem

    End Function

    ''' <summary>
    ''' elevSurf starts at Double.MaxValue, so the first sample always replaces it. The method
    ''' returns False on any exception or when no sample was read, and True once at least one Z was
    ''' kept.
    ''' </summary>
    Private Shared Function GetElevSurf(ByRef poly As Polyline, ByRef surf As AecLand.Land.AeccSurface, ByRef elevSurf As Double, ByVal ed As Editor) As Boolean
        ' get Profile as array of Points
        Dim polPts3D() As Double
        Dim resLen As Integer
        Dim valZ As Double
        Dim bIsLowerThanSurf As Boolean = False
        elevSurf = Double.MaxValue
        Try
            For i As Integer = 0 To poly.NumberOfVertices - 1
                Dim pt1 As Point2d = poly.GetPoint2dAt(i)
                Dim pt2 As Point2d
                ' The last vertex pairs with vertex 0, so a 4-vertex polyline samples edges 0-1,
                ' 1-2, 2-3 and 3-0 whether or not it is flagged closed.
                If i = poly.NumberOfVertices - 1 Then
                    pt2 = poly.GetPoint2dAt(0)
                Else
                    pt2 = poly.GetPoint2dAt(i + 1)
                End If
                ' SampleElevations returns a flat array of X,Y,Z triples along the segment between
                ' the two points.
                polPts3D = CType(surf.SampleElevations(pt1.X, pt1.Y, pt2.X, pt2.Y), Double())
                Dim resLenF As Double = polPts3D.Length / 3
                resLen = CInt(resLenF)
                ed.WriteMessage(vbCrLf & "  Surf.Elevs for poly seg." & (i + 1).ToString() & ": ")
                For idx As Integer = 1 To resLen
                    ' The Z of triple idx sits at index idx*3-1. For example, a 6-value array
                    ' gives 2 triples, with Z at indices 2 and 5.
                    valZ = polPts3D((idx * 3) - 1)
                    If idx > 1 Then
                        ed.WriteMessage(", ")
                    End If
                    ' Each sampled Z is echoed to the command line with two decimals, so the user
                    ' can check which ground values set the base.
                    ed.WriteMessage(valZ.ToString("F2"))

                    ' Keep the lowest point of MNT
                    If valZ < elevSurf Then
                        bIsLowerThanSurf = True
                        elevSurf = valZ
                    End If


                Next
            Next
            If bIsLowerThanSurf Then
                ed.WriteMessage(vbCrLf & "  ZMin Surface = " & elevSurf.ToString("F2"))
            End If
        Catch
            Return False
        End Try
        Return bIsLowerThanSurf

    End Function

End Class
