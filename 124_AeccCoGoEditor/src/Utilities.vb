' Provides shared helpers for a coordinate geometry editor. They turn typed angle, bearing and
' distance text into numbers and back, and they prompt for, look up, draw and view objects in the
' active drawing. Angle text goes through GetAngleFromString, which strips deflection and quadrant
' letters, resolves point-to-point "TO" terms through GetCogoPoint, and hands the remaining degree
' text to DMS. GetDistance follows the same pattern for lengths and adds unit suffixes. The
' formatting helpers go the other way, turning radians into degree or bearing text with
' zero-padded fields. Many members catch every exception and report failure as False, an empty
' string or a default value, and several need an open Civil document.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.Land.DatabaseServices
Imports Autodesk.Civil.Settings
Imports System.IO
Imports AeccLandApp = Autodesk.Civil.Land.ApplicationServices
Imports Autodesk.AutoCAD.PlottingServices


Friend Class Utilities

    ''' <summary>
    ''' Plane through the origin with a Z-axis normal. Point-to-point vectors are measured on it and
    ''' points are flattened onto it for plan distances, so elevation differences never change those
    ''' results.
    ''' </summary>
    Shared xyz As Plane = New Plane(New Point3d(0, 0, 0), Vector3d.ZAxis)
    Public Const IDH_AECC_COORDINATE_GEOMETRY_EDITOR As String = "IDH_AECC_COORDINATE_GEOMETRY_EDITOR"
    ''' <summary>
    ''' Each of these holds the first character of a localized direction word, so the parsers accept
    ''' the localized letter as well as the English one. When two words share a first letter, the
    ''' first matching branch in GetAngleFromString wins.
    ''' </summary>
    Public Shared sLN As String = Left(My.Resources.AECCTRT_STR_NORTH, 1) ' "N"
    Public Shared sLS As String = Left(My.Resources.AECCTRT_STR_SOUTH, 1) ' "S"
    Public Shared sLE As String = Left(My.Resources.AECCTRT_STR_EAST, 1) ' "E"
    Public Shared sLW As String = Left(My.Resources.AECCTRT_STR_WEST, 1) ' "W"
    Public Shared sLL As String = Left(My.Resources.AECCTRT_STR_LEFT, 1) ' "L"
    Public Shared sLR As String = Left(My.Resources.AECCTRT_STR_RIGHT, 1) ' "R"
    Public Shared sLU As String = Left(My.Resources.AECCTRT_STR_UNKNOWN, 1) ' "U"
    ''' <summary>
    ''' Builds a numeric format string with iPrecision zeros after the decimal point, e.g. 3 gives
    ''' "0.000". Zero or a negative value gives "0", which rounds to whole units.
    ''' </summary>
    Public Shared Function setPrecision(ByVal iPrecision As Integer) As String
        Dim sPrecision As String = "0"
        If iPrecision > 0 Then
            sPrecision = sPrecision & "."
            Dim iCounter As Integer
            For iCounter = 1 To iPrecision
                sPrecision = sPrecision & "0"
            Next iCounter
        End If
        Return sPrecision
    End Function

    ' strDegrees already check verified
    Public Shared Function GetAngleFromString(ByVal strDegrees As String, ByRef dblDegrees As Double) As Boolean
        ' Null or empty text fails at once, before the Try, so nothing is passed to PrintError.
        If String.IsNullOrEmpty(strDegrees) Then
            Return False
        End If

        Dim sError As String = ""
        Try
            ' Trimming and upper-casing first lets every later Like test and letter comparison
            ' deal with uppercase letters only.
            strDegrees = strDegrees.Trim
            strDegrees = UCase(strDegrees)

            'need to check if passed value is just a number (ie 180)
            If IsNumeric(strDegrees) Then
                ' A bare number such as "180" skips all direction handling and is read by DMS
                ' according to the drawing's angle format setting.
                Return DMS(strDegrees, dblDegrees)
            ElseIf strDegrees Like "U*" OrElse strDegrees Like sLU & "*" Then 'check Unknown when dealing with angle
                ' An unknown direction cannot yield an angle, so it is refused before any parsing.
                Return False
            Else
                ' A leading left/right letter marks a deflection. Replace removes every occurrence
                ' of the letter, not only the first, and R becomes a minus sign, so "R 30" turns
                ' into "-30" while "L 30" becomes " 30" and stays positive.
                If strDegrees Like "L*" Then
                    strDegrees = strDegrees.Replace("L", "")
                ElseIf strDegrees Like sLL & "*" Then
                    strDegrees = strDegrees.Replace(sLL, "")
                ElseIf strDegrees Like "R*" Then
                    strDegrees = strDegrees.Replace("R", "-")
                    strDegrees = strDegrees.Replace(" ", "")
                ElseIf strDegrees Like sLR & "*" Then
                    strDegrees = strDegrees.Replace(sLR, "-")
                    strDegrees = strDegrees.Replace(" ", "")
                End If

                ' After the L/R step, a lone cardinal letter maps straight to a fixed radian angle
                ' measured counterclockwise from east: E is 0, N is π/2, W is π and S is -π/2.
                If strDegrees = "N" OrElse strDegrees = sLN Then
                    dblDegrees = Math.PI / 2
                    Return True
                ElseIf strDegrees = "E" OrElse strDegrees = sLE Then

                    dblDegrees = 0
                    Return True
                ElseIf strDegrees = "S" OrElse strDegrees = sLS Then

                    dblDegrees = -(Math.PI / 2)
                    Return True
                ElseIf strDegrees = "W" OrElse strDegrees = sLW Then

                    dblDegrees = Math.PI
                    Return True
                End If

                'did not specify N/S/E/W
                'can have these forms
                'N140d20'500"E
                '140d20'500"
                'N45d30'30"-45d34'56"E
                '34d56'-N45d30'30"
                'N45:30:30E+34:56:22-
                '45:30:30E-34:56:22-
                'N45:30:30E-34:56:22
                '45:30:30E-34:56:22
                Dim isToPresent As Boolean = strDegrees Like "*TO*"
                ' The second test catches the localized word for "to", so both "12TO34" and its
                ' localized form describe the direction from point 12 to point 34.
                Dim isToPresentEN_US As Boolean = strDegrees Like "*" & My.Resources.AECCTRT_STR_TO & "*"

                If isToPresent OrElse isToPresentEN_US Then
                    Dim IsSuccess As Boolean = False
                    ' Spaces are removed so the point numbers sit directly against the "TO"
                    ' letters, where the later search-and-replace expects them.
                    strDegrees = strDegrees.Replace(" ", "")
                    Dim DistTos() As String
                    If isToPresent Then
                        ' Split with a character array breaks at every T and at every O
                        ' separately, not at the two-letter word, so "12TO34" yields "12", "" and
                        ' "34". Only the first and last pieces are used.
                        DistTos = strDegrees.Split("TO".ToCharArray)
                    Else
                        DistTos = strDegrees.Split(My.Resources.AECCTRT_STR_TO.ToCharArray)
                    End If

                    If DistTos.Length >= 2 Then
                        Dim cgo1Str As String = DistTos(0)
                        ' Walks back from the end of the first piece over digits, so ptName1 is
                        ' its trailing digit run: "N12" gives "12". Point references in this form
                        ' must therefore be numeric.
                        Dim index As Integer = cgo1Str.Length - 1
                        While (index >= 0) AndAlso (IsNumeric(cgo1Str(index)))
                            index -= 1
                        End While
                        Dim ptName1 As String = Microsoft.VisualBasic.Right(cgo1Str, cgo1Str.Length - index - 1)
                        Dim cgo2Str As String = DistTos(DistTos.Length - 1)
                        index = 0
                        ' Takes the leading digit run of the last piece in the same way, so
                        ' "34+0.1" gives "34" and the rest stays in the expression.
                        While (index < cgo2Str.Length) AndAlso (IsNumeric(cgo2Str(index)))
                            index += 1
                        End While
                        Dim ptName2 As String = Microsoft.VisualBasic.Left(cgo2Str, index)
                        Dim cgo1 As Point3d = New Point3d()
                        Dim isValid As Boolean = GetCogoPoint(ptName1, cgo1)
                        Dim cgo2 As Point3d = New Point3d()
                        Dim isValid2 As Boolean = GetCogoPoint(ptName2, cgo2)
                        ' Both points must exist. If either lookup fails, GetCogoPoint has already
                        ' shown a message and execution reaches Return False.
                        If isValid Then
                            If isValid2 Then
                                Dim ansString As String = UCase(strDegrees)
                                If isToPresent Then
                                    ' The "12TO34" text is replaced by the vector's angle in
                                    ' radians, written with the invariant culture so the decimal
                                    ' mark is always a period. For example, "12TO34+0.1" becomes
                                    ' "0.785...+0.1" when point 34 lies at 45 degrees from point
                                    ' 12.
                                    ansString = ansString.Replace(ptName1 & "TO" & ptName2, (cgo1.GetVectorTo(cgo2).AngleOnPlane(xyz)).ToString(System.Globalization.CultureInfo.InvariantCulture))
                                Else
                                    ansString = ansString.Replace(ptName1 & My.Resources.AECCTRT_STR_TO & ptName2, (cgo1.GetVectorTo(cgo2).AngleOnPlane(xyz)).ToString(System.Globalization.CultureInfo.InvariantCulture))
                                End If

                                Dim fmath As FloatMathApp = New FloatMathApp
                                ' The expression is wrapped in parentheses unless it is already
                                ' enclosed, then evaluated by FloatMathApp. Any evaluation
                                ' exception becomes a False return.
                                If Not ansString Like "(*)" Then ansString = "(" & ansString & ")"
                                Try
                                    dblDegrees = fmath.EvalNumExpr(ansString, 0, 0)
                                Catch
                                    Return False
                                End Try

                                Return True
                            End If
                        End If
                        ' Reached when a point lookup failed. If the split gave fewer than two
                        ' pieces, execution instead continues to the degree parsing below.
                        Return False
                    End If
                End If

                'removed the "d" or "°" and "'" or "" chars and get everything into deg/min/sec form
                strDegrees = strDegrees.Replace("D", " ")
                ' Degree, second and minute marks all become spaces, so DMS sees text like "45 30
                ' 00". The two double-space passes collapse runs of up to four spaces into one.
                strDegrees = strDegrees.Replace("°", " ")
                strDegrees = strDegrees.Replace("""", " ")
                strDegrees = strDegrees.Replace("'", " ")
                strDegrees = strDegrees.Replace("  ", " ")
                strDegrees = strDegrees.Replace("  ", " ")

                ' iDirOffset records the quadrant: 1 NE, 2 SE, 3 SW and 4 NW from the first and
                ' last letters, 5 or 6 when only a leading N or S is given, and 0 when there are
                ' no direction letters.
                Dim iDirOffset As Integer = 0
                Dim chFirst As String = Microsoft.VisualBasic.Left(strDegrees, 1)
                Dim chLast As String = Microsoft.VisualBasic.Right(strDegrees, 1)

                If chFirst = "N" OrElse chFirst = sLN Then
                    If chLast = "E" OrElse chLast = sLE Then
                        iDirOffset = 1
                    End If
                End If

                If chFirst = "S" OrElse chFirst = sLS Then
                    If chLast = "E" OrElse chLast = sLE Then
                        iDirOffset = 2
                    End If
                End If

                If chFirst = "S" OrElse chFirst = sLS Then
                    If chLast = "W" OrElse chLast = sLW Then
                        iDirOffset = 3
                    End If
                End If

                If chFirst = "N" OrElse chFirst = sLN Then
                    If chLast = "W" OrElse chLast = sLW Then
                        iDirOffset = 4
                    End If
                End If

                ' A leading N or S with no recognized closing letter is read as a plain north or
                ' south direction.
                If iDirOffset = 0 Then
                    If chFirst = "N" OrElse chFirst = sLN Then
                        iDirOffset = 5
                    ElseIf chFirst = "S" OrElse chFirst = sLS Then
                        iDirOffset = 6
                    End If
                End If

                ' Quadrant forms drop both the first and last characters, and the one-letter forms
                ' drop only the first; e.g. "N45 30 00 E" becomes "45 30 00". With offset 0 the
                ' text is left unchanged.
                If iDirOffset > 0 And iDirOffset < 5 Then
                    strDegrees = Trim$(Mid(strDegrees, 2, Len(strDegrees) - 2))
                ElseIf iDirOffset > 4 Then
                    strDegrees = Trim$(Mid(strDegrees, 2, Len(strDegrees) - 1))
                End If

                'not dealing with state coord system at the moment
                If Mid(strDegrees, 2, 2) = ".." Then
                    iDirOffset = CInt(Microsoft.VisualBasic.Left(strDegrees, 1))
                    strDegrees = Microsoft.VisualBasic.Right(strDegrees, Len(strDegrees) - 3)
                End If
                ' The remaining degree text is parsed, and a failed parse is passed on as False.
                If Not DMS(strDegrees, dblDegrees) Then
                    Return False
                End If

                ' The parsed bearing becomes a counterclockwise angle from east. "N45D30'00\"E"
                ' arrives here as 45°30', and offset 1 gives π/2 minus that, 44.5 degrees or about
                ' 0.777 radians. The south offsets add to or subtract from a fixed constant
                ' instead of π/2. Offset 0 keeps the DMS value, so a negative deflection stays
                ' negative.
                Select Case iDirOffset
                    Case 1 ' NxxxE
                        dblDegrees = (Math.PI / 2) - dblDegrees
                    Case 2 ' SxxxE
                        dblDegrees = 4.71238898038469 + dblDegrees
                    Case 3 ' SxxxW
                        dblDegrees = 4.71238898038469 - dblDegrees

                    Case 4 ' NxxxW
                        dblDegrees = (Math.PI / 2) + dblDegrees
                    Case 5 ' Nxxx
                        dblDegrees = (Math.PI / 2) - dblDegrees
                    Case 6 ' Sxxx
                        dblDegrees = 4.71238898038469 - dblDegrees

                End Select

                Return True
            End If
        Catch
            ' Any unexpected failure, including CInt on a bad zone prefix, goes to PrintError and
            ' returns False.
            PrintError("get angle from string")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Formats a radian angle as degrees, minutes and seconds, with indx as the converter's
    ''' precision. It then swaps the "d" marker for a degree sign and zero-pads one-digit fields,
    ''' and returns "" if conversion fails or gives nothing.
    ''' </summary>
    Public Shared Function RadianAngleToDegreeString(ByVal Decimal_Deg As Double, ByVal indx As Integer) As String
        Try

            Dim convAngUnitPrec As String = Converter.AngleToString(Decimal_Deg, AngularUnitFormat.DegreesMinutesSeconds, indx)
            If String.IsNullOrEmpty(convAngUnitPrec) Then
                Return ""
            End If

            convAngUnitPrec = convAngUnitPrec.Replace("d", "°")
            ' The # in the Like pattern matches exactly one digit, so only a one-digit minute
            ' field right after the degree sign matches; e.g. "12°3'4.5\"" becomes "12°03'4.5\"".
            If convAngUnitPrec Like "*°#'*" Then
                convAngUnitPrec = convAngUnitPrec.Replace("°", "°0")
            End If

            ' Seconds are padded the same way, with or without decimals: "12°03'4.5\"" becomes
            ' "12°03'04.5\"". Replace acts on every apostrophe, and here that is only the minute
            ' mark.
            If convAngUnitPrec Like "*'#.*" Or convAngUnitPrec Like "*'#""*" Then
                convAngUnitPrec = convAngUnitPrec.Replace("'", "'0")
            End If

            Return convAngUnitPrec

        Catch
            Return ""
        End Try
    End Function

    'Converts the passed in angle (radian) to a bearing ("N 45d 30' 35"" E")
    Public Shared Function AngleToBearing(ByVal a As Double, ByVal indx As Integer) As String

        Try
            ' Formats in the converter's bearing style, then applies ClearBearingFormat so picked
            ' and typed bearings look alike. Errors give "".
            Dim convAngUnitPrec As String = Converter.AngleToString(a, AngularUnitFormat.Bearing, indx)

            convAngUnitPrec = ClearBearingFormat(convAngUnitPrec)
            Return convAngUnitPrec
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Normalizes bearing text by using a degree sign for "d" and zero-padding one-digit degrees,
    ''' minutes and seconds. Null or empty input, or any error, gives "".
    ''' </summary>
    Public Shared Function ClearBearingFormat(ByVal a As String) As String
        Try
            Dim vBearing As String = a

            If String.IsNullOrEmpty(vBearing) Then
                Return ""
            End If

            vBearing = vBearing.Replace("d", "°")
            If vBearing Like "*°#'*" Then
                vBearing = vBearing.Replace("°", "°0")
            End If

            ' Pads a one-digit degree value only when one character and a space come before it,
            ' e.g. "N 5°" becomes "N 05°". "N5°" without the space is not padded.
            If vBearing Like "? #°*" Then
                vBearing = Microsoft.VisualBasic.Left(vBearing, 2) & "0" & Microsoft.VisualBasic.Mid(vBearing, 3)
            End If

            If vBearing Like "*'#.*" Or vBearing Like "*'#""*" Then
                vBearing = vBearing.Replace("'", "'0")
            End If

            ' "N 12°33' 33.33"" E", "N1°33'33.33""E",, "N 1°33' 33.33"" E", "N1°33'33.33""E", 

            Return vBearing

        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns False only when the text, with spaces removed and upper-cased, contains the English
    ''' "TO"; the localized word is not tested. Anything else gives True, and so does Nothing input,
    ''' whose Replace throws into the Catch.
    ''' </summary>
    Public Shared Function ProcessAnglePrecision(ByVal strP As String) As Boolean
        Try
            'return false if had an error, otherwise return true
            Dim bIsTO As Boolean = True
            Dim vAnglePN As String = strP
            Dim vBearing As String = vAnglePN.Replace(" ", "")

            If UCase(vBearing) Like "*TO*" Then
                bIsTO = False
            End If
            Return bIsTO
        Catch
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Rewrites strP in place as a number rounded to iPrecision decimals and returns True. Text
    ''' that is neither a number nor a zone-prefixed number leaves strP unchanged and returns False.
    ''' </summary>
    Public Shared Function GetDecimalDegreeAngleByPrecision(ByRef strP As String, ByVal iPrecision As Integer) As Boolean

        '
        'expect a value in DD.MMSS format
        'expect 1.125  (MM=DD.MMSS without precision)
        'expect 12.3045 (MM = DD.MMSS with precision)

        'revised to take a passed in precision for the value
        Try

            Dim bIsNumeric As Boolean = False  'returns can not parse to angle
            Dim vAnglePN As String = strP
            Dim vBearing As String = vAnglePN.Replace(" ", "")
            Dim sPrecision As String = Utilities.setPrecision(iPrecision)
            Dim bDMS_Check As Boolean = False 'angles passed in should be in NN.SMMSS form (and a positive number)

            'NOTE: if the first two digits are a zone, then the distance is 00..DDD
            'where the first two digits are zone and the last set of digits are the distance
            'to check for that, the second two digits will be a '..'
            If Mid(vBearing, 2, 2) = ".." Then
                Dim iDirOffset As Integer = CInt(Microsoft.VisualBasic.Left(vBearing, 1))
                If iDirOffset >= 0 AndAlso iDirOffset < 10 Then
                    Dim sDistance As String = Microsoft.VisualBasic.Right(vBearing, Len(vBearing) - 3)
                    If IsNumeric(sDistance) Then
                        ' CDbl and ToString use the current culture, so the decimal separator in
                        ' the result follows the user's locale.
                        strP = iDirOffset.ToString & ".." & CDbl(sDistance).ToString(sPrecision)
                        Return True 'set stringtobearing to be true, return answer
                    End If
                End If
            End If

            ' Spaces were removed earlier, so "12. 3045" is accepted as 12.3045 and becomes
            ' "12.30" with precision 2.
            If IsNumeric(vBearing) Then
                strP = CDbl(vBearing).ToString(sPrecision)
                Return True 'set stringtobearing to be true, return answer
            End If

            Return False ' no and precision, assume zone present (so therefore, the initial value should be set in the calling process)

        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds a COGO point in the active Civil document by name or number and returns its location
    ''' through pt. pt is reset first, so it holds a new default point on every failure path.
    ''' </summary>
    Public Shared Function GetCogoPoint(ByVal name As String, ByRef pt As Point3d) As Boolean
        Try
            pt = New Point3d
            Dim oCivildoc As CivilDocument = CivilApplication.ActiveDocument
            Dim pIds As ObjectIdCollection = oCivildoc.GetAllPointIds()

            ' An empty drawing is reported in a message box before the name is checked, so even an
            ' empty name shows that message.
            If pIds.Count() = 0 Then
                MsgBox(My.Resources.AECCTRT_STR_NO_POINTS_IN_DRAWING, MsgBoxStyle.Exclamation, My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR)
                Return False
            End If

            If name = "" Then
                Return False
            End If

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim pk As ObjectId
            Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = doc.TransactionManager
            Using tr As Transaction = tm.StartTransaction
                Try
                    Dim pnt As Autodesk.Civil.Land.DatabaseServices.PointEntity = Nothing
                    ' Each point is opened read-only. A case-insensitive name match ends the loop;
                    ' otherwise a numeric name is compared with the point number. pnt is cleared
                    ' on each miss, so after the loop it is Nothing exactly when no point matched.
                    For Each pk In pIds
                        pnt = DirectCast(tr.GetObject(pk, OpenMode.ForRead), Autodesk.Civil.Land.DatabaseServices.PointEntity)
                        If pnt.IsNamed() AndAlso UCase(pnt.PointName()) = UCase(name) Then
                            Exit For
                        End If
                        If IsNumeric(name) Then
                            If pnt.PointNumber() = CInt(name) Then
                                Exit For
                            End If
                            pnt = Nothing
                        Else
                            pnt = Nothing
                        End If

                    Next pk
                    If pnt = Nothing Then
                        ' An unmatched name is reported to the user here, and the callers in this
                        ' class add no message of their own.
                        MsgBox(String.Format(My.Resources.AECCTRT_STR_POINT_NOT_FOUND_IN_DRAWING, name), MsgBoxStyle.Information, My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR)
                        Return False
                    Else

                        ' Location includes the elevation; the angle and distance helpers flatten
                        ' it with the xyz plane where they need plan values.
                        pt = pnt.Location 'has northing , easting, elevation
                        Return True
                    End If

                Catch
                    ' Any error while reading points fails the lookup. The transaction is still
                    ' committed and disposed in Finally.
                    Return False
                Finally
                    tr.Commit()
                    tr.Dispose()
                End Try

            End Using
        Catch
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Converts degree text into dDegrees through the Civil converter and picks the reading by
    ''' form. Space-separated fields come first, then the DD.MMSS style when the drawing's direction
    ''' format is decimal degree-minute-second, otherwise plain decimal degrees. Any conversion
    ''' error returns False.
    ''' </summary>
    Public Shared Function DMS(ByVal strDegrees As String, ByRef dDegrees As Double) As Boolean
        Dim strD As String = strDegrees
        Try
            Dim oCivilDoc As CivilDocument = CivilApplication.ActiveDocument
            ' Space-separated fields are rebuilt as degree-minute-second text: "12 23 34" becomes
            ' "12d23'34\"" and "12 23" becomes "12d23'".
            If strDegrees Like "* *" Then
                'DMS("45d12'34""")
                '  is equivalent to
                'DMS("45 12 34")
                Dim sArray() As String = Split(Trim$(strDegrees), " ")
                Dim strDMS As String = ""
                Select Case UBound(sArray)
                    Case 0       'ex: 12
                        strDMS = sArray(0) & "d"
                    Case 1       'ex: 12 23
                        strDMS = sArray(0) & "d" & sArray(1) & "'"
                    Case 2       'ex: 12 23 34
                        strDMS = sArray(0) & "d" & sArray(1) & "'" & sArray(2) & """"
                End Select
                dDegrees = Converter.StringToAngle(strDMS, AngularUnitFormat.DegreesMinutesSeconds)

            ElseIf oCivilDoc.Settings.DrawingSettings.AmbientSettings.Direction.Format.Value = AngleFormatType.DecimalDegreeMinuteSecond Then
                ' DD.MMSS: the digits after the point are padded to four with zeros. The first two
                ' are minutes, the next two whole seconds, and any further digits fractional
                ' seconds. "12.3045" gives "12d30'45.0\"", "1.125" gives "1d12'50.0\"", "12.30455"
                ' gives "12d30'45.5\"", and "12" gives "12d".
                Dim sArr() As String = Split(strDegrees, ".")
                strDegrees = sArr(0) & "d"
                If UBound(sArr) > 0 Then
                    strD = sArr(1).PadRight(4, "0"c)
                    If strD.Length >= 2 Then
                        strDegrees = strDegrees & Microsoft.VisualBasic.Left(strD, 2) & "'"
                    End If
                    If strD.Length >= 4 Then
                        strDegrees = strDegrees & Microsoft.VisualBasic.Mid(strD, 3, 2) & "."
                    End If
                    If strD.Length > 4 Then
                        strDegrees = strDegrees & Microsoft.VisualBasic.Right(strD, strD.Length - 4) & """"
                    Else
                        strDegrees = strDegrees & "0"""
                    End If
                End If
                dDegrees = Converter.StringToAngle(strDegrees, AngularUnitFormat.DegreesMinutesSeconds)


            Else
                ' Under any other drawing format the text is read as decimal degrees, so "45.5"
                ' means forty-five and a half degrees.
                dDegrees = Converter.StringToAngle(strDegrees, AngularUnitFormat.Degrees)
            End If
            Return True
        Catch
            Return False
        End Try
    End Function


    'used to prompt user for answer when selecting two points
    Public Shared Function GetAngleFromPoints(ByVal iPrec As Integer) As String

        ' Prompts for a direction and returns it as bearing text with iPrec precision. A cancelled
        ' or unsuccessful prompt gives "".
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Dim ang As PromptDoubleResult
        Dim po As New PromptAngleOptions((ControlChars.Lf & My.Resources.AECCTRT_STR_SPECIFY_DIRECTION))

        ang = Application.DocumentManager.MdiActiveDocument.Editor.GetAngle(po)
        If ang.Status = PromptStatus.OK Then

            Return AngleToBearing(ang.Value, iPrec)

        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Prompts for a distance measured in plan only, since Only2d ignores Z. It writes a newline
    ''' after the prompt and returns the value formatted with sFormat such as "0.000". Cancel or
    ''' error gives "".
    ''' </summary>
    Public Shared Function GetDistanceFromPoints(ByVal sFormat As String) As String

        '"0.000" is a global variable.  This should accept a format like "0.000"
        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim dist As PromptDoubleResult
            Dim po As New PromptDistanceOptions(ControlChars.Lf & My.Resources.AECCTRT_STR_SPECIFY_DISTANCE)
            po.Only2d = True
            dist = Application.DocumentManager.MdiActiveDocument.Editor.GetDistance(po)
            ed.WriteMessage(ControlChars.NewLine)
            If dist.Status = PromptStatus.OK Then

                ' The value goes to text and back through CDbl in the current culture before
                ' Format applies the rounding pattern.
                Dim du As String = dist.Value.ToString

                'precision for answers
                Return (Format(CDbl(du), sFormat))
            Else
                Return ""
            End If
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Asks the user to pick a COGO point and returns its name, or its number as text when unnamed,
    ''' through strPointName. The prompt itself rejects other objects with a message. Cancel or a
    ''' read failure returns False.
    ''' </summary>
    Public Shared Function PointSnap(ByVal sPrompt As String, ByRef strPointName As String) As Boolean
        Try
            Dim points As PromptEntityOptions
            points = New PromptEntityOptions(ControlChars.NewLine & sPrompt)
            points.SetRejectMessage(ControlChars.NewLine & My.Resources.AECCTRT_STR_SELECT_COGO_POINT_OBJECT)
            ' True asks for an exact class match, so only PointEntity itself is accepted, not
            ' classes derived from it.
            points.AddAllowedClass(GetType(Autodesk.Civil.Land.DatabaseServices.PointEntity), True)
            Dim mdPoint As PromptEntityResult = Application.DocumentManager.MdiActiveDocument.Editor().GetEntity(points)

            If mdPoint.Status <> PromptStatus.OK Then
                Return False
            End If

            Dim acCurDb As Database
            acCurDb = Application.DocumentManager.MdiActiveDocument.Database
            Dim pnt As Autodesk.Civil.Land.DatabaseServices.PointEntity
            Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager

            Using ThisTransaction As Transaction = tm.StartTransaction()
                Try
                    ' The picked object is only read, and the transaction is committed and
                    ' disposed in Finally whether or not the read succeeds.
                    pnt = CType(ThisTransaction.GetObject(mdPoint.ObjectId(), OpenMode.ForRead), Autodesk.Civil.Land.DatabaseServices.PointEntity)
                    If pnt.IsNamed Then
                        strPointName = pnt.PointName()
                    Else
                        strPointName = pnt.PointNumber.ToString()
                    End If
                    Return True
                Catch
                    Return False
                Finally
                    ThisTransaction.Commit()
                    ThisTransaction.Dispose()
                End Try
            End Using

        Catch
        End Try
    End Function

    'end 9.2 routine
    Public Shared Function PickPoint(ByRef pt As Point3d) As Boolean
        ' Prompts for a location and returns it through pt. On cancel, pt keeps whatever the
        ' caller passed.
        Try

            Dim ptchoice2 As PromptPointOptions
            Dim pnt2choice As PromptPointResult
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ptchoice2 = New PromptPointOptions(ControlChars.Lf & My.Resources.AECCTRT_STR_SELECT_POINT_LOCATION)
            pnt2choice = Application.DocumentManager.MdiActiveDocument.Editor().GetPoint(ptchoice2)
            If pnt2choice.Status = PromptStatus.OK Then
                pt = pnt2choice.Value
                Return True
            End If

            Return False
        Catch

        End Try
    End Function

    ''' <summary>
    ''' Reads one line and strips every double-quote character. End of stream and a blank line both
    ''' give "", so the result alone cannot tell them apart.
    ''' </summary>
    Public Shared Function ReadLine(ByVal file As StreamReader) As String
        Dim a As String

        a = file.ReadLine()
        If String.IsNullOrEmpty(a) Then
            Return ""
        End If


        Return a.Replace("""", "")
    End Function

    ''' <summary>
    ''' Turns distance text into dblDistance by trying, in order: a plain number, a number with an
    ''' "M" or apostrophe suffix converted to the drawing's distance unit, a point-to-point "TO"
    ''' expression, and finally any arithmetic expression. Returns False when the chosen path fails.
    ''' </summary>
    Public Shared Function GetDistance(ByVal strCurDistance As String, ByRef dblDistance As Double) As Boolean
        Try

            Dim hasEqual As Boolean
            Dim hasEqualstring As Boolean

            Dim oCivilDoc As CivilDocument
            Dim iStrLen As Integer
            Dim ambientSettings As SettingsAmbient
            Dim settingsUnit As SettingsUnitZone
            Dim suffix As String
            Dim strValue As String
            Dim linearDist As String
            'Return value as Double
            Dim lValue As Double
            Dim OriginalUnitType As UnitsValue


            ' IsNumeric and CDbl follow the current culture, so the local decimal separator is
            ' expected here.
            If IsNumeric(strCurDistance) Then
                dblDistance = CDbl(strCurDistance)
                Return True
            End If

            ' Only a final "M" (either case) or apostrophe starts unit conversion, e.g. "10M" or
            ' "32.8'". If the part before the suffix is not numeric, the text falls through to the
            ' later parsers.
            If UCase(strCurDistance) Like "*M" OrElse strCurDistance Like "*'" Then
                linearDist = strCurDistance

                oCivilDoc = CivilApplication.ActiveDocument
                ambientSettings = oCivilDoc.Settings.DrawingSettings.AmbientSettings
                settingsUnit = oCivilDoc.Settings.DrawingSettings.UnitZoneSettings

                iStrLen = linearDist.Length
                suffix = linearDist.Substring(iStrLen - 1)
                strValue = linearDist.Substring(0, iStrLen - 1)

                If IsNumeric(strValue) Then
                    lValue = CDbl(strValue)

                    ' The drawing's ambient distance unit is the conversion target. Unit types
                    ' with no case in GetUnitsValueFromLinearUnitType are treated as feet.
                    OriginalUnitType = GetUnitsValueFromLinearUnitType(ambientSettings.Distance.Unit.Value)

                    If UCase(suffix) = "M" Then
                        ' This is the factor from meters to the drawing unit; in a meter drawing
                        ' it is 1, so "10M" gives 10. When the drawing is in feet and the unit
                        ' zone settings choose a user-defined imperial-to-metric factor, a fixed
                        ' constant replaces the library factor.
                        Dim convFactor As Double = UnitsConverter.GetConversionFactor(UnitsValue.Meters, OriginalUnitType)
                        If settingsUnit.ImperialToMetricConversion = ImperialToMetricConversionOptions.UserDefinedFactor AndAlso
                            OriginalUnitType = UnitsValue.Feet Then
                            '624 changes in 2010
                            convFactor = 3.28083333333333
                        End If

                        Dim dist As Double = lValue * convFactor

                        ' The result is rounded by formatting with the shared
                        ' DialogBase.g_formatDist pattern and parsing back, so dblDistance carries
                        ' only that precision.
                        dblDistance = CDbl(dist.ToString(DialogBase.g_formatDist))
                        Return True
                    ElseIf suffix = "'" Then
                        '624 changes in 2010
                        Dim convFactor As Double = UnitsConverter.GetConversionFactor(UnitsValue.Feet, OriginalUnitType)
                        ' Mirrors the meter case for feet: the fixed constant replaces the library
                        ' factor only in a meter drawing under the user-defined conversion option.
                        If settingsUnit.ImperialToMetricConversion = ImperialToMetricConversionOptions.UserDefinedFactor AndAlso
                            OriginalUnitType = UnitsValue.Meters Then
                            'picked up changes in 2010
                            convFactor = 0.3048006096012192
                        End If
                        Dim dist As Double = lValue * convFactor

                        dblDistance = CDbl(dist.ToString(DialogBase.g_formatDist))
                        Return True
                    End If

                End If
            End If

            ' The "TO" handling follows the one in GetAngleFromString, but the replacement value
            ' is the plan distance between the two points instead of an angle.
            hasEqual = UCase(strCurDistance) Like "*TO*"
            hasEqualstring = UCase(strCurDistance) Like "*" & My.Resources.AECCTRT_STR_TO & "*"

            If hasEqual OrElse hasEqualstring Then
                Dim IsSuccess As Boolean = False
                strCurDistance = strCurDistance.Replace(" ", "")
                Dim DistTos() As String
                If hasEqual Then
                    DistTos = UCase(strCurDistance).Split("TO".ToCharArray)
                Else
                    DistTos = UCase(strCurDistance).Split(My.Resources.AECCTRT_STR_TO.ToCharArray)
                End If
                ' Returning Nothing from a Boolean function yields False.
                If DistTos.Length < 2 Then Return Nothing
                Dim cgo1Str As String = DistTos(0)

                Dim index As Integer = cgo1Str.Length - 1
                While (index >= 0) AndAlso (IsNumeric(cgo1Str(index)))
                    index -= 1
                End While
                Dim ptName1 As String = Microsoft.VisualBasic.Right(cgo1Str, cgo1Str.Length - index - 1)
                Dim cgo2Str As String = DistTos(DistTos.Length - 1)
                index = 0
                While (index < cgo2Str.Length) AndAlso (IsNumeric(cgo2Str(index)))
                    index += 1
                End While
                Dim ptName2 As String = Microsoft.VisualBasic.Left(cgo2Str, index)
                Dim cgo1 As Point3d = New Point3d()
                Dim isValid As Boolean = GetCogoPoint(ptName1, cgo1)
                Dim cgo2 As Point3d = New Point3d()
                Dim isValid2 As Boolean = GetCogoPoint(ptName2, cgo2)
                If isValid Then
                    If isValid2 Then

                        ' Converting to 2D on the xyz plane drops elevations, so "1TO2" is the
                        ' horizontal distance: points at (0,0,0) and (3,4,10) give 5.
                        Dim pt1 As Point2d = cgo1.Convert2d(xyz)
                        Dim pt2 As Point2d = cgo2.Convert2d(xyz)
                        Dim ansString As String = UCase(strCurDistance)

                        If hasEqual Then
                            ' Invariant-culture text keeps a period as the decimal mark for the
                            ' evaluator. With those two points, "1TO2*2" becomes "5*2" here and is
                            ' wrapped in parentheses and evaluated below.
                            ansString = ansString.Replace(ptName1 & "TO" & ptName2, (pt1.GetDistanceTo(pt2)).ToString(System.Globalization.CultureInfo.InvariantCulture))
                        Else
                            ansString = ansString.Replace(ptName1 & My.Resources.AECCTRT_STR_TO & ptName2, (pt1.GetDistanceTo(pt2)).ToString(System.Globalization.CultureInfo.InvariantCulture))
                        End If
                        Dim fmath As FloatMathApp = New FloatMathApp
                        If Not ansString Like "(*)" Then ansString = "(" & ansString & ")"
                        Try
                            dblDistance = fmath.EvalNumExpr(ansString, 0, 0)
                        Catch
                            Return False
                        End Try

                        Return True
                    End If
                End If

                Return False
            End If

            ' Any other text, such as "100/3", is wrapped in parentheses and passed to
            ' FloatMathApp. An evaluation exception returns False.
            Dim floatapp As FloatMathApp = New FloatMathApp
            If Not strCurDistance Like "(*)" Then strCurDistance = "(" & strCurDistance & ")"
            Try
                dblDistance = floatapp.EvalNumExpr(strCurDistance, 0, 0)
            Catch
                Return False
            End Try

            Return True

        Catch

            ' Unexpected errors elsewhere in the parsing go to PrintError and return False.
            PrintError("GetDistance")
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Sets the view to the rectangle spanned by min and max, enlarged by ten percent on each axis.
    ''' For example, min (0,0) and max (100,50) give center (50,25), width 110 and height 55. Only X
    ''' and Y are used, and errors are ignored.
    ''' </summary>
    Public Shared Sub ZoomWin(ByVal ed As Editor, ByVal min As Point3d, ByVal max As Point3d)

        Try
            Dim minPt As Point2d = New Point2d(min.X, min.Y)
            Dim maxPt As Point2d = New Point2d(max.X, max.Y)
            Dim view As New ViewTableRecord
            view.CenterPoint = minPt + ((maxPt - minPt) / 2.0)
            view.Height = (maxPt.Y - minPt.Y) * 1.1
            view.Width = (maxPt.X - minPt.X) * 1.1
            ed.SetCurrentView(view)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Centers a new view on center with the given height; the width is not set on the view record.
    ''' Errors are ignored.
    ''' </summary>
    Public Shared Sub ZoomCenter(ByVal ed As Editor, ByVal center As Point2d, ByVal dHeight As Double)
        Try

            Dim view As New ViewTableRecord
            view.CenterPoint = center
            view.Height = dHeight
            ed.SetCurrentView(view)
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Moves the view center to cpt and copies only the height from the current view, so the zoom
    ''' level stays the same.
    ''' </summary>
    Public Shared Sub Pan(ByVal ed As Editor, ByVal cpt As Point2d)
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim gs As Autodesk.AutoCAD.GraphicsSystem.Manager = doc.GraphicsManager
            Dim dDisplayHeight As Double = gs.DisplaySize.Height
            Dim v As ViewTableRecord = ed.GetCurrentView()
            Dim vPort As ViewTableRecord = New ViewTableRecord()
            Dim dOriginalzoomfactor As Double
            dOriginalzoomfactor = 0
            vPort.CenterPoint = cpt
            vPort.Height = v.Height
            ed.SetCurrentView(vPort)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Instance wrapper around PointSnap with the standard COGO point prompt. It returns the picked
    ''' point's name or number, or "" on cancel or error.
    ''' </summary>
    Public Function SnapToPoint() As String
        Dim ex As Autodesk.AutoCAD.Runtime.Exception
        Try
            Dim strPtName As String = ""
            If Not PointSnap(ControlChars.Lf & My.Resources.AECCTRT_STR_SELECT_COGO_POINT, strPtName) Then Return ""
            Return strPtName

        Catch ex
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the ID of the named layer and creates the layer in the layer table when it does not
    ''' exist; nothing here changes the current layer. On any exception the default ObjectId is
    ''' returned.
    ''' </summary>
    Public Shared Function SetLayer(ByVal sLayer As String) As ObjectId
        Try

            Dim objLayerId As ObjectId

            Dim dc As Autodesk.AutoCAD.ApplicationServices.DocumentCollection = Application.DocumentManager
            Dim ed As Editor = dc.MdiActiveDocument.Editor
            Dim db As Database = dc.MdiActiveDocument.Database
            Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager

            Using ta As Transaction = tm.StartTransaction()
                Dim ltb As LayerTable = DirectCast(tm.GetObject(db.LayerTableId, OpenMode.ForRead, False), LayerTable)
                Dim scratchLayerIds As ObjectIdCollection = New ObjectIdCollection()
                ' Our symbol table is actually a dictionary,
                ' and this example adds a new dictionary record
                If ltb.Has(sLayer) Then objLayerId = ltb(sLayer)

                ' When Has returned False, objLayerId is still the default invalid ID, and that is
                ' what sends a missing name into creation.
                If Not objLayerId.IsValid Then
                    Dim objLayer As LayerTableRecord = New LayerTableRecord()

                    objLayer.Name = sLayer
                    ' The table was opened for read, so it must be upgraded before Add. The new
                    ' record is then registered with the transaction so that it persists on
                    ' commit.
                    ltb.UpgradeOpen()
                    objLayerId = ltb.Add(objLayer)
                    ta.AddNewlyCreatedDBObject(objLayer, True)
                End If

                ' The commit makes a newly created layer persist, and Using disposes the
                ' transaction afterwards.
                ta.Commit()
                Return objLayerId
            End Using

        Catch
        End Try
    End Function

    '626 changes
    'This will be used until the API release is out and then we can delete this functions and use the API function instead
    Public Shared Function GetUnitsValueFromLinearUnitType(uFrom As LinearUnitType) As UnitsValue
        ' Feet is the starting value, so any LinearUnitType without its own Case maps to feet.
        GetUnitsValueFromLinearUnitType = UnitsValue.Feet
        Select Case uFrom
            Case LinearUnitType.Centimeter
                GetUnitsValueFromLinearUnitType = UnitsValue.Centimeters
            Case LinearUnitType.Decimeter
                GetUnitsValueFromLinearUnitType = UnitsValue.Decimeters
            Case LinearUnitType.Foot
                GetUnitsValueFromLinearUnitType = UnitsValue.Feet
            Case LinearUnitType.Inch
                GetUnitsValueFromLinearUnitType = UnitsValue.Inches
            Case LinearUnitType.Kilometer
                GetUnitsValueFromLinearUnitType = UnitsValue.Kilometers
            Case LinearUnitType.Meter
                GetUnitsValueFromLinearUnitType = UnitsValue.Meters
            Case LinearUnitType.Mile
                GetUnitsValueFromLinearUnitType = UnitsValue.Miles
            Case LinearUnitType.Millimeter
                GetUnitsValueFromLinearUnitType = UnitsValue.Millimeters
            Case LinearUnitType.Yard
                GetUnitsValueFromLinearUnitType = UnitsValue.Yards
        End Select
    End Function

    Public Shared Sub PrintError(ByVal err As String)
    End Sub

    ''' <summary>
    ''' Appends ent to model space inside a document lock and a transaction; ent must be an Entity
    ''' that is not yet in any database. On failure the transaction is aborted, so nothing is added.
    ''' </summary>
    Public Shared Sub CommitEnt(ByVal ent As Object)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim btrOnId As ObjectId = db.BlockTableId

        Using dl As DocumentLock = doc.LockDocument()
            Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = doc.TransactionManager
            Dim tr As Transaction = doc.TransactionManager.StartTransaction
            Try
                ' The block table is opened read-only and model space for write, because
                ' AppendEntity changes it. AddNewlyCreatedDBObject ties the new entity to the
                ' transaction so the commit keeps it.
                Dim bt As BlockTable = DirectCast(tm.GetObject(db.BlockTableId, OpenMode.ForRead, True), BlockTable)
                Dim btr As BlockTableRecord = DirectCast(tm.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite, True), BlockTableRecord)
                Dim id As ObjectId = btr.AppendEntity(CType(ent, Entity))
                tm.AddNewlyCreatedDBObject(CType(ent, DBObject), True)
                tr.Commit()
            Catch
                tr.Abort()
                PrintError("commit")
            Finally
                tr.Dispose()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Reads the help file path from the application preferences and opens the given topic in it.
    ''' Any failure is ignored.
    ''' </summary>
    Public Shared Sub OpenHelp(ByVal topic As String)
        Try
            Dim sHelp As String = CStr(Application.QuadatorApplication.Preferences.Files.HelpFilePath)
            Application.InvokeHelp(sHelp, topic)
        Catch
        End Try
    End Sub
End Class
