Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.Runtime
Imports Autodesk.Civil.Roadway.DatabaseServices

''' <summary>
''' Helpers the subassemblies share: recording errors and warnings on the corridor, the marked
''' points, the baseline and origin of the current draw, the offset to a target alignment, the side
''' and the version of the runtime.
''' </summary>
Public Module Utilities

  Public Sub RecordError(ByVal corridorState As CorridorState, ByVal nErrorCode As CorridorError, ByVal sMsg As String, ByVal sSource As String)
    corridorState.RecordError(nErrorCode, CorridorErrorLevel.Error, sMsg, sSource)
  End Sub

  Public Sub RecordWarning(ByVal corridorState As CorridorState, ByVal nErrorCode As CorridorError, ByVal sMsg As String, ByVal sSource As String)
    corridorState.RecordError(nErrorCode, CorridorErrorLevel.Warning, sMsg, sSource)
  End Sub

  ''' <summary>
  ''' The point marked under the name (marked names are kept upper-case). Throws when no point was
  ''' marked under it.
  ''' </summary>
  Public Function GetMarkedPoint(ByVal sPointName As String, ByVal corridorState As CorridorState) As ParamPoint
    Return corridorState.ParamsPoint.Value(UCase(sPointName))
  End Function

  ''' <summary>
  ''' The baseline alignment of the current draw, and the origin: its station, offset and elevation.
  ''' </summary>
  Public Sub GetAlignmentAndOrigin(ByVal corridorState As CorridorState, ByRef alignmentId As ObjectId, ByRef origin As PointInMem)
    alignmentId = corridorState.CurrentAlignmentId
    origin.Station = corridorState.CurrentStation
    origin.Offset = corridorState.CurrentOffset
    origin.Elevation = corridorState.CurrentElevation
  End Sub

  ''' <summary>
  ''' The offset from the alignment at the station to the target alignment, along the normal there.
  ''' Angle and slope are left at 0. False when the normal does not meet the target.
  ''' </summary>
  Public Function CalcAlignmentOffsetToThisAlignment(ByVal alignmentId As ObjectId, ByVal station As Double, ByVal target As WidthOffsetTarget,
                                                     ByRef offset As Double, ByRef angle As Double, ByRef slope As Double) As Boolean
    Try
      offset = target.GetDistanceToAlignment(alignmentId, station)
      angle = 0.0
      slope = 0.0
      Return True
    Catch
      Return False
    End Try
  End Function

  ''' <summary>
  ''' The side a Side parameter names: 1 is left, any other value right.
  ''' </summary>
  Public Function GetSide(ByVal side As Integer) As Side
    If side = 1 Then
      Return Autodesk.Civil.Runtime.Side.Left
    End If
    Return Autodesk.Civil.Runtime.Side.Right
  End Function

  ''' <summary>
  ''' The release of the runtime that draws the subassembly, as "R" and its major version.
  ''' </summary>
  Public Function GetVersion(ByVal corridorState As CorridorState) As String
    Return "R" & corridorState.GetType().Assembly.GetName().Version.Major
  End Function

End Module
