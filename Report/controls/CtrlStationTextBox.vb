''' <summary>
''' A text box that holds a station as the alignment writes it ("1+20.000"). The list view it is
''' given to shows the selected item's station in it and takes back what the user typed.
''' </summary>
Public Class CtrlStationTextBox
    Public Event StationChanged As EventHandler

    Private WithEvents m_TextBox As TextBox

    Public Sub Initialize(ByVal oTextBox As TextBox)
        m_TextBox = oTextBox
    End Sub

    Public Property Text() As String
        Get
            Return m_TextBox.Text
        End Get
        Set(ByVal value As String)
            m_TextBox.Text = value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return m_TextBox.Enabled
        End Get
        Set(ByVal value As Boolean)
            m_TextBox.Enabled = value
        End Set
    End Property

    Private Sub m_TextBox_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.Validated
        RaiseEvent StationChanged(Me, e)
    End Sub
End Class
