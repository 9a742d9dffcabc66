''' <summary>
''' Plain record holding one material's name, type, code, quantity and two price values.
''' </summary>
Friend Class CQtyMaterial
  Public m_sName As String
  Public m_iType As Integer
  Public m_sCode As String
  Public m_dQty As Double
  Public m_dPriceU As Double
  Public m_dPriceT As Double

  Public Sub New()
    MyBase.New()

  End Sub
End Class
