' Converts split definition records into the form's shared definition arrays, runs the print-range
' form's start-up and focus handling, and writes the CSV export. Each conversion routine reads
' fixed field positions from a string array into one element of a global structure array. The
' report header element filled here is later read to build the CSV column headings. The CSV export
' sets dialog title, folder, file name and filter on gobjCommDB and calls pfcCSV_Write_Main. When
' its status is 0, the heading lines are written in the fixed order Head → Title → Title_Sub, and
' the body rows follow only if every step succeeds. The steps share state through globals such as
' gHeaderTitle, gstrPGMID, gintRbnFlag1 and gintRbnFlag2.
Partial Public Class mFrmH2242MT
    Inherits Form

#Region "変数定義"

    ''' <summary>
    ''' ラジオボックス定義パラメータ取得処理
    ''' </summary>
    ''' <param name="strData"></param>
    ''' <param name="intI"></param>
    ''' <remarks></remarks>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Fields are read by fixed position and index 0 is not read. Index 1 holds the flag, 2 the
        ' group box name and 3–6 the location and size. Then come eight radio buttons of four
        ' fields each (flag, X, Y, caption), starting at 7; for example, button 3 reads indices
        ' 15–18. The array needs at least 39 elements, and a non-numeric value in any numeric
        ' field makes CInt throw.
        With gudtラジオボックス項目Data(intI)
            .mintFlag = CInt(strData(1)) 'Flag
            .mstrGbxNm = strData(2) 'GroupBox名

            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))

            '***** RadioButton定義 *****
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = Trim(strData(10))

            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = Trim(strData(14))

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = Trim(strData(18))

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = Trim(strData(22))

            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = Trim(strData(26))

            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = Trim(strData(30))

            .mblnchkNm7Flag = CBool(strData(31))
            .mintchkNm7_X = CInt(strData(32))
            .mintchkNm7_Y = CInt(strData(33))
            .mstrchkNm7 = Trim(strData(34))

            .mblnchkNm8Flag = CBool(strData(35))
            .mintchkNm8_X = CInt(strData(36))
            .mintchkNm8_Y = CInt(strData(37))
            .mstrchkNm8 = Trim(strData(38))

            '***** RadioButton 比較 *****
            If CInt(strData(7)) = 2 Then
                ' The ElseIf chain, tested from button 1 to 8, marks only the first button whose
                ' flag field is 2 as checked. For flags 1,2,2 only button 2 is checked. If no flag
                ' is 2, no _Chk field is set here and the element keeps its earlier values.
                .mblnchkNm1_Chk = True
            ElseIf CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            ElseIf CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            ElseIf CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            ElseIf CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            ElseIf CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            ElseIf CInt(strData(31)) = 2 Then
                .mblnchkNm7_Chk = True
            ElseIf CInt(strData(35)) = 2 Then
                .mblnchkNm8_Chk = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' 各項目定義パラメータ取得処理
    ''' </summary>
    ''' <param name="strData"></param>
    ''' <param name="intI"></param>
    ''' <remarks></remarks>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Item record layout: 1 name, 2 usable flag, 3 key flag, 4–5 position, 6 index, 7 tab
        ' stop, 8 home move, 9 tab order, 10–11 note flag and contents, 12 text flag, 13–14
        ' initial range, 15 input digits, 16 next-record copy flag, 17–18 memos. At least 19
        ' fields are needed.
        With gudt項目Data(intI)
            .mstrName = strData(1) '項目名称
            .mintFlag = CInt(strData(2)) '使用可否フラグ
            .mintKey = CInt(strData(3)) 'キー項目flg
            .mintPosX = CInt(strData(4)) 'POS_X
            .mintPosY = CInt(strData(5)) 'POS_Y
            .mintIndex = CInt(strData(6)) 'Index
            .mintTabStop = CInt(strData(7)) ' タブストップ
            .mintHome = CInt(strData(8)) ' ホーム移動
            .mintOrder = CInt(strData(9)) ' TAB順

            '入力域 更新対象フラグ
            .mintNoteFlag = CInt(strData(10))
            .mstrNoteContents = strData(11)
            ' The text flag at index 12 is taken only when the usable flag is 1. Any other usable
            ' flag forces it to 0 whatever the record says.
            If .mintFlag = 1 Then '使用可否フラグ for Text
                .mintToTxtFlag = CInt(strData(12))
            Else
                .mintToTxtFlag = 0
            End If

            ' Modify 2018/03/29 品単
            If intI = 16 Then  ' 品単コード
                ' Element 16 keeps its initial range as strings, so it can hold non-numeric codes.
                ' Only the To value is trimmed. Every other element parses the range with CLng
                ' into the Long fields, which throws on text or empty values.
                .mstrInitFrom = strData(13) '初期値From
                .mstrInitTo = Trim(strData(14)) '初期値To
            Else
                .mlngInitFrom = CLng(strData(13)) '初期値From
                .mlngInitTo = CLng(strData(14)) '初期値To
            End If

            .mintNnsMaxByte = CInt(strData(15)) '入力桁数
            .mintCopyFlag = CInt(strData(16)) '次レコードコピーフラグ

            .mstrMemo1 = strData(17) 'Memo01
            .mstrMemo2 = strData(18) 'Memo02

        End With

    End Sub

    ''' <summary>
    ''' Command項目定義パラメータ取得処理
    ''' </summary>
    ''' <param name="strData"></param>
    ''' <remarks></remarks>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer

        ' The first five fields go to command slots 1–5, one above their field index. Fields past
        ' index 4 are ignored. A shorter array leaves the remaining slots unchanged; for example,
        ' three fields fill only slots 1–3.
        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' 帳票ヘッダー項目定義変換処理
    ''' </summary>
    ''' <param name="strData"></param>
    ''' <remarks></remarks>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        '集計単位毎のヘッダー定義
        With gudt帳票ヘッダー項目Data(intI)
            ' Labels map one-to-one from indices 1–30 into header names 1–30. Index 0 is skipped,
            ' so at least 31 fields are required.
            .mstrHeaderNm1 = strData(1) '単 位
            .mstrHeaderNm2 = strData(2) '売上數量
            .mstrHeaderNm3 = strData(3) '計量売上数量
            .mstrHeaderNm4 = strData(4) '客點數
            .mstrHeaderNm5 = strData(5) '構成比
            .mstrHeaderNm6 = strData(6) '前年対比
            .mstrHeaderNm7 = strData(7) '売上客數
            .mstrHeaderNm8 = strData(8) '客 數
            .mstrHeaderNm9 = strData(9) '構成比
            .mstrHeaderNm10 = strData(10) '前年対比
            .mstrHeaderNm11 = strData(11) '売上金額
            .mstrHeaderNm12 = strData(12) '売上金額
            .mstrHeaderNm13 = strData(13) '客単価
            .mstrHeaderNm14 = strData(14) '点単価
            .mstrHeaderNm15 = strData(15) '構成比
            .mstrHeaderNm16 = strData(16) '値引金額
            .mstrHeaderNm17 = strData(17) '前年対比
            .mstrHeaderNm18 = strData(18) '粗利益
            .mstrHeaderNm19 = strData(19) '粗利額
            .mstrHeaderNm20 = strData(20) '粗利率
            .mstrHeaderNm21 = strData(21) '構成比
            .mstrHeaderNm22 = strData(22) '前年対比
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)

        End With

    End Sub

#End Region

#Region " プリント範囲 表示関連処理 "

    ''' <summary>
    ''' コントロールテキストボックス抹消
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

        Select Case e

        End Select

    End Sub

    ''' <summary>
    ''' プリント範囲 画面表示後処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub gFrmプリント範囲_ShownGo()

        With gFrmプリント範囲
            ' The global heading goes into the first title slot before the header control redraws,
            ' so the assignment has to come first to appear on screen.
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            Call .CntHP.mcntHP_Disp()

            .txt店舗From.Focus()

        End With

    End Sub

    ''' <summary>
    ''' プリント範囲 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub gFrmプリント範囲_Disp_New_Go()
        '共通処理
        With gobj日付管理
            ' Start and end are seeded with the same start date, so both range functions work from
            ' that one day. Their resulting start and end values are then copied into both pairs
            ' of date boxes.
            .mintStartDate = gintSTART_Date
            .mintEndDate = gintSTART_Date

            Call .Fnc日付範囲取得()
            Call .Fnc年月範囲取得()

            ' The "0000/00/00" format inserts slashes into the integer digits; for example,
            ' 12345678 becomes "1234/56/78".
            gFrmプリント範囲.txt年月日From.Text = Format(.mintStart月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２From.Text = Format(.mintStart月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日To.Text = Format(.mintEnd月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２To.Text = Format(.mintEnd月日付, "0000/00/00")
        End With

        With gFrmプリント範囲

            ' With 99999, focus goes to the store From box when item 1 is usable. Otherwise the
            ' first date box gets focus and free store selection runs. Any other store setting
            ' focuses txt日付From directly.
            If gintIni処理店舗 = 99999 Then '基幹店以外の場合
                If .gudt項目Data(1).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else
                    .txt年月日From.Focus()
                    .Sub店舗自由選択()
                End If
            Else
                .txt日付From.Focus()

            End If
        End With
    End Sub

    ''' <summary>
    ''' プリント範囲 コントロールテキスト_Change
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)

        With gFrmプリント範囲
            Select Case e

            End Select
        End With

    End Sub


    ''' <summary>
    ''' プリント範囲 コントロールテキストLost属性処理
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)

        ' Returns quietly when the form object is not set.
        If gFrmプリント範囲 Is Nothing Then Exit Sub

        With gFrmプリント範囲

            If Not .mblnChk_Cancel Then
                Select Case e

                End Select
            End If

            ' The cancel flag is cleared after every call, so one suppression covers only a single
            ' lost-focus event.
            .mblnChk_Cancel = False

        End With
    End Sub

    ''' <summary>
    ''' プリント範囲 ラジオ１ Change処理
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    ''' <summary>
    ''' プリント範囲 ラジオ２ Change処理
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    ''' <summary>
    ''' プリント範囲 ラジオ３ Change処理
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    ''' <summary>
    ''' プリント範囲 チェック１ Change処理
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    ''' <summary>
    ''' プリント範囲 チェック２ Change処理
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    ''' <summary>
    ''' プリント範囲　GotFocus
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)

        ' Remembers the last control code and ignores repeat GotFocus calls with the same code. A
        ' different code must arrive before that code is handled again.
        If mintBakGot_e = e Then Exit Sub
        mintBakGot_e = e

        With gFrmプリント範囲
            Select Case e
                Case 105
                    ' Season free selection is loaded once per form. The flag is set only after
                    ' Sub季節自由選択 returns.
                    If mblnkisetFree_Get = False Then
                        Call .Sub季節自由選択()
                        Me.mblnkisetFree_Get = True
                    End If

            End Select
        End With

    End Sub

#End Region

#Region " ＣＳＶ処理 "

    ''' <summary>
    ''' ＣＳＶ書出処理を行う
    ''' （ＦＮ－７処理）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subＣＳＶ書出処理()

        Dim strCSV_Write_File_Name As String
        Dim intCSV_Write_Status As Integer

        'メモリー上に出力ワークテーブルの作成が済んでいる状態
        With gobjCommDB
            ' Message 26 is shown in the footer before the save flow starts. If the lookup returns
            ' False, the footer is redrawn with the text it already held.
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ' Both full-width and half-width spaces are removed from the heading for the dialog title
        ' and the default file name. For example, heading "A B" with program ID "P1" gives the
        ' file name "AB_P1.csv".
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' When the ini "last" setting is 1, the dialog starts in the folder remembered from the
        ' previous successful export. Otherwise it starts in the configured folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        ' The result comes back in mintCSV_Write_Status. Status 0 proceeds to writing, while 1, 2
        ' and any other value each show a different message (21, 23, 20).
        Call gobjCommDB.pfcCSV_Write_Main()

        strCSV_Write_File_Name = gobjCommDB.mstrCSV_Write_File_Name
        intCSV_Write_Status = gobjCommDB.mintCSV_Write_Status

        Select Case intCSV_Write_Status
            Case 0
                ' Heading lines are written first, and the body rows are attempted only if every
                ' heading line succeeded. The completion message and the remembered folder follow
                ' only when both steps succeed.
                If Me.fncCSV_Write_Head = True Then
                    If Me.fncCSV_Write_Item = True Then
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        ' Saved so that a later export reopens this folder when the "last" setting
                        ' is 1.
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If
            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With

            Case 2
                With gobjCommDB
                    If .FncGET_MSG(23, 23) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select

    End Sub

    ''' <summary>
    ''' ＣＳＶファイル項目名セット処理
    ''' </summary>
    ''' <returns>True: 成 功 ／ False: 失 敗</returns>
    ''' <remarks></remarks>
    Private Function fncCSV_Write_Head() As Boolean

        Dim strPrnName As String

        ' The first output line is the space-stripped heading plus the program ID in parentheses,
        ' ending in CRLF; for example, "AB(P1)". Like the period line, it is passed with False,
        ' whereas the column-heading line is passed with True.
        strPrnName = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strPrnName) = True Then
            If Me.fncCSV_Write_Title() = True Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If
        Else
            ' On a write failure, message 20 is shown in a box and False is returned. This stops
            ' the chain, so the caller skips the body rows.
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly, Nothing)
                End If
            End With
            fncCSV_Write_Head = False
        End If


    End Function

    ''' <summary>
    ''' ＣＳＶファイル見出しセット処理
    ''' </summary>
    ''' <returns>True: 成 功 ／ False: 失 敗</returns>
    ''' <remarks></remarks>
    Private Function fncCSV_Write_Title() As Boolean

        Dim strPrnTitle As String
        strPrnTitle = ""

        ' For gintRbnFlag2 values outside 1–6, strPrnTitle stays empty, and that empty string is
        ' still passed to pfcCSV_Write_Item.
        Select Case gintRbnFlag2
            Case 1 '日次
                strPrnTitle = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(日次)(" & gstrPGMID & ")" & vbCrLf
            Case 2 '週
                strPrnTitle = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(週)(" & gstrPGMID & ")" & vbCrLf
            Case 3 '月次
                strPrnTitle = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(月次)(" & gstrPGMID & ")" & vbCrLf
            Case 4 '四半期
                strPrnTitle = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(4半期)(" & gstrPGMID & ")" & vbCrLf
            Case 5 '年次
                strPrnTitle = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(年次)(" & gstrPGMID & ")" & vbCrLf
            Case 6 '期間
                strPrnTitle = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(期間)(" & gstrPGMID & ")" & vbCrLf
        End Select

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strPrnTitle) = True Then
            If Me.fncCSV_Write_Title_Sub() = True Then
                fncCSV_Write_Title = True
            Else
                fncCSV_Write_Title = False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly, Nothing)
                End If
            End With
            fncCSV_Write_Title = False
        End If


    End Function

    ''' <summary>
    ''' ＣＳＶファイル見出しセット処理 サブルーチン
    ''' </summary>
    ''' <returns>True: 成 功 ／ False: 失 敗</returns>
    ''' <remarks></remarks>
    Private Function fncCSV_Write_Title_Sub() As Boolean

        Dim strPrnTitle As String = ""

        ' Column labels come only from header element 3, so sub帳票ヘッダー項目定義変換処理 must already have
        ' filled that element. Each label is trimmed and emitted twice: once as a code column and
        ' once with 名称 appended as a name column.
        With gudt帳票ヘッダー項目Data(3)

            strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm12) & ","
            strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm12) & "名称,"
            strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm13) & ","
            strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm13) & "名称,"
            strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm14) & ","
            strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm14) & "名称,"

            ' gintRbnFlag1 adds columns for labels 15 and 16: 1 gives 15 only, 2 gives 16 only, 3
            ' gives 15 then 16, and 4 gives 16 then 15. A code column is added only when its type
            ' setting (gintCOLOR_Type for 15, gintSIZE_Type for 16) is 0; the name column is
            ' always added. For example, flag 3 with color type 1 and size type 0 gives
            ' "L15名称,L16,L16名称,". Any other flag value adds nothing.
            Select Case gintRbnFlag1
                Case 1
                    If gintCOLOR_Type = 0 Then
                        strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm15) & ","
                    End If
                    strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm15) & "名称,"
                Case 2
                    If gintSIZE_Type = 0 Then
                        strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm16) & ","
                    End If
                    strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm16) & "名称,"
                Case 3
                    If gintCOLOR_Type = 0 Then
                        strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm15) & ","
                    End If
                    strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm15) & "名称,"
                    If gintSIZE_Type = 0 Then
                        strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm16) & ","
                    End If
                    strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm16) & "名称,"
                Case 4
                    If gintSIZE_Type = 0 Then
                        strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm16) & ","
                    End If
                    strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm16) & "名称,"

                    If gintCOLOR_Type = 0 Then
                        strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm15) & ","
                    End If
                    strPrnTitle = strPrnTitle & Trim(.mstrHeaderNm15) & "名称,"
            End Select

            ' Fixed measure headings follow, grouped by quantity, customers, amount and gross
            ' profit. Every column, including the last, ends with a comma, so the line ends with a
            ' trailing comma.
            strPrnTitle = strPrnTitle & "売上数量＿売上数量,"
            strPrnTitle = strPrnTitle & "売上数量＿客点数,"
            strPrnTitle = strPrnTitle & "売上数量＿構成比,"
            strPrnTitle = strPrnTitle & "売上数量＿前年対比,"

            strPrnTitle = strPrnTitle & "売上客数＿客数,"
            strPrnTitle = strPrnTitle & "売上客数＿構成比,"
            strPrnTitle = strPrnTitle & "売上客数＿前年対比,"

            strPrnTitle = strPrnTitle & "売上金額＿売上金額,"
            strPrnTitle = strPrnTitle & "売上金額＿客単価,"
            strPrnTitle = strPrnTitle & "売上金額＿点単価,"
            strPrnTitle = strPrnTitle & "売上金額＿構成比,"

            strPrnTitle = strPrnTitle & "売上金額＿値引金額,"
            strPrnTitle = strPrnTitle & "売上金額＿前年対比,"

            strPrnTitle = strPrnTitle & "粗利益＿粗利額,"
            strPrnTitle = strPrnTitle & "粗利益＿粗利率,"
            strPrnTitle = strPrnTitle & "粗利益＿構成比,"
            strPrnTitle = strPrnTitle & "粗利益＿前年対比,"

        End With

        ' The full heading line is passed with True. Any failure shows message 20 and returns
        ' False, which also makes fncCSV_Write_Title and fncCSV_Write_Head return False.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strPrnTitle) = True Then
            fncCSV_Write_Title_Sub = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly, Nothing)
                End If
            End With
            fncCSV_Write_Title_Sub = False
        End If


    End Function

#End Region

End Class
