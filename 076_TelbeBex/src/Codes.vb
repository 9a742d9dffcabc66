''' <summary>
''' The point, link and shape codes the subassemblies give their geometry.
''' </summary>
Public NotInheritable Class CodesSpecific

  ''' <summary>
  ''' Holds one code string, fixed once it is built because the field is ReadOnly.
  ''' </summary>
  Public NotInheritable Class CodeType
    Public ReadOnly Code As String

    Public Sub New(ByVal code As String)
      ' The parameter has the same name as the field, because VB ignores case, so Me is needed to
      ' assign the field and not the parameter.
      Me.Code = code
    End Sub
  End Class

  ''' <summary>
  ''' Keeps one shared instance per code, created when the class is first used. Each instance's
  ''' string is the same as its field name.
  ''' </summary>
  Public NotInheritable Class Codes
    Public Shared ReadOnly Base As New CodeType("Base")
    Public Shared ReadOnly Datum As New CodeType("Datum")
    Public Shared ReadOnly Ditch As New CodeType("Ditch")
    Public Shared ReadOnly DitchIn As New CodeType("DitchIn")
    Public Shared ReadOnly ETW As New CodeType("ETW")
    Public Shared ReadOnly ETWBase As New CodeType("ETWBase")
    Public Shared ReadOnly ETWPave1 As New CodeType("ETWPave1")
    Public Shared ReadOnly ETWPave2 As New CodeType("ETWPave2")
    Public Shared ReadOnly ETWSubBase As New CodeType("ETWSubBase")
    Public Shared ReadOnly FlowlineDitch As New CodeType("FlowlineDitch")
    Public Shared ReadOnly Median As New CodeType("Median")
    Public Shared ReadOnly Pave As New CodeType("Pave")
    Public Shared ReadOnly Pave1 As New CodeType("Pave1")
    Public Shared ReadOnly Pave2 As New CodeType("Pave2")
    Public Shared ReadOnly SubBase As New CodeType("SubBase")
    Public Shared ReadOnly Top As New CodeType("Top")
    Public Shared ReadOnly TrenchBottom As New CodeType("TrenchBottom")
  End Class

End Class
