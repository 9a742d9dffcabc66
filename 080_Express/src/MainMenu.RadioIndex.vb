Partial Class MainMenu
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Saves the chosen option index in the tab's field, so the choice persists between calls.
    ''' Button numbers do not follow index order.
    ''' </summary>
    Public Function GetRadioIndex(ByVal TABID As Short, ByVal RadioID As Short) As Short
        Select Case TABID
            Case 2 'Channel Radio
                Select Case RadioID
                    Case 1 : CHANNEL_RADIO = 0 'T-XS
                    Case 2 : CHANNEL_RADIO = 1 'S-xS
                    Case 3 : CHANNEL_RADIO = 2 'V-Reg-XS
                    Case 5 : CHANNEL_RADIO = 3 'Spiral Case
                    ' Button 4 gives index 4 and button 5 gives index 3.
                    Case 4 : CHANNEL_RADIO = 4 'Flume/Adj-XS
                    Case 6 : CHANNEL_RADIO = 5 'Samp-XS
                End Select
                ' A button number with no case leaves CHANNEL_RADIO unchanged, so the previous
                ' choice is returned. The other tabs behave the same way.
                Return CHANNEL_RADIO
            Case 3 'Inlet Radio
                Select Case RadioID
                    Case 4 : INLET_RADIO = 0 : 'P-Dams
                    Case 5 : INLET_RADIO = 1 : 'Diversion Dams
                    Case 6 : INLET_RADIO = 2 : 'Intake Dams
                    Case 1 : INLET_RADIO = 3 : 'Drop Structs
                    Case 2 : INLET_RADIO = 4 : 'Flume 1
                    Case 3 : INLET_RADIO = 5 : 'Weir Jump
                End Select
                Return INLET_RADIO
            Case 4 'HydRadio
                Select Case RadioID
                    Case 3 : HYD_RADIO = 0 : 'Parch.Flume
                    Case 2 : HYD_RADIO = 1 : 'Flume 2
                    Case 1 : HYD_RADIO = 2 : 'Multiple Crossing
                End Select
                Return HYD_RADIO
            Case 5 'WeirRadio
                Select Case RadioID
                    Case 1 : WEIR_RADIO = 0 'Overfall1-Incised
                    Case 3 : WEIR_RADIO = 1 'Coarse Blocks
                    Case 2 : WEIR_RADIO = 2 'Overfall2-Filled
                    Case 4 : WEIR_RADIO = 3 'Boulder Forming
                    Case 5 : WEIR_RADIO = 4 'Submerged Rock
                    Case 6 : WEIR_RADIO = 5 'Log
                End Select
                Return WEIR_RADIO
            ' Any other tab sets no field and returns 0, the Short default.
            Case Else
        End Select
    End Function

End Class
