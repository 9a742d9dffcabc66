''' <summary>
''' Sends reads and writes of an IntensityInhr2Cmhr to Value when the shared IDFType is
''' idfcoeff_Poly, and to EngValue otherwise, so the D, E and F fields are saved and reloaded
''' through the same property.
''' </summary>
Friend Module SpecificSubsForPoly

    Public Sub SetIntensityValueByPoly(ByRef instance As IntensityInhr2Cmhr, ByVal aValue As Double)
        If IDFType = ExpressEnums.EnumIDFType.idfcoeff_Poly Then
            instance.Value = CSng(aValue)
        Else
            instance.EngValue = CSng(aValue)
        End If
    End Sub

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetIntensityValueByPoly(ByRef instance As IntensityInhr2Cmhr) As Single
        If IDFType = ExpressEnums.EnumIDFType.idfcoeff_Poly Then
            Return instance.Value
        End If
        Return instance.EngValue
    End Function

End Module
