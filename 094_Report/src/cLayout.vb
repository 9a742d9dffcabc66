''' <summary>
''' Holds a name and eight integer settings as plain read-write properties, with no validation or
''' logic; unset integers stay zero.
''' </summary>
Public Class cLayout
    Public Property _sName As String
    Public Property _iHeight As Integer
    Public Property _iWidth As Integer
    Public Property _iScale As Integer
    Public Property _iLM As Integer
    Public Property _iRM As Integer
    Public Property _iTM As Integer
    Public Property _iBM As Integer

End Class
