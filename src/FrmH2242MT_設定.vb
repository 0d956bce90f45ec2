''' <summary>
''' Builds the settings screen's header and function-key footer, then gates the screen behind a
''' password prompt. On Shown, the header and footer controls are reset, the title is set, and only
''' F1, F3 and F12 get labels and colours before the footer is drawn. Once the footer is up, sub処理開始
''' shows the shared password dialog modally; a mismatch closes the form. Pressed F1–F12 keys go to
''' the footer control as numbers 1–12, and the control raises cntFkey_Down back here.
''' </summary>
Public Class FrmH2242MT_設定


    ''' <summary>
    ''' Holds each key number's enabled flag, copied from the footer after setup; slots 1 to 24 are
    ''' filled and slot 0 is not.
    ''' </summary>
    Dim Fkey(24) As Boolean

    Const F終了 = 1
    Const F中止 = 3
    Const F実行 = 12

    Private Sub FrmH2242MT_設定_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        '初期化
        CntHP.mcntHP_Init()
        ' Both controls must be reset before any name, flag or colour is set, or the values set
        ' below would be cleared.
        CntFP.mcntFP_Init()

        CntHP.mcntHP_NAME(0) = "品番詳細売上詳細表　設定"
        CntHP.mcntHP_Disp()
        CntFP.mcntFPintF_FUNC(0) = True
        CntFP.mcntFPintF_FUNC(F終了) = True
        CntFP.mcntFPstrL_NAME(F終了) = "F1"
        CntFP.mcntFPstrB_NAME(F終了) = "終了"
        CntFP.mcntFPcolBColor(F終了) = Color.LightCoral
        CntFP.mcntFPcolFColor(F終了) = Color.Black
        CntFP.mcntFPintF_FUNC(F中止) = True
        CntFP.mcntFPstrL_NAME(F中止) = "F3"
        CntFP.mcntFPstrB_NAME(F中止) = "中止"
        CntFP.mcntFPcolBColor(F中止) = Color.LightPink
        CntFP.mcntFPcolFColor(F中止) = Color.Red

        CntFP.mcntFPintF_FUNC(F実行) = True
        CntFP.mcntFPstrL_NAME(F実行) = "F12"
        CntFP.mcntFPstrB_NAME(F実行) = "実行"
        CntFP.mcntFPcolBColor(F実行) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(F実行) = Color.DarkGreen


        ' The loop reads the flags only after every key has been configured, so the copy includes
        ' F1, F3 and F12.
        For i = 1 To 24
            Fkey(i) = CntFP.mcntFPintF_FUNC(i)
        Next
        CntFP.cntsubFP_Disp(1) '--- 全部表示

        '******************************
        ' パスワード入力画面表示
        '******************************
        Call sub処理開始()

    End Sub

    Private Sub FrmH2242MT_設定_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            ' Keys.F1 to Keys.F12 are consecutive enum values, so subtracting Keys.F1 and adding 1
            ' gives the footer number; for example, F3 becomes 3 and F12 becomes 12.
            CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)
        End If
    End Sub


    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Select Case e
            ' Only F1 closes the form; the cases for key numbers 3 and 12 contain no statements.
            Case F終了
                Me.Close()
            Case F中止
            Case F実行
        End Select

    End Sub

    '''********************************************************************************
    ''' <summary>
    '''   処理の概要:パスワード入力画面を表示し、パスワードを確認する為のSub。<br/>
    '''</summary>
    '''********************************************************************************
    Private Sub sub処理開始()


        'パスワードオブジェクトをモーダル表示
        gobjPassWord.ShowDialog()

        'パスワードチェック
        If gobjPassWord.mintPassWord <> gintIniSuperPassWord Then

            ' The check runs after ShowDialog returns, so a wrong value shows the message and
            ' closes the form before it can be used.
            MsgBox("パスワードが違います。処理を終了します。")
            Me.Close()
            Exit Sub
        End If

    End Sub

End Class
