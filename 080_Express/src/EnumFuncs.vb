Option Strict On

Imports System.Globalization

''' <summary>
''' Keeps enum value, culture-neutral string and display string together in insertion order.
''' Lookups scan linearly and return the first match, so an entry added again for the same value
''' is never seen.
''' </summary>
Public Class TypeEnumStringMap

    Private Structure NeutralDisplayTriple
        Friend typeID As System.Enum
        Friend neutralType As String
        Friend displayString As String

        Friend Sub New(ByVal typeID As System.Enum, ByVal neutralType As String, ByVal displayString As String)
            Me.typeID = typeID
            Me.neutralType = neutralType
            Me.displayString = displayString
        End Sub
    End Structure

    Public Enum PredefinedType
        undefined = -1
    End Enum

    Private _internalTable As New List(Of NeutralDisplayTriple)

    ''' <summary>
    ''' Generates a pipe delimited list of display strings for a given enum type for use in a C1FlexGrid combo list.
    ''' </summary>
    ''' <remarks>
    ''' The underlying enumeration values are ignored as both enumeration and display string
    ''' ordering is alphabetic and enum values are assigned in the order which the display
    ''' string appear in codes.resx.
    ''' </remarks>
    Public Shared Function GeneratedComboListForFlexGrid(ByVal enumType As System.Type) As String
        Dim comboList As String = String.Empty

        ' Values whose name equals the name of the zero member are skipped. If the enum has no
        ' zero member, GetName returns Nothing and nothing is skipped. At least one value must
        ' remain, otherwise the final Remove gets index -1 and throws.
        For Each enumValue As System.Enum In System.Enum.GetValues(enumType)
            'Exclude the zero (undefined) enumeration before adding to string
            If System.Enum.GetName(enumType, enumValue) <> System.Enum.GetName(enumType, 0) Then
                'Note that the 3rd argument of EnumToString is True which indicates use the project culture
                comboList &= EnumFuncs.EnumToString(enumType, enumValue, True) & "|"
            End If
        Next

        ' Chop off the final |
        Return comboList.Remove(comboList.Length - 1, 1)
    End Function

    ''' <summary>
    ''' Generates a pipe delimited list of display strings for a given enum type for use in a C1FlexGrid combo list.
    ''' </summary>
    Public Function GeneratedComboListForFlexGridFromCache(ByVal enumType As System.Type) As String
        Dim comboList As String = String.Empty
        Dim enumArray As System.Array = System.Enum.GetValues(enumType)
        ' A value missing from the table contributes an empty string, which leaves an empty
        ' item between two pipes.
        For Each enumValue As System.Enum In System.Enum.GetValues(enumType)
            'Exclude the zero (undefined) enumeration before adding to string
            If System.Enum.GetName(enumType, enumValue) <> System.Enum.GetName(enumType, 0) Then
                comboList &= lookUpDisplayString(enumValue) & "|"
            End If
        Next

        ' Chop off the final |
        Return comboList.Remove(comboList.Length - 1, 1)
    End Function


    Public Sub AddEntry(ByVal typeID As System.Enum, ByVal neutralType As String, ByVal displayString As String)
        _internalTable.Add(New NeutralDisplayTriple(typeID, neutralType, displayString))
    End Sub

    Public Sub updateEntry(ByVal typeID As System.Enum, ByVal neutralType As String, ByVal displayString As String)
        ' Only the first entry with an equal typeID is changed, and an unknown typeID leaves
        ' the table as it is.
        For i As Integer = 0 To _internalTable.Count - 1
            Dim mapping As NeutralDisplayTriple = _internalTable(i)
            If mapping.typeID.Equals(typeID) Then
                ' Update existing mapping e.g.,
                '       12, "emp", "English" -> 12, "emp", "Empirical"
                mapping.neutralType = neutralType
                mapping.displayString = displayString
                ' mapping is a copy of a structure, so without this write-back the list keeps
                ' the old strings.
                _internalTable(i) = mapping
                Return
            End If
        Next
    End Sub

    ''' <remarks>
    ''' Temporary Replacement of updateEntry, it is duplicated to avoid solving the large scale of conflict for now
    ''' </remarks>
    Public Sub BatchAddEntryFromResources(ByVal ParamArray typeIDs() As System.Enum)
        For Each typeID In typeIDs
            ' The resource key is the member name without its first character. For example, a
            ' member named xAbc reads key Abc.
            Dim baseString As String = typeID.ToString.Remove(0, 1)
            ' Neutral text comes from the invariant resources and display text from
            ' My.Resources.Culture; when that is Nothing, ResourceManager uses the current UI
            ' culture. A missing key yields Nothing for either string.
            Me.AddEntry(typeID, My.Resources.ResourceManager.GetString(baseString, CultureInfo.InvariantCulture), My.Resources.ResourceManager.GetString(baseString, My.Resources.Culture))
        Next
    End Sub


    Public Function lookUpTypeString(ByVal typeID As System.Enum) As String
        For Each mapping As NeutralDisplayTriple In _internalTable
            ' Enum.Equals also compares the enum type, so equal numbers from different enums
            ' do not match.
            If mapping.typeID.Equals(typeID) Then
                Return mapping.neutralType
            End If
        Next

        Return String.Empty
    End Function

    Public Function lookUpDisplayString(ByVal typeID As System.Enum) As String
        For Each mapping As NeutralDisplayTriple In _internalTable
            If mapping.typeID.Equals(typeID) Then
                Return mapping.displayString
            End If
        Next

        Return String.Empty
    End Function

    Public Function getTypeID(ByVal typeString As String) As System.Enum
        For Each mapping As NeutralDisplayTriple In _internalTable
            If mapping.neutralType = typeString Then
                Return mapping.typeID
            End If
        Next

        ' Not-found is reported as -1, not 0, so callers must test for
        ' PredefinedType.undefined.
        Return PredefinedType.undefined
    End Function
End Class

Module EnumFuncs
    Public Function StringToEnum(ByVal enumType As System.Type, ByVal strValue As String, Optional ByVal IsSpecCult As Boolean = False) As Object
        ' Nothing compares equal to String.Empty here, so the first test already catches it.
        ' Both this exit and the no-match exit return a boxed Integer 0, not a value of
        ' enumType.
        If strValue = String.Empty Or strValue Is Nothing Then
            Return 0 '0 select none for input cells if return string is empty string.
            'Therefore, if you have none as a choice, set to a number that is not used (-1 is good) so that you can distinguish it from the default
        End If

        Dim localCulture As CultureInfo

        'We just created this Express project from scratch, so the Project culture and Application culture are the same. The use of Project culture is prepartory.
        If IsSpecCult Then
            ' A Nothing culture makes ResourceManager use the current UI culture.
            localCulture = Nothing 'Use Project culture Info
        Else
            localCulture = CultureInfo.InvariantCulture 'use "Magic" culture Info
        End If

        For Each fieldName As String In System.Enum.GetNames(enumType)
            ' Each member name is used as a resource key. The first member in GetNames order
            ' whose text equals strValue wins, so two members with identical text always parse
            ' to that one.
            If My.Resources.ResourceManager.GetString(fieldName, localCulture) = strValue Then
                Return System.Enum.Parse(enumType, fieldName)
            End If
        Next

        Return 0 'If no display string matches, then return 0 to select none for input cells so that users know that they need to put a value in.
        'That is, since the filler for empty cells is 0, none can no longer be used as a scheme. Instead, we must use some number that is not used.
    End Function

    Public Function EnumToString(ByVal enumType As System.Type, ByVal enumValue As Object, Optional ByVal IsSpecCult As Boolean = False) As String
        'if there's no resource or a bad resource (there would need to be an exception thrown in this scenario)
        Dim fieldName As String = System.Enum.GetName(enumType, enumValue)
        ' GetName returns Nothing for a value with no named member; that case and a member
        ' named NONE both give an empty string.
        If fieldName = "NONE" Or fieldName Is Nothing Then
            Return String.Empty
        End If
        Dim displayString As String
        ' GetString without a culture resolves against the thread's CurrentUICulture, so
        ' My.Resources.Culture is not consulted in this branch.
        If IsSpecCult Then
            'This is needed to get right culture when it is switched. It is also more efficient to use Nothing instead of CultureInfo.CurrentUICulture, which is employed in My.Resources.
            'Please note that your mainForm must be run to make "My.Resources(***) ~ " to use the specified culture
            displayString = My.Resources.ResourceManager.GetString(fieldName)
        Else ' To use "Magic culture", which is the default culture being used upon project generation (coded into resource file being used in this build)
            displayString = My.Resources.ResourceManager.GetString(fieldName, CultureInfo.InvariantCulture)
        End If
        ' Nothing when the resource key is missing in either branch.
        Return displayString
    End Function

End Module
