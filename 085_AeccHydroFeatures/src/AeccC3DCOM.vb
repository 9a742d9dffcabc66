' Reads contour polylines and ambient precision settings from the active Civil 3D document through
' the COM interop API and turns each polyline into the library's PlineData form.
' GetSurfaceContours finds a surface by name and gathers contours from the surface's contour
' entities, or from major and minor contours extracted as AutoCAD polylines, or from both. Every
' polyline passes through ConvertCOMPolylineToPlineData. Both surface queries create their own
' application object, and all three functions report an exception by returning False instead of
' throwing.
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices


Public Class AeccC3DCOM

	''' <summary>
	''' Adds to Plines and never clears it, and returns False without doing anything when Plines is
	''' Nothing. The returned value comes from the last conversion attempted, so an earlier success
	''' can still end in False.
	''' </summary>
	Public Function GetSurfaceContours( _
			ByVal SurfaceName As String, _
			ByVal bExtractAsAutoCADObjectsOnly As Boolean, _
			ByVal bChangeLayerName As Boolean, _
			ByVal LayerName As String, _
			ByRef Plines As Collections.Generic.List(Of AeccHydroFeaturesLib.CoreStuff.PlineData) _
		) As Boolean

		GetSurfaceContours = False
		If (Plines IsNot Nothing) Then

			Try
				Dim aApp As AeccApplication = New AeccApplicationClass
				If (Not aApp Is Nothing) Then
					Dim aDoc As AeccDocument = aApp.ActiveDocument
					If (Not aDoc Is Nothing) Then
						Dim Surfaces As AeccSurfaces = aDoc.Surfaces
						If (Not Surfaces Is Nothing) Then
							Dim Surf As AeccSurface = Surfaces.Item(SurfaceName)

							If (bChangeLayerName = True) Then
								' Makes sure the layer exists before the extracted polylines below
								' are moved onto it.
								Call AeccHydroFeaturesLib.CoreStuff.EnsureLayer(LayerName)
							End If

							' With entity reading on, extraction runs only if Plines is non-empty
							' afterwards, and that count includes entries the caller passed in.
							' With bExtractAsAutoCADObjectsOnly set, extraction always runs and
							' the entities are skipped.
							Dim bCheckLineWorkCount As Boolean = False
							If (bExtractAsAutoCADObjectsOnly = False) Then
								For Each con As AeccSurfaceContour In Surf.Contours
									For Each EntityCurve In con.ContourEntities
										Dim pData As New AeccHydroFeaturesLib.CoreStuff.PlineData()
										GetSurfaceContours = Me.ConvertCOMPolylineToPlineData(EntityCurve, pData)
										If (GetSurfaceContours = True) Then
											Call Plines.Add(pData)
										End If
									Next
								Next

								If (Plines.Count = 0) Then
									bCheckLineWorkCount = False
								Else
									bCheckLineWorkCount = True
								End If
							Else
								bCheckLineWorkCount = True
							End If

							If (bCheckLineWorkCount = True) Then
								' Extracts major contours across the surface's full elevation
								' range as plan-view polylines. Each one is converted and, if
								' requested, moved onto LayerName.
								Dim AutoCADPLines() As Object = Surf.ExtractContour(AeccDisplayOrientation.aeccDispOrientPlan, AeccSurfaceFilterType.aeccSFMajorContours, Surf.Statistics.MinElevation, Surf.Statistics.MaxElevation)
								If (AutoCADPLines IsNot Nothing) Then
									For Each MyLWPolyline As QuadatorLWPolyline In AutoCADPLines
										Dim pData As New AeccHydroFeaturesLib.CoreStuff.PlineData()
										GetSurfaceContours = Me.ConvertCOMPolylineToPlineData(MyLWPolyline, pData)
										If (GetSurfaceContours = True) Then
											Call Plines.Add(pData)
										End If

										If (bChangeLayerName = True) Then
											MyLWPolyline.Layer = LayerName
										End If
									Next

									' Minor contours are extracted only when the major extraction
									' returned an array, and they reuse the same variable.
									AutoCADPLines = Surf.ExtractContour(AeccDisplayOrientation.aeccDispOrientPlan, AeccSurfaceFilterType.aeccSFMinorContours, Surf.Statistics.MinElevation, Surf.Statistics.MaxElevation)
									If (AutoCADPLines IsNot Nothing) Then
										For Each MyLWPolyline As QuadatorLWPolyline In AutoCADPLines
											Dim pData As New AeccHydroFeaturesLib.CoreStuff.PlineData()
											GetSurfaceContours = Me.ConvertCOMPolylineToPlineData(MyLWPolyline, pData)
											If (GetSurfaceContours = True) Then
												Call Plines.Add(pData)
											End If

											If (bChangeLayerName = True) Then
												MyLWPolyline.Layer = LayerName
											End If
										Next
									End If
								End If
							End If
						End If
					End If
				End If
			Catch exCOM As Exception
				Dim sMsg As String = "GetSurfaceContours(...) failed - "
				sMsg = sMsg + exCOM.Message

				GetSurfaceContours = False
			End Try

		End If

		Return GetSurfaceContours

	End Function

	''' <summary>
	''' Writes the area, elevation and volume precision from the surface ambient settings into the
	''' ByRef arguments. It returns True only when all three were read. Arguments assigned before an
	''' exception keep their new values.
	''' </summary>
	Public Function GetSurfacePrecisions( _
			ByRef AreaPrecision As Integer, _
			ByRef ElevationPrecision As Integer, _
			ByRef VolumePrecision As Integer _
		) As Boolean

		GetSurfacePrecisions = False

		Try
			Dim aApp As AeccApplication = New AeccApplicationClass
			If (Not aApp Is Nothing) Then
				Dim aDoc As AeccDocument = aApp.ActiveDocument
				If (Not aDoc Is Nothing) Then
                       ' Each Precision is cast to AeccPropertyLong so that its Value can be read
                       ' as an integer.
                       AreaPrecision = CType(aDoc.Settings.SurfaceSettings.AmbientSettings.AreaSettings.Precision, AeccPropertyLong).Value
                       ElevationPrecision = CType(aDoc.Settings.SurfaceSettings.AmbientSettings.ElevationSettings.Precision, AeccPropertyLong).Value
                       VolumePrecision = CType(aDoc.Settings.SurfaceSettings.AmbientSettings.VolumeSettings.Precision, AeccPropertyLong).Value

					GetSurfacePrecisions = True
				End If
			End If
		Catch exCOM As Exception
			Dim sMsg As String = "GetSurfacePrecisions(...) failed - "
			sMsg = sMsg + exCOM.Message

			GetSurfacePrecisions = False
		End Try

		Return GetSurfacePrecisions

	End Function

	''' <summary>
	''' Copies Pline's area, elevation and vertices into PlineDataObj and replaces any coordinates
	''' it already held. It returns False when Pline is Nothing or on an exception.
	''' </summary>
	Public Function ConvertCOMPolylineToPlineData( _
			ByVal Pline As QuadatorLWPolyline, _
			ByRef PlineDataObj As AeccHydroFeaturesLib.CoreStuff.PlineData _
		) As Boolean

		ConvertCOMPolylineToPlineData = False

		If (Pline IsNot Nothing) Then
			Try
				PlineDataObj.Area = Pline.Area
				PlineDataObj.Elevation = Pline.Elevation
				If (PlineDataObj.Coordinates Is Nothing) Then
					PlineDataObj.Coordinates = New Collections.Generic.List(Of Collections.Generic.List(Of Double))
				Else
					PlineDataObj.Coordinates.Clear()
				End If

				Dim CoordinatesXYZ(2) As Double
				CoordinatesXYZ(0) = 0
				CoordinatesXYZ(1) = 0
				CoordinatesXYZ(2) = 0
				Dim iCoordCounter As Integer = 0
				' The flat coordinate array is read two values at a time as X,Y. For example,
				' {1,2,3,4} gives [[1,2],[3,4]], and {1,2,3} gives only [[1,2]].
				For Each CoordinateValue As Double In Pline.Coordinates
					CoordinatesXYZ(iCoordCounter) = CoordinateValue
					iCoordCounter = iCoordCounter + 1
					If (iCoordCounter = 2) Then
						iCoordCounter = 0

						' A new list is made for each vertex, so entries do not share the buffer
						' that is reused.
						Dim MyList As New Collections.Generic.List(Of Double)
						MyList.Add(CoordinatesXYZ(0))
						MyList.Add(CoordinatesXYZ(1))
						PlineDataObj.Coordinates.Add(MyList)
					End If
				Next

				ConvertCOMPolylineToPlineData = True
			Catch exCOM As Exception
				Dim sMsg As String = "ConvertCOMPolylineToPlineData(...) failed - "
				sMsg = sMsg + exCOM.Message

				ConvertCOMPolylineToPlineData = False
			End Try
		End If

		Return ConvertCOMPolylineToPlineData

	End Function ' ConvertCOMPolylineToPlineData

	''' <summary>
	''' Opens the topic in the help file set in AutoCAD's preferences, and any error is ignored.
	''' </summary>
	Public Shared Sub OpenHelp(ByVal topic As String)
		Try
			Dim helpFilePath As String = Global.Autodesk.AutoCAD.ApplicationServices.Application.QuadatorApplication.Preferences.Files.HelpFilePath
			Global.Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(helpFilePath, topic)
		Catch ex As Exception

		End Try
	End Sub

End Class

''' <summary>
''' Implements the AutoCAD extension load and unload entry points and does no work in either.
''' </summary>
Class MyApplication
	Implements IExtensionApplication

	Public Sub Initialize() Implements IExtensionApplication.Initialize
	End Sub

	Public Sub Terminate() Implements IExtensionApplication.Terminate
	End Sub

End Class
