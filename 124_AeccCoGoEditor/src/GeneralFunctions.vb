' Holds several helpers that share no state. The first replaces "#"-prefixed default report labels
' in the user settings with resource strings and saves them. Shared properties reach the host
' application's interop objects and turn any failure into Nothing. A recursive-descent evaluator
' works out arithmetic text. A last-in-first-out stack is built over a keyed Collection. In the
' evaluator, EvalAddExpr calls EvalMulExpr, which calls EvalNumExpr, and EvalNumExpr calls back
' into EvalAddExpr for parentheses; all three move one shared ByRef index through the string.
Partial Public Class DialogBase
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each label is swapped only while it still equals its exact "#" default, so a label the user
    ''' has already changed is kept. Once swapped, the value no longer matches, so later calls leave
    ''' it alone.
    ''' </summary>
    Private Sub TranslateReportSettings()
        If My.Settings.ReportTitle = "#Traverse Report" Then
            My.Settings.ReportTitle = My.Resources.Resources.AECCTRT_STR_TRAVERSE_REPORT
        End If

        If My.Settings.ClosureTitle = "#Closure" Then
            My.Settings.ClosureTitle = My.Resources.Resources.AECCTRT_STR_CLOSURE
        End If

        If My.Settings.PointTitle = "#Traverse Control" Then
            My.Settings.PointTitle = My.Resources.Resources.AECCTRT_STR_TRAVERSE_CONTROL
        End If

        If My.Settings.InputTitle = "#Input Data" Then
            My.Settings.InputTitle = My.Resources.Resources.AECCTRT_STR_INPUT_DATA
        End If

        If My.Settings.TraverseTitle = "#Traverse Data" Then
            My.Settings.TraverseTitle = My.Resources.Resources.AECCTRT_STR_TRAVERSE_DATA
        End If

        If My.Settings.AdjustmentTitle = "#Traverse Adjustment" Then
            My.Settings.AdjustmentTitle = My.Resources.Resources.AECCTRT_STR_TRAVERSE_ADJUSTMENT
        End If


        If My.Settings.closureLength = "#Total Traverse Length" Then
            My.Settings.closureLength = My.Resources.Resources.AECCTRT_STR_TOTAL_TRAVERSE_LENGTH
        End If

        If My.Settings.closureError = "#Error in Closure" Then
            My.Settings.closureError = My.Resources.Resources.AECCTRT_STR_ERROR_IN_CLOSURE
        End If

        If My.Settings.closurePart = "#Closure is one part in" Then
            My.Settings.closurePart = My.Resources.Resources.AECCTRT_STR_CLOSURE_IS_ONE_PART_IN
        End If

        If My.Settings.closureNorth = "#Error in North(Y)" Then
            My.Settings.closureNorth = My.Resources.Resources.AECCTRT_STR_ERROR_IN_NORTH_Y
        End If

        If My.Settings.closureEast = "#Error in East(X)" Then
            My.Settings.closureEast = My.Resources.Resources.AECCTRT_STR_ERROR_IN_EAST_X
        End If

        If My.Settings.closureDirection = "#Direction of Error" Then
            My.Settings.closureDirection = My.Resources.Resources.AECCTRT_STR_DIRECTION_OF_ERROR
        End If

        If My.Settings.pointPOB = "#Point of Beginning" Then
            My.Settings.pointPOB = My.Resources.Resources.AECCTRT_STR_POINT_OF_BEGINNING
        End If

        If My.Settings.pointPOC = "#Point of Closure" Then
            My.Settings.pointPOC = My.Resources.Resources.AECCTRT_STR_POINT_OF_CLOSURE
        End If

        If My.Settings.pointName = "#Point Name" Then
            My.Settings.pointName = My.Resources.Resources.AECCTRT_STR_POINT_NAME
        End If

        If My.Settings.pointNorthing = "#Northing" Then
            My.Settings.pointNorthing = My.Resources.Resources.AECCTRT_STR_NORTHING
        End If

        If My.Settings.pointEasting = "#Easting" Then
            My.Settings.pointEasting = My.Resources.Resources.AECCTRT_STR_EASTING
        End If

        ' The plain "#Side" default is used by three settings (inputSide, traverseSide,
        ' adjustmentSide), and all three map to the same resource string.
        If My.Settings.inputSide = "#Side" Then
            My.Settings.inputSide = My.Resources.Resources.AECCTRT_STR_SIDE
        End If

        If My.Settings.inputAngle = "#Angle/Direction" Then
            My.Settings.inputAngle = My.Resources.Resources.AECCTRT_STR_ANGLE_DIRECTION
        End If

        If My.Settings.inputDistance = "#Distance" Then
            My.Settings.inputDistance = My.Resources.Resources.AECCTRT_STR_DISTANCE
        End If

        If My.Settings.inputRadius = "#Radius" Then
            My.Settings.inputRadius = My.Resources.Resources.AECCTRT_STR_RADIUS
        End If

        If My.Settings.inputDelta = "#Delta Angle" Then
            My.Settings.inputDelta = My.Resources.Resources.AECCTRT_STR_DELTA_ANGLE1
        End If

        If My.Settings.inputDescription = "#Description" Then
            My.Settings.inputDescription = My.Resources.Resources.AECCTRT_STR_DESCRIPTION
        End If

        If My.Settings.traverseSide = "#Side" Then
            My.Settings.traverseSide = My.Resources.Resources.AECCTRT_STR_SIDE
        End If

        If My.Settings.traverseDirection = "#Direction" Then
            My.Settings.traverseDirection = My.Resources.Resources.AECCTRT_STR_DIRECTION
        End If

        If My.Settings.traverseAngle = "#Angle" Then
            My.Settings.traverseAngle = My.Resources.Resources.AECCTRT_STR_ANGLE
        End If

        If My.Settings.traverseDistance = "#Distance" Then
            My.Settings.traverseDistance = My.Resources.Resources.AECCTRT_STR_DISTANCE
        End If

        If My.Settings.traverseNorth = "#Northing (Y)" Then
            My.Settings.traverseNorth = My.Resources.Resources.AECCTRT_STR_NORTHINGY
        End If

        If My.Settings.traverseEast = "#Easting (X)" Then
            My.Settings.traverseEast = My.Resources.Resources.AECCTRT_STR_EASTINGX
        End If

        If My.Settings.adjustmentSide = "#Side" Then
            My.Settings.adjustmentSide = My.Resources.Resources.AECCTRT_STR_SIDE
        End If

        If My.Settings.adjustmentBearing = "#Bearing" Then
            My.Settings.adjustmentBearing = My.Resources.Resources.AECCTRT_STR_BEARING
        End If

        If My.Settings.adjustmentDistance = "#Distance" Then
            My.Settings.adjustmentDistance = My.Resources.Resources.AECCTRT_STR_DISTANCE
        End If

        ' The comparison is an exact string match, so the Δ character must match as well as the
        ' text.
        If My.Settings.adjustmentDeltaY = "#Δ Y" Then
            My.Settings.adjustmentDeltaY = My.Resources.Resources.AECCTRT_STR_DELTA_Y
        End If

        If My.Settings.adjustmentDeltaX = "#Δ X" Then
            My.Settings.adjustmentDeltaX = My.Resources.Resources.AECCTRT_STR_DELTA_X
        End If

        If My.Settings.adjustmentDeltaA = "#Δ Angle" Then
            My.Settings.adjustmentDeltaA = My.Resources.Resources.AECCTRT_STR_DELTA_ANGLE
        End If

        If My.Settings.adjustmentDeltaD = "#Δ Distance" Then
            My.Settings.adjustmentDeltaD = My.Resources.Resources.AECCTRT_STR_DELTA_DISTANCE1
        End If

        If My.Settings.adjustmentNorthing = "#Northing (Y)" Then
            My.Settings.adjustmentNorthing = My.Resources.Resources.AECCTRT_STR_NORTHINGY
        End If

        If My.Settings.adjustmentEasting = "#Easting (X)" Then
            My.Settings.adjustmentEasting = My.Resources.Resources.AECCTRT_STR_EASTINGX
        End If

        ' Saving runs on every call, even when no label was replaced, so the replaced values
        ' persist for later sessions.
        My.Settings.Save()

    End Sub

End Class

''' <summary>
''' Shared, stateless-looking accessors that all pass through the one application object held in
''' mLandApp.
''' </summary>
Public Class InteropUtilities

    ''' <summary>
    ''' Created once when the type is first used; every AeccApp access calls Init on this same
    ''' instance again.
    ''' </summary>
    Shared mLandApp As New Autodesk.AECC.Interop.UiLand.AeccApplication


    ''' <summary>
    ''' Any exception from reading or casting the host application object is caught, and Nothing is
    ''' returned instead.
    ''' </summary>
    Public Shared ReadOnly Property QuadatorApp() As Autodesk.AutoCAD.Interop.IQuadatorApplication
        Get
            Try
                Return CType(Autodesk.AutoCAD.ApplicationServices.Application.QuadatorApplication, Autodesk.AutoCAD.Interop.IQuadatorApplication)

            Catch
                Return Nothing

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Init is called on every access, passing whatever QuadatorApp returns. If Init throws, the
    ''' caller gets Nothing rather than the object.
    ''' </summary>
    Public Shared ReadOnly Property AeccApp() As Autodesk.AECC.Interop.UiLand.IAeccApplication
        Get
            Try
                mLandApp.Init(QuadatorApp)
                Return mLandApp

            Catch
                Return Nothing

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Each read goes through AeccApp again, and so re-runs Init. A missing application or active
    ''' document shows up here as Nothing.
    ''' </summary>
    Public Shared ReadOnly Property AeccDoc() As Autodesk.AECC.Interop.UiLand.IAeccDocument
        Get
            Try
                Return AeccApp.ActiveDocument

            Catch
                Return Nothing

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Reaches the database through ActiveDocument in one chain, so a failure at any link gives
    ''' Nothing.
    ''' </summary>
    Public Shared ReadOnly Property AeccDb() As Autodesk.AECC.Interop.Land.IAeccDatabase
        Get
            Try
                Return AeccApp.ActiveDocument.Database

            Catch
                Return Nothing

            End Try

        End Get
    End Property

    Public Shared Function InitCivil3D() As Boolean
        Dim bRes As Boolean

        Try
            ' Or does not short-circuit, so both AeccDoc and AeccDb are always read, and Init runs
            ' twice. The result is True only when neither is Nothing.
            bRes = Not (IsNothing(InteropUtilities.AeccDoc) Or IsNothing(InteropUtilities.AeccDb))
            Return bRes

        Catch
            Return False

        End Try

    End Function

End Class

Class FloatMathApp

#Region "Float Math Utilities"

    ''' <summary>
    ''' Parses a sum starting at iIndex and leaves iIndex just past what it used. A "-" is not
    ''' consumed here: the recursive call lets EvalNumExpr read it as a negative sign. For "5-3-1"
    ''' that gives 5 + (-3 + -1) = 1.
    ''' </summary>
    Public Function EvalAddExpr(ByVal sExpression As String, ByRef iIndex As Integer, ByVal iDepth As Integer) As Double
        Dim fRes As Double
        Dim sTmp As Char
        Dim fTmp As Double

        fRes = EvalMulExpr(sExpression, iIndex, iDepth)
        While (iIndex < sExpression.Length) AndAlso (Char.IsWhiteSpace(sExpression, iIndex))
            iIndex = iIndex + 1
        End While

        If iIndex >= sExpression.Length Then
            Return fRes
        Else
            ' Only inside parentheses (iDepth > 0) may a ")" end the sum, and it is left for
            ' EvalNumExpr to consume. At top level, "2)" falls through to the exception.
            If iDepth > 0 AndAlso sExpression.Chars(iIndex) = ")"c Then
                Return fRes
            End If

        End If

        sTmp = sExpression.Chars(iIndex)
        ' A leading "+" also works this way. For "+5", EvalNumExpr returns 0 without moving, so
        ' the result is 0 + 5 = 5.
        If sTmp = "+"c OrElse sTmp = "-"c Then
            If sTmp = "+"c Then
                iIndex = iIndex + 1
            End If
            fTmp = EvalAddExpr(sExpression, iIndex, iDepth)

            Return fRes + fTmp
        Else
            Throw New Exception("Unexpected character encountered in expression")

        End If

    End Function

    ''' <summary>
    ''' Folds "*", "/" and "%" from left to right, so "8/4/2" gives (8/4)/2 = 1. It stops before
    ''' "+", "-", the end of the text, or a closing parenthesis that belongs to an enclosing level.
    ''' </summary>
    Public Function EvalMulExpr(ByVal sExpression As String, ByRef iIndex As Integer, ByVal iDepth As Integer) As Double
        Dim fRes As Double
        Dim sTmp As Char
        Dim fTmp As Double

        fRes = EvalNumExpr(sExpression, iIndex, iDepth)

        Do
            While (iIndex < sExpression.Length) AndAlso (Char.IsWhiteSpace(sExpression, iIndex))
                iIndex = iIndex + 1

            End While

            If iIndex < sExpression.Length Then
                If iDepth > 0 AndAlso sExpression.Chars(iIndex) = ")"c Then
                    Return fRes
                End If

                If sExpression.Chars(iIndex) = "+"c OrElse sExpression.Chars(iIndex) = "-"c Then
                    Return fRes
                End If

            Else
                Return fRes

            End If

            sTmp = sExpression.Chars(iIndex)
            If sTmp = "*"c OrElse sTmp = "/"c OrElse sTmp = "%"c Then
                iIndex = iIndex + 1
                fTmp = EvalNumExpr(sExpression, iIndex, iDepth)

                If sTmp = "*"c Then
                    fRes = fRes * fTmp
                ElseIf sTmp = "/"c Then
                    ' Floating division by zero would give Infinity; this check turns a zero
                    ' divisor into an exception instead.
                    If fTmp = 0 Then
                        Throw New DivideByZeroException("Integer division by zero")
                    Else
                        fRes = fRes / fTmp
                    End If

                ElseIf sTmp = "%"c Then
                    If fTmp = 0 Then
                        Throw New DivideByZeroException("Integer division by zero")
                    Else
                        ' VB Mod on Double keeps the fraction, e.g. 7.5 % 2 gives 1.5.
                        fRes = fRes Mod fTmp
                    End If

                End If

            Else
                ' Reached for any character that is not an operator, e.g. a letter after a number.
                ' EvalNumExpr returns 0 for a letter without moving past it, so "abc" ends here
                ' too.
                Throw New Exception("Unexpected character encountered in expression")

            End If
        Loop

    End Function

    ''' <summary>
    ''' Reads one operand: a negated operand, a parenthesised sum, or a number. Only an empty tail
    ''' throws; any other leading character yields 0 and leaves iIndex where it was.
    ''' </summary>
    Public Function EvalNumExpr(ByVal sExpression As String, ByRef iIndex As Integer, ByVal iDepth As Integer) As Double

        While (iIndex < sExpression.Length) AndAlso (Char.IsWhiteSpace(sExpression, iIndex))
            iIndex = iIndex + 1

        End While

        If iIndex >= sExpression.Length Then
            Throw New Exception("Unexpected end of expression encountered")

        End If

        If sExpression.Chars(iIndex) = "-"c Then
            iIndex = iIndex + 1
            ' The sign binds to the operand alone, not to the product that follows. So "-2*3" is
            ' (-2)*3 and "--4" is 4.
            Return -EvalNumExpr(sExpression, iIndex, iDepth)

        ElseIf sExpression.Chars(iIndex) = "("c Then
            Dim fRes As Double
            iIndex = iIndex + 1
            ' The raised depth lets the inner sum stop at ")". The check below then requires that
            ' ")" to be there and steps past it.
            fRes = EvalAddExpr(sExpression, iIndex, iDepth + 1)

            If iIndex >= sExpression.Length OrElse sExpression.Chars(iIndex) <> ")"c Then
                Throw New Exception("Expected closing parentheses not found")

            Else
                iIndex = iIndex + 1
                Return fRes

            End If

        ElseIf Char.IsDigit(sExpression, iIndex) Then
            Dim iStart As Integer
            Dim sSub As String

            iStart = iIndex
            ' Takes the longest run IsFloatDigit accepts, e.g. all of "1.5e-3". A run like "1.2.3"
            ' is also taken whole, and Double.Parse then throws a FormatException.
            While (iIndex < sExpression.Length) AndAlso (IsFloatDigit(sExpression, iIndex))
                iIndex = iIndex + 1
            End While

            sSub = sExpression.Substring(iStart, iIndex - iStart)
            ' Invariant culture makes "." the decimal separator whatever the user's locale.
            Return Double.Parse(sSub, System.Globalization.CultureInfo.InvariantCulture)

        Else
            Return CDbl(0.0)

        End If

    End Function

    ''' <summary>
    ''' Says whether the character at iIndex can continue a number. Digits always can. "." or
    ''' "E"/"e" can only follow a digit, and "+" or "-" can only follow "E"/"e". So in "2e+5-1" the
    ''' run stops before the second "-".
    ''' </summary>
    Public Function IsFloatDigit(ByVal sExpression As String, ByVal iIndex As Integer) As Boolean

        Dim fRes As Boolean
        If Char.IsDigit(sExpression, iIndex) Then
            fRes = True

        ElseIf iIndex > 0 Then
            If Char.IsDigit(sExpression, iIndex - 1) Then
                If sExpression.Chars(iIndex) <> "." AndAlso UCase(sExpression.Chars(iIndex)) <> "E" Then
                    fRes = False

                Else
                    fRes = True

                End If

            ElseIf UCase(sExpression.Chars(iIndex - 1)) = "E" Then
                If sExpression.Chars(iIndex) <> "+" AndAlso sExpression.Chars(iIndex) <> "-" Then
                    fRes = False

                Else
                    fRes = True

                End If

            Else
                fRes = False

            End If

        Else
            fRes = False

        End If
        Return fRes

    End Function

#End Region

End Class

''' <summary>
''' A last-in-first-out store in which the item at depth n is kept in the Collection under the key
''' n.ToString.
''' </summary>
Public Class MemoryStack
    Private InnerCol As New Collection
    ''' <summary>
    ''' Counts the items held, and doubles as the key of the top item. The keys in use are always
    ''' "1" through iTop.
    ''' </summary>
    Private iTop As Integer = 0
    Sub New()
    End Sub
    ''' <summary>
    ''' The key is removed on Pop before iTop can reach that value again, so reusing a key never
    ''' clashes with a live entry.
    ''' </summary>
    Sub Push(ByVal element As Object)
        iTop += 1
        InnerCol.Add(element, iTop.ToString)
    End Sub


    Public Function Pop() As Object
        If IsEmpty() Then
            ' Popping an empty stack returns Nothing rather than throwing. A pushed Nothing cannot
            ' be told apart from this case.
            iTop = 0
            Return Nothing
        End If
        ' Assigning to the function name sets the return value; the removal and the decrement
        ' still run afterwards.
        Pop = InnerCol.Item(iTop.ToString)
        InnerCol.Remove(iTop.ToString)
        iTop -= 1
    End Function

    Function IsEmpty() As Boolean
        IsEmpty = (iTop <= 0)
    End Function

End Class
