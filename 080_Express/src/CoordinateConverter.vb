''' <summary>
''' Snaps axis grid values to round numbers in a converted unit: the start value and increment are
''' multiplied by factor, rounded in that unit, then divided back. Each property recomputes from the
''' constructor's fields on every read, and the tick count uses the other two so the grid still
''' reaches the original end.
''' </summary>
Public Class CoordinateConverter
    Dim m_factor As Single = 0R
    Dim m_startValue As Single = 0R
    Dim m_increment As Single = 0R
    Dim m_numOfTicks As UInt16 = 0US

    Public Sub New(ByVal factor As Single, ByVal startValue As Single, ByVal increment As Single, ByVal numOfTicks As UInt16)
        m_factor = factor
        m_startValue = startValue
        m_increment = increment
        m_numOfTicks = numOfTicks
    End Sub

    ReadOnly Property NewStartValue() As Single
        Get
            ' A factor within 1e-7 of 1 means no conversion, so the stored values are returned
            ' unchanged.
            If IsEng(m_factor) Then
                Return m_startValue
            Else
                ' Floors the start to a multiple of the scaled increment's power of ten: start 12,
                ' increment 1 and factor 25.4 give 304.8, which floors to 300 and divides back to
                ' about 11.81.
                Return ConvertGridStartValue((m_startValue * m_factor), (m_increment * m_factor)) / m_factor
            End If
        End Get
    End Property

    ReadOnly Property NewIncrement() As Single
        Get
            If IsEng(m_factor) Then
                Return m_increment
            Else
                Return Convert((m_increment * m_factor)) / m_factor
            End If
        End Get
    End Property

    ReadOnly Property NewNumOfTicks() As UInt16
        Get
            If IsEng(m_factor) Then
                Return m_numOfTicks
            Else
                ' Ceiling makes the new ticks still reach start + increment * ticks: start 0,
                ' increment 1, 10 ticks and factor 25.4 give a new increment of 25/25.4 ≈ 0.984,
                ' and Ceiling(10.16) = 11.
                Return CType(System.Math.Ceiling((m_startValue - NewStartValue() + m_increment * m_numOfTicks) / Me.NewIncrement()), UInt16)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns p such that num / 10^p lies in [1, 10): 250 gives 2, and 0.037 gives -2.
    ''' </summary>
    Private Function getThePowerOfTen(ByVal num As Single) As Int16
        Dim powerCounter As Int16 = 0S
        If num > 1.0! Then
            While num >= 10.0!
                num /= 10.0!
                powerCounter += 1S
            End While
        End If

        If num < 1.0! Then
            While num < 1.0!
                num *= 10.0!
                powerCounter -= 1S
            End While
        End If

        Return powerCounter
    End Function
    Private Function Convert(ByVal scale As Single) As Single
        If scale <= 0.0! Then
            Return 0.0!
        End If

        If scale = 1.0! Then
            Return 1.0!
        End If

        Dim powerCounter As Int16 = Me.getThePowerOfTen(scale)
        scale *= CType(Math.Pow(10, -powerCounter), Single)

        Dim wholeNum As UInt16 = CType(Fix(scale), UInt16)
        Dim fracNum As Single = scale - wholeNum
        Dim decider As Single = fracNum - 0.5!

        ' The mantissa's fraction picks the result: above .75 rounds up, .25 to .75 goes to the
        ' half, and below .25 truncates, so 0.37 becomes 0.35.
        If decider > 0.25! Then
            Return CType((wholeNum + 1) * Math.Pow(10, powerCounter), Single)
        End If

        If decider <= 0.25! And decider >= -0.25! Then
            Return CType((wholeNum + 0.5) * Math.Pow(10, powerCounter), Single)
        End If

        If decider < -0.25! Then
            Return CType(wholeNum * Math.Pow(10, powerCounter), Single)
        End If
    End Function


    Private Function ConvertGridStartValue(ByVal startVal As Single, ByVal scale As Single) As Single
        Dim powerCounter As Int16 = Me.getThePowerOfTen(scale)

        Return CType(Math.Floor(startVal * Math.Pow(10, -powerCounter)) * Math.Pow(10, powerCounter), Single)
    End Function

    Private Function IsEng(ByVal factor As Single) As Boolean
        If System.Math.Abs(factor - 1.0!) < 0.0000001 Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
