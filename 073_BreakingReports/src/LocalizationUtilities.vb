Imports System.Runtime.InteropServices

Public Class LocalizationUtilities
    ''' <summary>
    ''' The culture is captured once from the user's default locale. It only changes through
    ''' UpdateCachedCultureInfo. kernel32 is not there under Mono, so the start value is the
    ''' thread's culture, which Mono takes from the user's locale.
    ''' </summary>
    Private Shared m_ciOld As Globalization.CultureInfo _
    = New Globalization.CultureInfo( _
        Globalization.CultureInfo.CurrentCulture.LCID)
    <DllImportAttribute("kernel32.dll", ExactSpelling:=True)> _
    Public Shared Function GetUserDefaultLCID() As Integer
    End Function

    Public Shared Sub UpdateCachedCultureInfo( _
      ByRef m As Message)
        ' &H1A is WM_SETTINGCHANGE, and LParam names the changed section, where "intl" means the
        ' regional settings changed. Callers must forward window messages here for the cache to
        ' follow locale changes.
        If m.Msg = &H1A Then
            If m.LParam <> IntPtr.Zero AndAlso _
               Marshal.PtrToStringAuto(m.LParam) = "intl" Then
                ' intlセクションが変更された
                ' 新しいユーザー既定のロケールIDが
                ' 現在のシステムの既定値か調べる
                Dim lcid As Integer = _
                    LocalizationUtilities.GetUserDefaultLCID()
                If m_ciOld.LCID <> lcid Then
                    ' システムの既定値なら、
                    ' ユーザー既定ロケールが変更された
                    ' キャッシュ内のCultureInfoを変更する
                    m_ciOld = New Globalization.CultureInfo(lcid)
                End If
            End If
        End If
    End Sub

    Public Shared Function ConsiderLocalSettings(ByVal numberString As String) As String
        Dim dataConsiderLocal As String
        Dim strTempDecimal As String = m_ciOld.NumberFormat.NumberDecimalSeparator
        ' Every "." becomes the cached decimal separator, so "12.5" gives "12,5" under a comma
        ' locale. All other characters stay as they are.
        dataConsiderLocal = numberString.Replace(".", strTempDecimal)
        Return dataConsiderLocal
    End Function

End Class
