' Takes a flow length and slope for entry Sc, checks both are positive, stores them in HYL and BS,
' and computes TC with the lag or Kirpich formula chosen by TcMethod(Sc). Activation fills the
' fields once from those arrays. Closing clears FieldsLoaded so the next showing refills them.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class LagKirpich
    Inherits System.Windows.Forms.Form
    Dim FieldsLoaded As Boolean
    Private Sub COMPUTEBUT_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles COMPUTEBUT.Click
        INeedSaved = True
        ' Each check stops at the first bad field, shows an error and focuses that field, so
        ' nothing is stored until both pass.
        If HHVal(FlowLength.Text) <= 0 Then
            Msg = My.Resources.ExpressApp_Flow_Length_must_be_greater_than_0
            MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
            FlowLength.Focus()
            Exit Sub
        End If
        If HHVal(Slope.Text) <= 0 Then
            Msg = My.Resources.ExpressApp_Slope_must_be_greater_than_0
            MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
            Slope.Focus()
            Exit Sub
        End If

        HYL(Sc).Value = CSng(Val(FlowLength.Text))
        BS(Sc) = HHVal(Slope.Text)

        'Now compute Tc by the lagtime formula
        HYL(Sc).Value = HHVal(FlowLength.Text)
        Dim Tc As Single
        Dim S As Single
        Dim Tlag As Single
        ' Only the lag branch scales Tc by 60 before storing it. For example, a Tlag of 0.6 gives
        ' a Tc of 1.002, which is stored as 60.
        If TcMethod(Sc) = ExpressEnums.EnumTcMethod.ExpressApp_Lag Then
            Dim SLEN As Single
            ' For example, a CN(Sc) of 80 gives an S of 12.5, so the next line raises 13.5 to the
            ' 0.7 power.
            S = 1000 / CN(Sc) - 10
            SLEN = HYL(Sc).EngValue
            Tlag = SLEN ^ 0.8 * (S + 1) ^ 0.7 / (1900 * BS(Sc) ^ 0.5)
            Tc = 1.67 * Tlag
            ' CShort rounds to the nearest whole number and raises an overflow error above 32767.
            Module1.TC(Sc) = CShort(Tc * 60)
        Else
            Dim SLength As Single
            SLength = HYL(Sc).EngValue
            ' The slope is multiplied by 0.01, so an entry of 2 becomes 0.02 before the -0.385
            ' power.
            Tc = 0.0078 * SLength ^ 0.77 * (BS(Sc) * 0.01) ^ -0.385
            Module1.TC(Sc) = CShort(Tc)
        End If
        ComputedTc.Text = VB6.Format(Module1.TC(Sc), "0")
    End Sub
    Private Sub EXITBUT_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles EXITBUT.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub FlowLength_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles FlowLength.Enter
        FlowLength.SelectAll()
    End Sub
    ''' <summary>
    ''' On the first activation after the form is shown the fields are refilled from stored data and
    ''' any shown result is cleared; later activations keep what is typed.
    ''' </summary>
    Private Sub LagKirpich_Activated(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Activated
        Dim UFormat As String
        If FieldsLoaded Then Exit Sub
        FieldsLoaded = True
        UFormat = ""
        If BS(Sc) > 0 Then
            Slope.Text = VB6.Format(BS(Sc), UFormat)
        Else
            Slope.Text = String.Empty
        End If

        ' The test uses EngValue, but the field shows Value in UnitFormat.
        If HYL(Sc).EngValue > 0 Then
            FlowLength.Text = VB6.Format(HYL(Sc).Value, UnitFormat)
        Else
            FlowLength.Text = String.Empty
        End If

        If TcMethod(Sc) = ExpressEnums.EnumTcMethod.ExpressApp_Lag Then
            Frame2.Text = My.Resources.LagKirpich_Lag_Method
        Else
            Frame2.Text = My.Resources.LagKirpich_Kirpich_Method
        End If
        ComputedTc.Text = String.Empty
    End Sub
    Private Sub LagKirpich_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        With Me
            ' Centers the form on the primary screen by converting sizes to twips and back. Only X
            ' and Y are set, so the size stays unchanged.
            .SetBounds(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(.Width)) / 2), VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(.Height)) / 2), 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
        End With

        Label_HydLength.Text = String.Format(My.Resources.LagKirpich_HydrLength_Text, UnitFeet)
    End Sub
    Private Sub LagKirpich_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Clearing the flag lets a later showing reload the fields. The exit handler then sets
        ' DialogResult to Cancel.
        FieldsLoaded = False
        EXITBUT_Click(EXITBUT, New System.EventArgs())
    End Sub
    Private Sub SLOPE_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Slope.Enter
        Slope.SelectAll()
    End Sub
End Class
