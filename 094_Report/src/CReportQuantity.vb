''' <summary>
''' Holds per-tab quantity entries sorted by a numeric key and material totals keyed by string. It
''' flags a nomenclature code as excluded when the code begins with "4.", and a Nothing code throws.
''' </summary>
Friend Class CReportQuantity
  Public mTabQuantity As Generic.SortedDictionary(Of Double, CReportTabQuantity) = New Generic.SortedDictionary(Of Double, CReportTabQuantity)
  Public mTotQtyMat As Generic.Dictionary(Of String, CQtyMaterial) = New Generic.Dictionary(Of String, CQtyMaterial)

  Public Sub New()
    MyBase.New()

  End Sub

#Region "Fonctions disponibilités matériaux LEM reporting"
#Region "Dico"

  ''' <summary>
  ''' IsTheNomenclatureExcluded
  ''' </summary>
  ''' <param name="pGpu"></param>
  Friend Function IsTheNomenclatureExcluded(ByVal pGpu As String) As Boolean

    Return pGpu.StartsWith("4.")
  End Function
#End Region
#End Region
End Class
