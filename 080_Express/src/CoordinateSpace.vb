Option Strict Off
Option Explicit On

' CoordinateSpace class
'
' This class is responsible for managing several coordinate
' systems that GDI+/GDI has no concept of. GDI/+ treats coordinates
' as little more than arbitrary numbers that are scaled and offset
' before being used to draw graphics. This class adds the notion of
' units of measure to these coordinates.
'
' Coordinates used with this class are specified as follows:
'
' Pixels - Coordinates suitable for use with GDI/+. These values
'          represent actual graphics that have passed through
'          a scaling transformation.
'
' Points - Coordinates as a postscript printer would treat them.
'          These values are floating point and not scaled; a point
'          represents a real physical distance on a printed piece
'          of paper. Points are defined as 1/72 of an inch.
'
' User Units - Coordinates that have an origin and scale defined
'              by app. This gives an app the ability to define it's
'              own units for positioning graphics independent of
'              device resolution. The coordinate transformation is
'              defined by calling Scale().
'
' If device resolutions are found to vary between pages when an
' app is printing, a different coordinate transformation can be
' used for each printed page. Coordinate values can have different
' units of measure passing freely between user unit, inch, cm, etc
' amd both scale and page orientation can be modified on the fly without
' affecting rendering code. The device resolution is set by
' calling SetDPI().
Public Class CoordinateSpace
    Private m_originX As Single
    Private m_originY As Single
    Private m_scaleMode As Short
    Private m_userHeight As Single
    Private m_userWidth As Single
    Private m_marginBounds As Rectangle
    Private m_dpiX As Single
    Private m_dpiY As Single
    Private m_positionX As Single
    Private m_positionY As Single

    ' Create a coordinate space that renders into the given
    ' bounds at the given resolution.
    Public Sub New(ByVal marginBounds As Rectangle, ByVal dpiX As Single, ByVal dpiY As Single)
        SetMarginBounds(marginBounds)
        SetDpi(dpiX, dpiY)
        m_scaleMode = 1
        m_positionX = 0
        m_positionY = 0
        m_originX = 0
        m_originY = 0
        m_userWidth = 0
        m_userHeight = 0
    End Sub

    ''' <summary>
    ''' Every argument is checked before any field is written, so a rejected call leaves the
    ''' current scale untouched. x2 &lt; x1 or y2 &lt; y1 is accepted and gives an axis that
    ''' runs the other way.
    ''' </summary>
    Public Sub Scale(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        CheckOverflow(x1)
        CheckOverflow(y1)
        CheckOverflow(x2)
        CheckOverflow(y2)

        ' A zero extent is rejected (error 380) because the user zoom divides the user extent
        ' by the margin size and pixel conversions then divide by that zoom.
        If NearZero(x2 - x1) Then
            Err.Raise(380)
        End If
        If NearZero(y2 - y1) Then
            Err.Raise(380)
        End If

        m_originX = x1
        m_originY = y1
        m_userWidth = x2 - x1
        m_userHeight = y2 - y1
        ' Mode 0 makes ZoomX/ZoomY read the user extent instead of the fixed table.
        m_scaleMode = 0
    End Sub

    ' Scale the given X value from 1 unit of measure to another.
    ' If toScale is -1, then it is assumed to be
    ' equivalent to the current ScaleMode.
    Public Function ScaleX(ByVal value As Single, ByVal fromScale As Short, ByVal toScale As Short) As Single
        ' Only toScale may be -1. A -1 fromScale fails the range check below.
        If toScale = -1 Then
            toScale = ScaleMode
        End If

        ' Conversion units run 0 to 8, while the ScaleMode setter accepts only 0 to 7.
        If fromScale < 0 OrElse fromScale > 8 Then Err.Raise(380)
        If toScale < 0 OrElse toScale > 8 Then Err.Raise(380)

        ' Mode 0 means user units. Outside mode 0 the user extent is zero, so converting to or
        ' from it is refused with error 5.
        If fromScale = 0 OrElse toScale = 0 Then
            If ScaleMode <> 0 Then
                Err.Raise(5)
            End If
        End If

        CheckOverflow(value)

        ' For example, ScaleX(1, 5, 1) = 1 * 14.4 / 0.01 = 1440.
        ScaleX = value * ZoomX(toScale) / ZoomX(fromScale)
    End Function

    ' Scale the given Y value from 1 unit of measure to another.
    ' If toScale is -1, then it is assumed to be
    ' equivalent to the current ScaleMode.
    Public Function ScaleY(ByVal value As Single, ByVal fromScale As Short, ByVal toScale As Short) As Single
        If toScale = -1 Then
            toScale = ScaleMode
        End If

        If fromScale < 0 OrElse fromScale > 8 Then Err.Raise(380)
        If toScale < 0 OrElse toScale > 8 Then Err.Raise(380)

        If fromScale = 0 OrElse toScale = 0 Then
            If ScaleMode <> 0 Then
                Err.Raise(5)
            End If
        End If

        CheckOverflow(value)

        ScaleY = value * ZoomY(toScale) / ZoomY(fromScale)
    End Function

    ' Returns true if the given value is close to zero.
    Private Function NearZero(ByVal value As Single) As Boolean
        ' Extents below 1E-10 in magnitude count as zero.
        NearZero = (Math.Abs(value) < 1.0E-10!)
    End Function

    ' Raise an exception if the given coordinate won't
    ' fit into an int.
    Private Sub CheckOverflow(ByVal value As Single)
        ' Pixel results are later used as GDI integers, so anything beyond the Int32 range
        ' raises error 6.
        If Math.Abs(value) > 2147483647 Then
            Err.Raise(6)
        End If
    End Sub

    ' Reset the coordinate space to the default scale mode.
    Public Sub Scale()
        ScaleMode = 1
    End Sub

    Public Property ScaleHeight() As Single
        Get
            If m_scaleMode = 0 Then
                ScaleHeight = m_userHeight
            Else
                ' Outside mode 0, the height is the margin height expressed in the current
                ' unit.
                ScaleHeight = m_marginBounds.Height * ZoomY
            End If
        End Get
        Set(ByVal value As Single)
            CheckOverflow(value)

            If NearZero(value) Then
                Err.Raise(380)
            End If

            ' Switching to mode 0 first captures the current extent, so only the height is
            ' replaced and the width carries over from the previous mode.
            ScaleMode = 0
            m_userHeight = value
        End Set
    End Property

    Public Property ScaleLeft() As Single
        Get
            ScaleLeft = m_originX
        End Get
        Set(ByVal value As Single)
            CheckOverflow(value)
            ' The mode switch resets the origin to zero, so the new value must be assigned
            ' after it.
            ScaleMode = 0
            m_originX = value
        End Set
    End Property

    Public Property ScaleMode() As Short
        Get
            ScaleMode = m_scaleMode
        End Get
        Set(ByVal value As Short)
            If value < 0 OrElse value > 7 Then
                Err.Raise(380)
            End If

            ' Fixed modes drop any user origin and extent.
            If value <> 0 Then
                m_originX = 0
                m_originY = 0
                m_userWidth = 0
                m_userHeight = 0
            ElseIf value = 0 AndAlso m_scaleMode <> 0 Then
                m_originX = 0
                m_originY = 0
                m_userWidth = ScaleWidth
                m_userHeight = ScaleHeight
            End If

            m_scaleMode = value
        End Set
    End Property

    Public Property ScaleTop() As Single
        Get
            ScaleTop = m_originY
        End Get
        Set(ByVal value As Single)
            CheckOverflow(value)
            ScaleMode = 0
            m_originY = value
        End Set
    End Property

    Public Property ScaleWidth() As Single
        Get
            If m_scaleMode = 0 Then
                ScaleWidth = m_userWidth
            Else
                ScaleWidth = m_marginBounds.Width * ZoomX
            End If
        End Get
        Set(ByVal value As Single)
            CheckOverflow(value)

            If NearZero(value) Then
                Err.Raise(380)
            End If

            ScaleMode = 0
            m_userWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Each entry is the number of units per hundredth of an inch: pixels = value / zoom * dpi
    ''' / 100.
    ''' </summary>
    Private ReadOnly Property ZoomX(ByVal mode As Short) As Single
        Get
            Select Case mode
                Case 0
                    ' In mode 0, user units per margin pixel.
                    ZoomX = m_userWidth / m_marginBounds.Width
                Case 1
                    ZoomX = 14.4!
                Case 2
                    ZoomX = 0.72!
                Case 3
                    ZoomX = 0.01! * m_dpiX
                Case 4
                    ZoomX = 0.12!
                Case 5
                    ZoomX = 0.01!
                Case 6
                    ZoomX = 0.254!
                Case 7
                    ZoomX = 0.0254!
                Case 8
                    ZoomX = 25.4!
                Case Else
                    ZoomX = 0
            End Select
        End Get
    End Property

    Private ReadOnly Property ZoomX() As Single
        Get
            ZoomX = ZoomX(m_scaleMode)
        End Get
    End Property

    Private ReadOnly Property ZoomY(ByVal mode As Short) As Single
        Get
            Select Case mode
                Case 0
                    ZoomY = m_userHeight / m_marginBounds.Height
                Case 1
                    ZoomY = 14.4!
                Case 2
                    ZoomY = 0.72!
                Case 3
                    ZoomY = 0.01! * m_dpiY
                Case 4
                    ZoomY = 0.06
                Case 5
                    ZoomY = 0.01!
                Case 6
                    ZoomY = 0.254!
                Case 7
                    ZoomY = 0.0254!
                Case 8
                    ZoomY = 25.4!
                Case Else
                    ZoomY = 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Every pixel conversion scales by these values, so reset them when a printed page reports
    ''' a different resolution.
    ''' </summary>
    Public Sub SetDpi(ByVal dpiX As Single, ByVal dpiY As Single)
        m_dpiX = dpiX
        m_dpiY = dpiY
    End Sub

    Private ReadOnly Property ZoomY() As Single
        Get
            ZoomY = ZoomY(m_scaleMode)
        End Get
    End Property

    Public Sub SetMarginBounds(ByVal marginBounds As Rectangle)
        m_marginBounds = marginBounds
    End Sub

    Public Function ToPixelsHeight(ByVal height As Single) As Single
        Dim result As Single

        result = (height / ZoomY) * (m_dpiY / 100)
        CheckOverflow(result)

        Return result
    End Function

    Public Function ToPixelsWidth(ByVal width As Single) As Single
        Dim result As Single

        result = (width / ZoomX) * (m_dpiX / 100)
        CheckOverflow(result)

        Return result
    End Function

    Public Function ToPixelsX(ByVal x As Single) As Single
        Dim result As Single

        ' In mode 2 at 96 dpi with origin 0, x = 72 gives 72 / 0.72 * 0.96 = 96 pixels.
        result = ((x - m_originX) / ZoomX) * (m_dpiX / 100)
        CheckOverflow(result)

        Return result
    End Function

    Public Function ToPixelsY(ByVal y As Single) As Single
        Dim result As Single

        result = ((y - m_originY) / ZoomY) * (m_dpiY / 100)
        CheckOverflow(result)

        Return result
    End Function

    ''' <summary>
    ''' The position is held in pixels, so after a scale change it stays at the same physical
    ''' spot and reads back in the new units.
    ''' </summary>
    Public Property CurrentX() As Single
        Get
            CurrentX = FromPixelsX(m_positionX)
        End Get
        Set(ByVal value As Single)
            m_positionX = ToPixelsX(value)
        End Set
    End Property

    Public Property CurrentY() As Single
        Get
            CurrentY = FromPixelsY(m_positionY)
        End Get
        Set(ByVal value As Single)
            m_positionY = ToPixelsY(value)
        End Set
    End Property

    Public Function FromPixelsHeight(ByVal height As Single) As Single

        FromPixelsHeight = height * ZoomY / (m_dpiY / 100)
    End Function

    Public Function FromPixelsWidth(ByVal width As Single) As Single

        FromPixelsWidth = (width * ZoomX) / (m_dpiX / 100)
    End Function

    Public Function FromPixelsX(ByVal x As Single) As Single

        ' Exact inverse of ToPixelsX: the origin is added after the pixel value is scaled.
        FromPixelsX = m_originX + ((x * ZoomX) / (m_dpiX / 100))
    End Function

    Public Function FromPixelsY(ByVal y As Single) As Single

        FromPixelsY = m_originY + ((y * ZoomY) / (m_dpiY / 100))
    End Function
End Class
