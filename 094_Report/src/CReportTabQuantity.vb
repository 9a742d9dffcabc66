''' <summary>
''' Holds one report tab's name, station, two lengths and its materials keyed by string.
''' </summary>
Friend Class CReportTabQuantity
  Public m_sName As String
  Public m_dStation As Double
  Public m_dLengthPrev As Double
  Public m_dLengthAfter As Double
  Public m_TabMaterial As Generic.Dictionary(Of String, CQtyMaterial) = New Generic.Dictionary(Of String, CQtyMaterial)

  Public Sub New()
    MyBase.New()

  End Sub
End Class
