' Stand-in for the maker's common condition screen (gFrmプリント範囲): the From/To fields, radio
' and check groups laid out from the definitions the program hands it, the header and function-key
' panels, its events, the input check into mblnERR_On, the staff number, and the free selection
' lists of stores, departments, suppliers, brands and seasons.
Imports CommDB

Namespace Frmプリント範囲

    ''' <summary>One item of the screen definition (From/To field).</summary>
    Public Structure udt項目Data
        Public mstrName As String
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mstrInitFrom As String
        Public mstrInitTo As String
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    ''' <summary>One check group or radio group of the screen definition, boxes 1 to 8.</summary>
    Public Structure udtボックス項目Data
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX, mintLocationY, mintSizeWidth, mintSizeHeight As Integer
        Public mblnchkNm1Flag, mblnchkNm2Flag, mblnchkNm3Flag, mblnchkNm4Flag, mblnchkNm5Flag, mblnchkNm6Flag, mblnchkNm7Flag, mblnchkNm8Flag As Boolean
        Public mintchkNm1_X, mintchkNm2_X, mintchkNm3_X, mintchkNm4_X, mintchkNm5_X, mintchkNm6_X, mintchkNm7_X, mintchkNm8_X As Integer
        Public mintchkNm1_Y, mintchkNm2_Y, mintchkNm3_Y, mintchkNm4_Y, mintchkNm5_Y, mintchkNm6_Y, mintchkNm7_Y, mintchkNm8_Y As Integer
        Public mstrchkNm1, mstrchkNm2, mstrchkNm3, mstrchkNm4, mstrchkNm5, mstrchkNm6, mstrchkNm7, mstrchkNm8 As String
        Public mblnchkNm1_Chk, mblnchkNm2_Chk, mblnchkNm3_Chk, mblnchkNm4_Chk, mblnchkNm5_Chk, mblnchkNm6_Chk, mblnchkNm7_Chk, mblnchkNm8_Chk As Boolean
    End Structure

    Public Structure udtCommandData
        Public mstrConnand As String
    End Structure

    Public Class mFrmプリント範囲
        Inherits Form

        Public WithEvents CntHP As New cntHaedPanel86.cntHeadPanel86
        Public WithEvents CntFP As New cntFkeyPanel86.cntFkeyPanel86
        Public Fkey(24) As Boolean
        Public gudt項目Data() As udt項目Data
        Public gudtチェックボックス項目Data() As udtボックス項目Data
        Public gudtラジオボックス項目Data() As udtボックス項目Data
        Public gudtCommandData() As udtCommandData
        Public mstr画面定義_File As String
        Public gobjCommDB As clsCommDB
        Public mcnnMate As SqliteConnection
        Public glngIni担当者 As Long
        Public mblnERR_On As Boolean
        Public mblnChk_Cancel As Boolean

        Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To, txt大分類From, txt大分類To,
               txt分類From, txt分類To, txt部門From, txt部門To, txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo,
               txt商品From, txt商品To, txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo,
               txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo, txt品番From, txt品番to,
               txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo, txt季節From, txt季節To, txt年月日From, txt年月日To,
               txt年月日２From, txt年月日２To, txt年月日３From, txt年月日３To, txt年月日４From, txt年月日４To As New NnsTextBox.NnsTextBox
        Public rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn1_7, rbn1_8,
               rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn2_7, rbn2_8,
               rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6, rbn3_7, rbn3_8 As New RadioButton
        Public chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6, chk1_7, chk1_8,
               chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6, chk2_7, chk2_8,
               chk3_1, chk3_2, chk3_3, chk3_4, chk3_5, chk3_6, chk3_7, chk3_8 As New CheckBox

        Public gFrm店舗選択 As New Frm店舗選択
        Public gFrm部門選択 As New Frm部門選択
        Public gFrm仕入選択 As New Frm仕入選択
        Public gFrmメーカー選択 As New Frmメーカー選択
        Public gFrm季節選択 As New Frm季節選択

        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        ''' <summary>The event number of each item's From field; the free-selection items are 101-105 (105 season).</summary>
        Private Shared mint番号() As Integer = {0, 101, 2, 3, 4, 5, 102, 103, 104, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 105, 20, 21, 22, 23}
        Private mtxtFrom() As NnsTextBox.NnsTextBox
        Private mtxtTo() As NnsTextBox.NnsTextBox
        Private mblnLayout As Boolean

        Public Sub New()
            Text = "プリント範囲"
            ClientSize = New Size(940, 700)
            KeyPreview = True
            StartPosition = FormStartPosition.CenterScreen
            FormBorderStyle = FormBorderStyle.FixedSingle
            MaximizeBox = False
            CntHP.Size = New Size(940, 80)
            CntFP.Location = New Point(0, 598)
            Controls.Add(CntHP)
            Controls.Add(CntFP)
            mtxtFrom = {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From, txt仕入先From, txtメーカーFrom,
                        txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From, txtレポートFrom, txtレジFrom, txt品番From,
                        txtカラーFrom, txtサイズFrom, txt季節From, txt年月日From, txt年月日２From, txt年月日３From, txt年月日４From}
            mtxtTo = {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To, txt仕入先To, txtメーカーTo,
                      txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To, txtレポートTo, txtレジTo, txt品番to,
                      txtカラーTo, txtサイズTo, txt季節To, txt年月日To, txt年月日２To, txt年月日３To, txt年月日４To}
        End Sub

        ''' <summary>Lays the screen out from the definitions handed in, once.</summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            If Not mblnLayout Then
                mblnLayout = True
                glngIni担当者 = CLng(Val(gobjCommDB.Xml初期設定.Xml担当者))
                For i As Integer = 1 To 23
                    sub項目作成(i)
                Next
                subボックス作成(gudtラジオボックス項目Data(1), {rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn1_7, rbn1_8}, Sub(n) RaiseEvent Frmプリント範囲_Rbn1Chg(n))
                subボックス作成(gudtラジオボックス項目Data(2), {rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn2_7, rbn2_8}, Sub(n) RaiseEvent Frmプリント範囲_Rbn2Chg(n))
                subボックス作成(gudtラジオボックス項目Data(3), {rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6, rbn3_7, rbn3_8}, Sub(n) RaiseEvent Frmプリント範囲_Rbn3Chg(n))
                subボックス作成(gudtチェックボックス項目Data(1), {chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6, chk1_7, chk1_8}, Sub(n) RaiseEvent Frmプリント範囲_Chk1Chg(n))
                subボックス作成(gudtチェックボックス項目Data(2), {chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6, chk2_7, chk2_8}, Sub(n) RaiseEvent Frmプリント範囲_Chk2chg(n))
                subボックス作成(gudtチェックボックス項目Data(3), {chk3_1, chk3_2, chk3_3, chk3_4, chk3_5, chk3_6, chk3_7, chk3_8}, Nothing)
            End If
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            RaiseEvent Frmプリント範囲_ShownGo()
            RaiseEvent Frmプリント範囲_Disp_New_Go()
        End Sub

        Private Sub sub項目作成(ByVal i As Integer)
            Dim txtFrom As NnsTextBox.NnsTextBox = mtxtFrom(i)
            Dim txtTo As NnsTextBox.NnsTextBox = mtxtTo(i)
            Dim intNo As Integer = mint番号(i)
            With gudt項目Data(i)
                Dim blnFree As Boolean = .mintFlag = 10 Or .mintFlag = 11
                Dim intWidth As Integer = Math.Max(.mintNnsMaxByte, 2) * 8 + 12
                If .mintNoteFlag = 2 Then
                    txtFrom.Text = Format(Today, If(.mintNnsMaxByte <= 7, "yyyy/MM", "yyyy/MM/dd"))
                    txtTo.Text = txtFrom.Text
                    intWidth = 96
                ElseIf i = 16 Then
                    txtFrom.Text = Trim(.mstrInitFrom)
                    txtTo.Text = .mstrInitTo
                Else
                    txtFrom.Text = CStr(.mlngInitFrom)
                    txtTo.Text = CStr(.mlngInitTo)
                End If
                If blnFree Then
                    txtFrom.Text = "（自由選択）"
                    txtFrom.ReadOnly = True
                    intWidth = 110
                    AddHandler txtFrom.MouseDoubleClick, Sub() sub自由選択(i)
                End If
                txtFrom.SetBounds(.mintPosX, .mintPosY, intWidth, 20)
                txtTo.SetBounds(.mintPosX + intWidth + 24, .mintPosY, intWidth, 20)
                txtFrom.TabIndex = .mintIndex * 2 + 10
                txtTo.TabIndex = .mintIndex * 2 + 11
                txtFrom.Visible = .mintFlag <> 0
                txtTo.Visible = .mintFlag = 1 And .mintToTxtFlag = 1
                Dim pntLabel As New Point(.mintPosX, .mintPosY + 3)
                If txtFrom.Visible Then
                    Controls.Add(New Label With {.Text = Trim(gudt項目Data(i).mstrName), .Location = pntLabel - New Size(110, 0), .Size = New Size(106, 18), .TextAlign = ContentAlignment.TopRight})
                End If
                If txtTo.Visible Then
                    Controls.Add(New Label With {.Text = "～", .Location = pntLabel + New Size(intWidth + 4, 0), .Size = New Size(18, 18)})
                End If
                Dim strMemo As String = Trim(.mstrMemo1)
                For Each txt As NnsTextBox.NnsTextBox In {txtFrom, txtTo}
                    Dim intTxtNo As Integer = If(txt Is txtFrom, intNo, intNo + 200)
                    AddHandler txt.Enter, Sub()
                                              CntFP.mcntFPstrMsg = strMemo
                                              CntFP.cntsubFP_Disp(5)
                                              RaiseEvent Frmプリント範囲_Got(intTxtNo)
                                          End Sub
                    AddHandler txt.Leave, Sub()
                                              sub入力チェック()
                                              RaiseEvent Frmプリント範囲_Lost(intTxtNo)
                                          End Sub
                    AddHandler txt.TextChanged, Sub() RaiseEvent Frmプリント範囲_Txtchg(intTxtNo)
                    AddHandler txt.KeyDown, Sub(sender As Object, ev As KeyEventArgs)
                                                If ev.KeyCode <> Keys.Enter Then Exit Sub
                                                ev.SuppressKeyPress = True
                                                If blnFree Then sub自由選択(i)
                                                RaiseEvent Frmプリント範囲_TxtIn(intTxtNo)
                                                SelectNextControl(CType(sender, Control), True, True, True, True)
                                            End Sub
                    Controls.Add(txt)
                Next
            End With
        End Sub

        Private Shared Function fncField(ByVal objData As Object, ByVal strName As String) As Object
            Return objData.GetType().GetField(strName).GetValue(objData)
        End Function

        ''' <summary>A group box with boxes 1 to 8 as the definition places, names, shows and ticks them.</summary>
        Private Sub subボックス作成(ByVal objData As Object, ByVal ctlBox() As ButtonBase, ByVal subChg As Action(Of Integer))
            Dim gbx As New GroupBox With {.Text = Trim(CStr(fncField(objData, "mstrGbxNm"))),
                .Bounds = New Rectangle(CInt(fncField(objData, "mintLocationX")), CInt(fncField(objData, "mintLocationY")),
                                        CInt(fncField(objData, "mintSizeWidth")), CInt(fncField(objData, "mintSizeHeight"))),
                .Visible = CInt(fncField(objData, "mintFlag")) <> 0}
            For n As Integer = 1 To 8
                Dim ctl As ButtonBase = ctlBox(n - 1)
                Dim intNo As Integer = n
                ctl.Text = CStr(fncField(objData, "mstrchkNm" & n))
                ctl.Location = New Point(CInt(fncField(objData, "mintchkNm" & n & "_X")), CInt(fncField(objData, "mintchkNm" & n & "_Y")))
                ctl.AutoSize = True
                ctl.Visible = CBool(fncField(objData, "mblnchkNm" & n & "Flag"))
                If TypeOf ctl Is RadioButton Then
                    CType(ctl, RadioButton).Checked = CBool(fncField(objData, "mblnchkNm" & n & "_Chk"))
                    AddHandler CType(ctl, RadioButton).CheckedChanged, Sub() If CType(ctl, RadioButton).Checked And subChg IsNot Nothing Then subChg(intNo)
                Else
                    CType(ctl, CheckBox).Checked = CBool(fncField(objData, "mblnchkNm" & n & "_Chk"))
                    AddHandler CType(ctl, CheckBox).CheckedChanged, Sub() If subChg IsNot Nothing Then subChg(intNo)
                End If
                gbx.Controls.Add(ctl)
            Next
            Controls.Add(gbx)
        End Sub

        ''' <summary>mblnERR_On: a shown field that is not a number (a date for date items), or From above To.</summary>
        Private Sub sub入力チェック()
            mblnERR_On = False
            For i As Integer = 1 To 23
                With gudt項目Data(i)
                    If .mintFlag <> 1 Then Continue For
                    Dim strFrom As String = mtxtFrom(i).Text
                    Dim strTo As String = If(.mintToTxtFlag = 1, mtxtTo(i).Text, strFrom)
                    If i = 16 Then
                        If String.CompareOrdinal(strFrom, strTo) > 0 Then mblnERR_On = True
                    ElseIf .mintNoteFlag = 2 Then
                        If Not IsDate(strFrom) OrElse Not IsDate(strTo) OrElse CDate(strFrom) > CDate(strTo) Then mblnERR_On = True
                    ElseIf Not IsNumeric(strFrom) OrElse Not IsNumeric(strTo) OrElse CDec(strFrom) > CDec(strTo) Then
                        mblnERR_On = True
                    End If
                End With
            Next
        End Sub

        ''' <summary>Hands Fkey(1-24) to the function-key panel.</summary>
        Public Sub subFkey_Function()
            For i As Integer = 1 To 24
                CntFP.mcntFPintF_FUNC(i) = Fkey(i)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
                e.Handled = True
                CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
            If e = 13 Then sub担当者変更()
            sub入力チェック()
            RaiseEvent Frmプリント範囲_Out(e)
        End Sub

        ''' <summary>Shift+F1: the staff number, shown 00000-padded.</summary>
        Private Sub sub担当者変更()
            Dim strTanto As String = InputBox("担当者番号を入力して下さい。", "担当者", Format(glngIni担当者, "00000"))
            If IsNumeric(strTanto) Then
                glngIni担当者 = CLng(strTanto)
                CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                CntHP.mcntHP_Disp()
            End If
        End Sub

        Private Sub sub自由選択(ByVal i As Integer)
            Select Case i
                Case 1 : Sub店舗自由選択()
                Case 6 : gFrm部門選択.sub表示(Me)
                Case 7 : gFrm仕入選択.sub表示(Me)
                Case 8 : gFrmメーカー選択.sub表示(Me)
                Case 19 : Sub季節自由選択()
            End Select
        End Sub

        Public Sub Sub店舗自由選択()
            gFrm店舗選択.sub表示(Me)
        End Sub

        Public Sub Sub季節自由選択()
            gFrm季節選択.sub表示(Me)
        End Sub

    End Class

    ''' <summary>A list of ticks over one master, read from the stand-in database the first time it opens.</summary>
    Public MustInherit Class Frm自由選択
        Inherits Form

        Public mclbList As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
        Private mstrSQL As String
        Private mintCd As New List(Of Integer)

        Protected Sub New(ByVal strTitle As String, ByVal strSQL As String)
            Text = strTitle
            mstrSQL = strSQL
            ClientSize = New Size(320, 360)
            StartPosition = FormStartPosition.CenterParent
            KeyPreview = True
            Dim btnOK As New Button With {.Text = "F12 実行", .Dock = DockStyle.Bottom, .Height = 32, .DialogResult = DialogResult.OK}
            Controls.Add(mclbList)
            Controls.Add(btnOK)
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.F12 Or e.KeyCode = Keys.F1 Then DialogResult = DialogResult.OK
            MyBase.OnKeyDown(e)
        End Sub

        Public Sub sub表示(ByVal frm As mFrmプリント範囲)
            If mintCd.Count = 0 Then
                For Each row As DataRow In fncSQL_Table(frm.mcnnMate, mstrSQL, CInt(frm.gobjCommDB.Xml初期設定.Xml会社)).Rows
                    mintCd.Add(CInt(row(0)))
                    mclbList.Items.Add(Format(CInt(row(0)), "#0") & " " & CStr(row(1)))
                Next
            End If
            ShowDialog(frm)
            Dim blnSEL(mintCd.Count - 1) As Boolean
            For i As Integer = 0 To mintCd.Count - 1
                blnSEL(i) = mclbList.GetItemChecked(i)
            Next
            sub選択設定(mintCd.ToArray, blnSEL)
        End Sub

        Protected MustOverride Sub sub選択設定(ByVal intCd() As Integer, ByVal blnSEL() As Boolean)
    End Class

    Public Structure udtTENPO_SET
        Public blnTSEL As Boolean
        Public intCd As Integer
    End Structure

    Public Structure udtBUMON_SET
        Public blnBSEL As Boolean
        Public intCd As Integer
    End Structure

    Public Structure udtSEL_SET
        Public blnSEL As Boolean
        Public intCd As Integer
    End Structure

    Public Class Frm店舗選択
        Inherits Frm自由選択
        Public mintTenpo_Max As Integer
        Public mudtTENPO_SET(-1) As udtTENPO_SET
        Public Sub New()
            MyBase.New("店舗選択", "SELECT TENPO, NAME FROM TENPO WHERE KAISYA = @p0 ORDER BY TENPO")
        End Sub
        Protected Overrides Sub sub選択設定(ByVal intCd() As Integer, ByVal blnSEL() As Boolean)
            mintTenpo_Max = intCd.Length
            mudtTENPO_SET = fncSET(intCd, blnSEL, Function(c, b) New udtTENPO_SET With {.intCd = c, .blnTSEL = b})
        End Sub
    End Class

    Public Class Frm部門選択
        Inherits Frm自由選択
        Public mintBumon_Max As Integer
        Public mudtBUMON_SET(-1) As udtBUMON_SET
        Public Sub New()
            MyBase.New("部門選択", "SELECT BUMON, NAME FROM BUMON WHERE KAISYA = @p0 ORDER BY BUMON")
        End Sub
        Protected Overrides Sub sub選択設定(ByVal intCd() As Integer, ByVal blnSEL() As Boolean)
            mintBumon_Max = intCd.Length
            mudtBUMON_SET = fncSET(intCd, blnSEL, Function(c, b) New udtBUMON_SET With {.intCd = c, .blnBSEL = b})
        End Sub
    End Class

    Public Class Frm仕入選択
        Inherits Frm自由選択
        Public mintSiire_Max As Integer
        Public mudtSiire_SET(-1) As udtSEL_SET
        Public Sub New()
            MyBase.New("仕入先選択", "SELECT SIIRE, NAME FROM SIIRE WHERE KAISYA = @p0 ORDER BY SIIRE")
        End Sub
        Protected Overrides Sub sub選択設定(ByVal intCd() As Integer, ByVal blnSEL() As Boolean)
            mintSiire_Max = intCd.Length
            mudtSiire_SET = fncSET(intCd, blnSEL, Function(c, b) New udtSEL_SET With {.intCd = c, .blnSEL = b})
        End Sub
    End Class

    Public Class Frmメーカー選択
        Inherits Frm自由選択
        Public mintmaker_Max As Integer
        Public mudtmaker_SET(-1) As udtSEL_SET
        Public Sub New()
            MyBase.New("ブランド選択", "SELECT MAKER, NAME FROM MAKER WHERE KAISYA = @p0 ORDER BY MAKER")
        End Sub
        Protected Overrides Sub sub選択設定(ByVal intCd() As Integer, ByVal blnSEL() As Boolean)
            mintmaker_Max = intCd.Length
            mudtmaker_SET = fncSET(intCd, blnSEL, Function(c, b) New udtSEL_SET With {.intCd = c, .blnSEL = b})
        End Sub
    End Class

    Public Class Frm季節選択
        Inherits Frm自由選択
        Public mintKisetu_Max As Integer
        Public mudtKISETU_SET(-1) As udtSEL_SET
        Public Sub New()
            MyBase.New("シーズン選択", "SELECT SUB, NM FROM SNAME WHERE KAISYA = @p0 AND MAIN = 3 ORDER BY SUB")
        End Sub
        Protected Overrides Sub sub選択設定(ByVal intCd() As Integer, ByVal blnSEL() As Boolean)
            mintKisetu_Max = intCd.Length
            mudtKISETU_SET = fncSET(intCd, blnSEL, Function(c, b) New udtSEL_SET With {.intCd = c, .blnSEL = b})
        End Sub
    End Class

    Public Module mod自由選択
        ''' <summary>One entry a code of the list, with its tick.</summary>
        Friend Function fncSET(Of T)(ByVal intCd() As Integer, ByVal blnSEL() As Boolean, ByVal fnc As Func(Of Integer, Boolean, T)) As T()
            Return intCd.Select(Function(c, i) fnc(c, blnSEL(i))).ToArray
        End Function
    End Module

End Namespace
