' About dialog. On load it centers itself on the primary screen and fills a borderless text box
' with the product title, a formatted version string and a web address from resources. It then
' builds the legal notice text in a second box by appending resource strings at its end. The exit
' button closes the form with a Cancel result.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class HelpAbout

	Private Sub EXITBUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExitBut.Click
		' A caller using ShowDialog receives Cancel as the result.
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
		
	End Sub

	Private Sub HelpAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim AppVersion As Object
		
		' Pixels go to twips and back. The position is (screen size - form size) / 2, so on a
		' 1920-pixel-wide screen a 400-pixel form gets X = 760. Only Location is applied, so the
		' zero width and height are ignored.
		Me.SetBounds(CInt(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)), CInt(VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)), 0, 0, System.Windows.Forms.BoundsSpecified.Location)
		TextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
		' Revision follows Minor after a dot. Major 2, Minor 1, Revision 5 gives
		' "2.1.5", which is shown as text.
		AppVersion = My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & "." & My.Application.Info.Version.Revision().ToString
		' Lines are separated by vbCr. The version is inserted at placeholder {0} of the format
		' resource.
		TextBox.Text = My.Resources.HelpAbout_Hydraflow_Express_Extension_for_AutoCAD__Civil_3D & vbCr & String.Format(My.Resources.HelpAbout_Version___0____by_Autodesk__Inc_, AppVersion) & vbCr & My.Resources.HelpAbout_http___www_autodesk_com_civil3d_stormwater
		textabout.Text = My.Resources.HelpAbout___2007_Autodesk__Inc___All_rights_reserved_ & vbCrLf
		' Each append puts the caret at the end of the text and then sets SelectedText. The new
		' text is inserted there rather than replacing anything, so sections stay in order.
		textabout.SelectionStart = Len(textabout.Text)
		textabout.SelectedText = vbCrLf & My.Resources.HelpAbout_All_use_of_this_Software_is_subject_to_the_terms_and_conditions_of_the_Autodesk_End_User_License_Agreement_accepted_upon_installation_of_this_Software_and_or_packaged_with_the_Software_
        textabout.SelectionStart = Len(textabout.Text)
        textabout.SelectedText = vbCrLf & vbCrLf & My.Resources.HelpAbout_Trademarks & vbCrLf
        textabout.SelectionStart = Len(textabout.Text)
        textabout.SelectedText = vbCrLf & My.Resources.HelpAbout_The_following_are_registered_trademarks_or_trademarks_of_Autodesk__Inc___in_the_USA_and_other_countries__AutoCAD_and_Civil_3D___All_other_brand_names__product_names_or_trademarks_belong_to_their_respective_holders_
        textabout.SelectionStart = Len(textabout.Text)
        textabout.SelectedText = vbCrLf & vbCrLf & My.Resources.HelpAbout_Third_Party_Software_Credits_and_Attributions & vbCrLf
        textabout.SelectionStart = Len(textabout.Text)
		' The last append ends without a trailing line break.
		textabout.SelectedText = vbCrLf & My.Resources.HelpAbout_Portions_Copyright___ComponentOne__LLC_1991_2005___All_Rights_Reserved_
		
	End Sub
End Class
