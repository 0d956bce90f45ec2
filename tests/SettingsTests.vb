Imports H2242MT

''' <summary>Job 6: Shift+F5 opens the settings screen behind the password.</summary>
Public Class SettingsTests

    ''' <summary>
    ''' Only "1234" opens the screen; a short, empty or non-numeric entry must all be refused.
    ''' </summary>
    <Theory>
    <InlineData("1234", True)>
    <InlineData("99", False)>
    <InlineData("", False)>
    <InlineData("abc", False)>
    Public Sub ShiftF5_OpensTheSettingsOnlyWithThePassword(ByVal strTyped As String, ByVal blnOpen As Boolean)
        subPrepare()
        Dim blnOpened As Boolean = False
        Dim strTitle As String = Nothing
        fncRun(Sub(frm)
                   ' Key 17 is Shift+F5, since subKey maps 13–24 to Shift+F1–F12.
                   subKey(frm, 17)
                   subKey(frm, 1)
               End Sub,
               Function(dlg)
                   If TypeOf dlg Is CommDB.FrmPassWord Then
                       ' Types into the password dialog's single text box and presses its accept
                       ' button.
                       dlg.Controls.OfType(Of TextBox).Single().Text = strTyped
                       CType(dlg.AcceptButton, Button).PerformClick()
                       Return True
                   End If
                   Dim frmSet As FrmH2242MT_設定 = TryCast(dlg, FrmH2242MT_設定)
                   ' The settings screen is handled only once no password dialog or message box is
                   ' still visible; until then False leaves the windows to fncRun.
                   If frmSet Is Nothing OrElse Application.OpenForms.Cast(Of Form).Any(Function(f) f.Visible And (TypeOf f Is CommDB.FrmPassWord Or f.GetType().Name = "MessageBoxForm")) Then Return False
                   blnOpened = True
                   strTitle = frmSet.CntHP.mcntHP_NAME(0)
                   ' F1 on the settings screen's key bar closes it, so the run can continue to its
                   ' own F1.
                   frmSet.CntFP.cntFkey_Down_Chk(1)
                   Return True
               End Function)
        Assert.Equal(blnOpen, blnOpened)
        If blnOpen Then
            Assert.Equal("品番詳細売上詳細表　設定", strTitle)
        Else
            Assert.Contains(lstMessage, Function(s) s.Contains("パスワードが違います。処理を終了します。"))
        End If
    End Sub

End Class
