Option Strict Off
Option Explicit On

''' <summary>
''' Printer choice for the print commands. ShowPrinter asks for a printer and gives its name, or
''' sets PrintCancel and gives an empty name when the user cancels; SetDefaultPrinter makes the
''' named printer the one MainMenu.Printer prints on.
''' </summary>
Friend Module PrinterSelect
    Public PrintCancel As Boolean

    Public Function ShowPrinter(ByVal owner As IWin32Window, Optional ByVal flags As Integer = 0) As String
        Using dlg As New PrintDialog()
            dlg.UseEXDialog = True
            If dlg.ShowDialog(owner) = DialogResult.OK Then Return dlg.PrinterSettings.PrinterName
        End Using
        PrintCancel = True
        Return String.Empty
    End Function

    Public Sub SetDefaultPrinter(ByVal deviceName As String)
        If deviceName <> String.Empty Then MainMenu.Printer.DeviceName = deviceName
    End Sub
End Module
