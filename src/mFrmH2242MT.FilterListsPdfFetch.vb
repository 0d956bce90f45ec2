' Builds the data for a store, maker and item report and writes the PDF save result to the
' print-range screen's status panel. Fncデータ取得実行 reads the screen options through SubRBox_CBox_Set
' and clears the shared tables gdtbMain, gdtbkyaku and gdtbTenpo. It then runs the aggregation
' form gFrm集計明細 twice, first for the current year and then for the same period one year earlier.
' After each run it merges the results and the customer counts into those tables. Finally it sorts
' gdtbMain and, for per-store output, drops stores with no printable rows. The four *_範囲_To_集計
' routines copy the ticked codes from the selection forms into the aggregation form's filter
' arrays, and subPDFFile_Out maps the write status to a panel message.
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Viewer.Win

Partial Public Class mFrmH2242MT
    Inherits System.Windows.Forms.Form

#Region "  Set_範囲_To_集計"
    '---------------------------------------------------------------------
    '  機能      :   部門_範囲_To_集計
    '  返り値    :
    '  機能説明  :   画面の設定を集計明細に設定する。
    '---------------------------------------------------------------------
    '
    '---------------------------------------------------------------------

    Private Sub sub部門_範囲_To_集計()

        Dim int_Max As Integer
        Dim I As Integer
        Dim J As Integer

        ' int_Max is the number of entries on the department selection form. Only entries whose
        ' blnBSEL is True are copied.
        int_Max = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        With gFrm集計明細

            ' J starts at -1, so the first selected entry lands at index 0 and J + 1 is always the
            ' count copied so far.
            J = -1

            ' The where flag on parameter slot 6 is switched on even when nothing is ticked. In
            ' that case the filter array set below stays empty with a count of 0.
            .gPara基本(6).blnWhereFlag = True

            '  部門フリー情報の初期化
            ReDim .mudtBUMON_SET(-1)
            ' Together with the ReDim to -1 above, this empties the code list and count. Codes
            ' from a previous run therefore never carry over.
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True

            ' Example: with 6 entries and entries 0, 2 and 5 ticked, J ends at 2. The array then
            ' holds those three codes in screen order and mintBUMON_Free_MAX is 3.
            For I = 0 To int_Max - 1
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(I).blnBSEL = True Then
                    J = J + 1
                    .mintBUMON_Free_MAX = J + 1
                    ' ReDim Preserve grows the array by one slot per hit and keeps the codes
                    ' already stored.
                    ReDim Preserve .mudtBUMON_SET(J)
                    .mudtBUMON_SET(J) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(I).intCd
                End If
            Next I

        End With

    End Sub

    '---------------------------------------------------------------------
    '  機能      :   仕入先_範囲_To_集計
    '  返り値    :
    '  機能説明  :   画面の設定を集計明細に設定する。
    '---------------------------------------------------------------------
    '
    '---------------------------------------------------------------------

    Private Sub sub仕入先_範囲_To_集計()

        Dim int_Max As Integer
        Dim I As Integer
        Dim J As Integer

        ' Same copy pattern as the department routine. Here the source is the supplier selection
        ' form, the tick field is blnSEL and the where flag is on slot 7.
        int_Max = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max

        With gFrm集計明細

            J = -1

            .gPara基本(7).blnWhereFlag = True

            '  仕入フリー情報の初期化
            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0
            .mblnSiireFree = True

            For I = 0 To int_Max - 1
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(I).blnSEL = True Then
                    J = J + 1
                    .mintSIIRE_Free_MAX = J + 1
                    ReDim Preserve .mudtSIIRE_SET(J)
                    .mudtSIIRE_SET(J) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(I).intCd
                End If
            Next I

        End With

    End Sub



    '---------------------------------------------------------------------
    '  機能      :   メーカー_範囲_To_集計
    '  返り値    :
    '  機能説明  :   画面の設定を集計明細に設定する。
    '---------------------------------------------------------------------
    '
    '---------------------------------------------------------------------

    Private Sub subメーカー_範囲_To_集計()

        Dim int_Max As Integer
        Dim I As Integer
        Dim J As Integer

        ' Same copy pattern for the maker selection form, with the where flag on slot 8.
        int_Max = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrm集計明細

            J = -1

            .gPara基本(8).blnWhereFlag = True

            '  メーカーフリー情報の初期化
            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True

            For I = 0 To int_Max - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(I).blnSEL = True Then
                    J = J + 1
                    .mintMAKER_Free_MAX = J + 1
                    ReDim Preserve .mudtMAKER_SET(J)
                    .mudtMAKER_SET(J) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(I).intCd
                End If
            Next I

        End With

    End Sub


    '---------------------------------------------------------------------
    '  機能      :   季節_範囲_To_集計
    '  返り値    :
    '  機能説明  :   画面の設定を集計明細に設定する。
    '---------------------------------------------------------------------
    '
    '---------------------------------------------------------------------

    Private Sub sub季節_範囲_To_集計()

        Dim int_Max As Integer
        Dim I As Integer
        Dim J As Integer

        ' Same copy pattern for the season selection form, with the where flag on slot 29.
        int_Max = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max

        With gFrm集計明細

            J = -1

            .gPara基本(29).blnWhereFlag = True

            '  季節フリー情報の初期化
            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True

            For I = 0 To int_Max - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(I).blnSEL = True Then


                    ' Count and array size are updated together, so mintKISETU_Free_MAX always
                    ' equals the array length after each hit.
                    J = J + 1
                    .mintKISETU_Free_MAX = J + 1
                    ReDim Preserve .mudtKISETU_SET(J)
                    .mudtKISETU_SET(J) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(I).intCd
                End If
            Next I

        End With

    End Sub
#End Region


#Region "  PDFファイル出力"
    '---------------------------------------------------------------------
    '  機能      :  PDFファイル出力
    '  返り値    :  intERR処理ステータス
    '  機能説明  :  PDFファイル出力処理を実行する
    '---------------------------------------------------------------------
    '  引　数    :  なし
    '---------------------------------------------------------------------

    Private Function subPDFFile_Out() As Integer
        '-- < 出力処理 > --

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        ' Title, folder, default file name, dialog filter and extension check are all set on
        ' gobjCommDB. pfcCSV_Write_Main reads them when it is called below.
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        ' Full-width and half-width spaces are stripped from the header title. For example, a
        ' title "売上 集計" with program ID "H2242" gives the default name "売上集計_H2242.PDF".
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        ' The filter uses the usual file-dialog form of description, pipe, then pattern.
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"


        'CSV出力メソッドの呼び出し
        gobjCommDB.pfcCSV_Write_Main()

        Dim strPDF_File As String
        strPDF_File = gobjCommDB.mstrCSV_Write_File_Name

        ' The write routine reports its outcome in mintCSV_Write_Status. The function returns that
        ' value unchanged to its caller.
        Dim intStatus As Integer = gobjCommDB.mintCSV_Write_Status

        ' Each branch loads a message by ID pair and shows it in panel area 5. If the lookup
        ' returns False, the panel keeps its previous text but is still redrawn.
        Select Case intStatus

            Case 0
                With gobjCommDB
                    ' 保存完了
                    If .FncGET_MSG(29, 29) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 1
                With gobjCommDB
                    ' 保存中止
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)


            ' The error status shows message 22, the same text as the cancel status.
            Case 2
                With gobjCommDB
                    ' 保存エラー
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            ' Any status other than 0, 1 or 2 shows message 20.
            Case Else  'その他
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        End Select

        Return intStatus

    End Function
#End Region


#Region "  データ取得実行"
    '---------------------------------------------------------------------
    '  機能      :   データ取得開始
    '  返り値    :
    '  機能説明  :   データの取得を行う
    '---------------------------------------------------------------------
    '  引数      :   無し
    '  返り値    :   Boolean
    '---------------------------------------------------------------------
    '
    '---------------------------------------------------------------------
    Private Function Fncデータ取得実行() As Boolean

        Dim blnRtn As Boolean = True
        ' The base sort is store, maker, item number. gintRbnFlag1 appends colour and/or size, by
        ' code or by name depending on the *_Type settings. Example: flag 3 with COLOR_Type 0 and
        ' SIZE_Type 1 gives "TENPO , MAKER , HINBAN  , COLOR  , SIZENM ". Any other flag value
        ' keeps the base sort.
        Dim strSort As String = "TENPO , MAKER , HINBAN "
        Dim dtiDate_Day As Date
        Dim dtiDate_Month As Date
        Dim long開始日付 As Long
        Dim long終了日付 As Long
        Dim idx As Integer
        Dim idxMainRow As DataRow
        Dim udtFind_key() As Object
        Dim udtFind_key1() As Object
        Dim udtFindRow_kyaku As DataRow
        Dim udtFindRow_tenpo As DataRow
        Dim dtvTmp As DataView
        Dim dtrvwkData As DataRowView
        Dim dtbTmp As DataTable

        Select Case gintRbnFlag1
            Case 1
                If gintCOLOR_Type = 0 Then
                    strSort &= " , COLOR "
                Else
                    strSort &= " , COLORNM "
                End If
            Case 2
                If gintSIZE_Type = 0 Then
                    strSort &= " , SIZE "
                Else
                    strSort &= " , SIZENM "
                End If
            Case 3
                If gintCOLOR_Type = 0 Then
                    strSort &= " , COLOR "
                Else
                    strSort &= " , COLORNM "
                End If
                If gintSIZE_Type = 0 Then
                    strSort &= " , SIZE "
                Else
                    strSort &= " , SIZENM "
                End If
            ' Case 4 appends the same columns as case 3, but with size before colour.
            Case 4
                If gintSIZE_Type = 0 Then
                    strSort &= " , SIZE "
                Else
                    strSort &= " , SIZENM "
                End If
                If gintCOLOR_Type = 0 Then
                    strSort &= " , COLOR "
                Else
                    strSort &= " , COLORNM "
                End If
        End Select

        ' Both bounds start at 0. If gintRbnFlag2 is outside 1 to 6, the aggregation therefore
        ' receives a 0 to 0 range.
        long開始日付 = 0
        long終了日付 = 0

        With gFrmプリント範囲

            '---------------------------------------------------------------------------------
            '
            '  01. PROGRESSバー　初期化
            '
            '---------------------------------------------------------------------------------

            .CntFP.mcntFPintPbar(0) = 8
            ' Index 0 is the bar maximum of 8 steps and index 1 is the current step. Display mode
            ' 6 redraws the bar, and the step advances through 8 as the work proceeds.
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)

            '---------------------------------------------------------------------------------
            '
            '  02. データ加工（集計前データ設定）
            '
            '---------------------------------------------------------------------------------

            '  処理中メッセージを表示 

            With gobjCommDB
                ' Message 37 is shown in area 5 before the long work starts.
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            ' Refresh forces an immediate redraw, so the message and bar appear before the UI
            ' thread is busy with aggregation.
            .CntFP.Refresh()  '  画面再描き

            gblnItemTenpo = gFrmプリント範囲.chk1_1.Checked
            gblnAllTenpo = gFrmプリント範囲.chk1_2.Checked

            ' This must run before any gblnChk3_Flag1 check below, because that flag is reset and
            ' then reloaded from the screen here.
            SubRBox_CBox_Set()

            ' Both aggregation passes append into these shared tables, so they are emptied first
            ' to keep rows from a previous run out.
            gdtbMain.Clear()
            gdtbkyaku.Clear()
            gdtbTenpo.Clear()

            .CntFP.mcntFPintPbar(1) = 2
            .CntFP.cntsubFP_Disp(6)


            '当年設定
            '２基準日付より範囲日付を求める

            gobj日付管理.mint週開始 = gintIni週開始曜日
            gobj日付管理.mint期首 = gint期首
            gobj日付管理.mint締日 = gint締日

            ' Start and end are both taken from the From date with the slashes removed, so text in
            ' yyyy/MM/dd form becomes the number yyyyMMdd.
            gobj日付管理.mintStartDate = Replace(.txt日付From.Text, "/", "")
            gobj日付管理.mintEndDate = Replace(.txt日付From.Text, "/", "")

            ' Fnc日付範囲取得 and Fnc年月範囲取得 must run before the Select below, which reads the week,
            ' month, quarter and year bounds from gobj日付管理.
            gobj日付管理.Fnc日付範囲取得()

            gobj日付管理.Fnc年月範囲取得()

            '３期間集計から日付範囲を求める
            ' 当年設定


            Select Case gintRbnFlag2
                ' Case 1 uses the single From day. Cases 2 to 5 take the period bounds just
                ' computed, and case 6 uses the From to To range typed on screen.
                Case 1
                    long開始日付 = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
                    long終了日付 = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
                Case 2
                    long開始日付 = gobj日付管理.mintStart週日付
                    long終了日付 = gobj日付管理.mintEnd週日付
                Case 3
                    long開始日付 = gobj日付管理.mintStart月日付
                    long終了日付 = gobj日付管理.mintEnd月日付
                Case 4
                    long開始日付 = gobj日付管理.mintStart４半日付
                    long終了日付 = gobj日付管理.mintEnd４半日付
                Case 5
                    long開始日付 = gobj日付管理.mintStart年日付
                    long終了日付 = gobj日付管理.mintEnd年日付
                Case 6
                    long開始日付 = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
                    long終了日付 = Replace(gFrmプリント範囲.txt日付To.Text, "/", "")
            End Select

            ' The common items are rebuilt before each pass, and then slot 1 receives this pass's
            ' date range.
            sub集計明細_共通項目作成()

            With gFrm集計明細
                .gPara基本(1).lngFrom = long開始日付      '  取引日付-FROM（共通部品）
                .gPara基本(1).lngTo = long終了日付        '  取引日付-To  （共通部品）

                ' ShowDialog runs the aggregation form modally and blocks until it closes. Its
                ' output row count is added to mdecRec_Cnt, which is overwritten later with the
                ' final table size.
                .ShowDialog()
                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

            End With

            '  データを集計用データに設定

            subdtbData_To_dtbMain_Syori(1)

            ' Argument 1 in the merge just above and in sub客数取得_Main marks the current-year pass.
            ' The prior-year pass below passes 2.
            .CntFP.mcntFPintPbar(1) = 3
            .CntFP.cntsubFP_Disp(6)


            sub客数取得_Main(1)

            .CntFP.mcntFPintPbar(1) = 4
            .CntFP.cntsubFP_Disp(6)

            '---------------------------------------------------------------------------------
            '
            '  集計前データ設定
            '
            '---------------------------------------------------------------------------------


            '前年設定
            '２基準日付より範囲日付を求める

            dtiDate_Day = CDate(.txt日付From.Text).AddYears(-1)
            ' The prior-year base dates are the From date shifted back one year. AddYears maps 29
            ' February to 28 February.
            dtiDate_Month = CDate(.txt日付From.Text).AddYears(-1)

            ' Replace on a Date converts it to text in the current culture first. The removed
            ' slashes yield yyyyMMdd only when the short date format is yyyy/MM/dd.
            gobj日付管理.mintStartDate = Replace(dtiDate_Day, "/", "")
            gobj日付管理.mintEndDate = Replace(dtiDate_Month, "/", "")

            gobj日付管理.Fnc日付範囲取得()

            gobj日付管理.Fnc年月範囲取得()

            '３期間集計から日付範囲を求める
            ' 前年設定

            Select Case gintRbnFlag2
                ' For the prior-year single day, the date is read back from gobj日付管理 rather than
                ' from the screen text.
                Case 1
                    long開始日付 = gobj日付管理.mintStartDate
                    long終了日付 = gobj日付管理.mintEndDate
                Case 2
                    long開始日付 = gobj日付管理.mintStart週日付
                    long終了日付 = gobj日付管理.mintEnd週日付
                Case 3
                    long開始日付 = gobj日付管理.mintStart月日付
                    long終了日付 = gobj日付管理.mintEnd月日付
                Case 4
                    long開始日付 = gobj日付管理.mintStart４半日付
                    long終了日付 = gobj日付管理.mintEnd４半日付
                Case 5
                    long開始日付 = gobj日付管理.mintStart年日付
                    long終了日付 = gobj日付管理.mintEnd年日付
                Case 6
                    dtiDate_Day = CDate(.txt日付From.Text).AddYears(-1)
                    dtiDate_Month = CDate(.txt日付To.Text).AddYears(-1)
                    ' Case 6 shifts both the From and To dates back a year. An eight-digit
                    ' yyyyMMdd value fits in an Integer.
                    long開始日付 = CInt(Replace(dtiDate_Day, "/", ""))
                    long終了日付 = CInt(Replace(dtiDate_Month, "/", ""))
            End Select

            sub集計明細_共通項目作成()

            With gFrm集計明細
                .gPara基本(1).lngFrom = long開始日付      '  取引日付-FROM（共通部品）
                .gPara基本(1).lngTo = long終了日付        '  取引日付-To  （共通部品）

                .ShowDialog()
                ' The second dialog run uses the prior-year range, and its results are merged with
                ' argument 2.
                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count
            End With

            '  データを集計用データに設定

            subdtbData_To_dtbMain_Syori(2)

            .CntFP.mcntFPintPbar(1) = 5
            .CntFP.cntsubFP_Disp(6)

            ' The customer counts for the prior year are collected after the prior-year rows have
            ' been merged.
            Call sub客数取得_Main(2)

            .CntFP.mcntFPintPbar(1) = 6
            .CntFP.cntsubFP_Disp(6)

            '---------------------------------------------------------------------------------
            '
            '   01. DataSet Sort
            '
            '---------------------------------------------------------------------------------

            dtvTmp = gdtbMain.DefaultView
            ' Clone copies the columns and primary key without rows. The rows are then imported in
            ' the view's sort order, giving a table that is physically sorted.
            dtbTmp = gdtbMain.Clone

            dtvTmp.Sort = strSort

            For Each dtrvwkData In dtvTmp
                dtbTmp.ImportRow(dtrvwkData.Row)
            Next dtrvwkData

            '---------------------------------------------------------------------------------
            '
            '   02. DataSet KyakuのNoPrint Flag ON
            '
            '---------------------------------------------------------------------------------

            gdtbMain.Clear()
            ' From here on gdtbMain is the sorted copy. All later filtering and the row count work
            ' on it.
            gdtbMain = dtbTmp

            '---------------------------------------------------------------------------------
            '
            '  03.
            '
            '---------------------------------------------------------------------------------

            .CntFP.mcntFPintPbar(1) = 7
            .CntFP.cntsubFP_Disp(6)

            ' The key arrays are sized to five values and one value for the Find calls on
            ' gdtbkyaku and gdtbTenpo. Rows.Find needs a primary key and the key values in
            ' key-column order.
            ReDim udtFind_key(4)
            ReDim udtFind_key1(0)

            If gdtbMain.Rows.Count > 0 Then

                ' Filtering happens only when store totals are off (flag 0) and the per-store
                ' count box is ticked. Otherwise every sorted row is kept.
                If gudt項目Data(0).mintFlag = 0 Then
                    ' 店別合計なしの場合
                    '   チェックあり　文字色を赤色にする
                    '   チェックなし　行データを削除する
                    If gblnChk3_Flag1 = True Then       '店別個数
                        ' First pass: an item row with no customer-count row, or with D_FLAG other
                        ' than 1, gets NOPRINT. A D_FLAG of 1 marks the item's store row PRINT.
                        For idx = 0 To gdtbMain.Rows.Count - 1
                            idxMainRow = gdtbMain.Rows(idx)

                            udtFind_key(0) = CInt(idxMainRow.Item("TENPO"))
                            udtFind_key(1) = CInt(idxMainRow.Item("MAKER"))
                            udtFind_key(2) = CStr(idxMainRow.Item("HINBAN"))
                            udtFind_key(3) = CStr(idxMainRow.Item("SUB1"))
                            udtFind_key(4) = CStr(idxMainRow.Item("SUB2"))

                            udtFind_key1(0) = CInt(idxMainRow.Item("TENPO"))
                            udtFindRow_tenpo = gdtbTenpo.Rows.Find(udtFind_key1)

                            udtFindRow_kyaku = gdtbkyaku.Rows.Find(udtFind_key)

                            If udtFindRow_kyaku Is Nothing Then
                                '   データが無い場合　印刷しない
                                idxMainRow.Item("NOPRINT") = True
                            Else

                                ' Setting PRINT needs a gdtbTenpo row for any store that has a
                                ' customer row with D_FLAG 1.
                                If CInt(udtFindRow_kyaku.Item("D_FLAG")) = 1 Then
                                    '     データが有る場合　印刷する
                                    '     PRINTのフラグもつか
                                    udtFindRow_tenpo.Item("PRINT") = True
                                Else
                                    '     data無し
                                    idxMainRow.Item("NOPRINT") = True
                                End If
                            End If

                        Next idx

                        ' The second pass walks backwards, so removing a row never shifts the
                        ' indexes still to be visited. For example, removing row 3 of 5 leaves
                        ' rows 0 to 2 where they were.
                        For idx = gdtbMain.Rows.Count - 1 To 0 Step -1
                            idxMainRow = gdtbMain.Rows(idx)

                            udtFind_key1(0) = CInt(idxMainRow.Item("TENPO"))
                            udtFindRow_tenpo = gdtbTenpo.Rows.Find(udtFind_key1)

                            '店別テーブルにデータが無い場合 印刷しない
                            If udtFindRow_tenpo Is Nothing Then
                                gdtbMain.Rows.Remove(idxMainRow)
                                '   店別テーブルにデータが存在している場合
                                '   PRINTのフラグをチェック
                            Else
                                ' A whole store is removed when none of its items set PRINT. A
                                ' store with at least one printable item keeps all its rows,
                                ' including those marked NOPRINT.
                                If CBool(udtFindRow_tenpo.Item("PRINT")) = False Then
                                    gdtbMain.Rows.Remove(idxMainRow)
                                End If
                            End If
                        Next idx

                    End If


                End If

            End If

            .CntFP.mcntFPintPbar(1) = 8
            .CntFP.cntsubFP_Disp(6)

            '  画面に処理終了を表示 
            .CntFP.mcntFPstrMsg = ""

            .CntFP.cntsubFP_Disp(5)
            .CntFP.Refresh()  '  画面再描き

            ' The final row count of the filtered table replaces the totals summed after each
            ' dialog.
            mdecRec_Cnt = gdtbMain.Rows.Count()

            ' With no rows, message 15 is shown and focus returns to the store From box, or to the
            ' date From box if the store box is disabled. The bar is reset to 0 and the function
            ' returns False.
            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then
                        MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)
                    End If
                End With
                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If

                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)
                blnRtn = False
            End If

        End With

        ' True means gdtbMain holds sorted, filtered rows ready for output.
        Return blnRtn

    End Function


#End Region


#Region "  RadioBox CheckBox　選択情報　設定"
    '---------------------------------------------------------------------
    '  機能      :  ラジオボックス・チェックボックス選択情報　設定
    '  返り値    :
    '  機能説明  :  画面のラジオボックス・チェックボックスの選択状態を
    '              各フラグに設定する
    '---------------------------------------------------------------------
    '  引数      :
    Private Sub SubRBox_CBox_Set()

        ' Every option is reset first, so a group whose enable flag is not 1 reads as nothing
        ' selected.
        gintRbn1_Type = 0
        gintRbn2_Type = 0
        gintRbn3_Type = 0
        gblnChk1_Flag1 = False
        gblnChk1_Flag2 = False
        gblnChk1_Flag3 = False
        gblnChk1_Flag4 = False
        gblnChk1_Flag5 = False
        gblnChk1_Flag6 = False
        gblnChk1_Flag7 = False
        gblnChk1_Flag8 = False

        gblnChk2_Flag1 = False
        gblnChk2_Flag2 = False
        gblnChk2_Flag3 = False
        gblnChk2_Flag4 = False
        gblnChk2_Flag5 = False
        gblnChk2_Flag6 = False
        gblnChk2_Flag7 = False
        gblnChk2_Flag8 = False

        gblnChk3_Flag1 = False
        gblnChk3_Flag2 = False
        gblnChk3_Flag3 = False
        gblnChk3_Flag4 = False
        gblnChk3_Flag5 = False
        gblnChk3_Flag6 = False
        gblnChk3_Flag7 = False
        gblnChk3_Flag8 = False


        With gFrmプリント範囲

            ' Radio group 1 is read only when its item flag is 1. The first checked button from 1
            ' to 8 sets the type, and the type stays 0 if none is checked.
            If .gudtラジオボックス項目Data(1).mintFlag = 1 Then

                If .rbn1_1.Checked = True Then
                    gintRbn1_Type = 1
                ElseIf .rbn1_2.Checked = True Then
                    gintRbn1_Type = 2
                ElseIf .rbn1_3.Checked = True Then
                    gintRbn1_Type = 3
                ElseIf .rbn1_4.Checked = True Then
                    gintRbn1_Type = 4
                ElseIf .rbn1_5.Checked = True Then
                    gintRbn1_Type = 5
                ElseIf .rbn1_6.Checked = True Then
                    gintRbn1_Type = 6
                ElseIf .rbn1_7.Checked = True Then
                    gintRbn1_Type = 7
                ElseIf .rbn1_8.Checked = True Then
                    gintRbn1_Type = 8
                End If
            End If

            If .gudtラジオボックス項目Data(2).mintFlag = 1 Then

                If .rbn2_1.Checked = True Then
                    gintRbn2_Type = 1
                ElseIf .rbn2_2.Checked = True Then
                    gintRbn2_Type = 2
                ElseIf .rbn2_3.Checked = True Then
                    gintRbn2_Type = 3
                ElseIf .rbn2_4.Checked = True Then
                    gintRbn2_Type = 4
                ElseIf .rbn2_5.Checked = True Then
                    gintRbn2_Type = 5
                ElseIf .rbn2_6.Checked = True Then
                    gintRbn2_Type = 6
                ElseIf .rbn2_7.Checked = True Then
                    gintRbn2_Type = 7
                ElseIf .rbn2_8.Checked = True Then
                    gintRbn2_Type = 8
                End If
            End If

            If .gudtラジオボックス項目Data(3).mintFlag = 1 Then

                If .rbn3_1.Checked = True Then
                    gintRbn3_Type = 1
                ElseIf .rbn3_2.Checked = True Then
                    gintRbn3_Type = 2
                ElseIf .rbn3_3.Checked = True Then
                    gintRbn3_Type = 3
                ElseIf .rbn3_4.Checked = True Then
                    gintRbn3_Type = 4
                ElseIf .rbn3_5.Checked = True Then
                    gintRbn3_Type = 5
                ElseIf .rbn3_6.Checked = True Then
                    gintRbn3_Type = 6
                ElseIf .rbn3_7.Checked = True Then
                    gintRbn3_Type = 7
                ElseIf .rbn3_8.Checked = True Then
                    gintRbn3_Type = 8
                End If
            End If

            ' The check boxes are independent. Each ticked box sets only its own flag, and any
            ' combination is possible.
            If .gudtチェックボックス項目Data(1).mintFlag = 1 Then

                If .chk1_1.Checked = True Then
                    gblnChk1_Flag1 = True
                End If
                If .chk1_2.Checked = True Then
                    gblnChk1_Flag2 = True
                End If
                If .chk1_3.Checked = True Then
                    gblnChk1_Flag3 = True
                End If
                If .chk1_4.Checked = True Then
                    gblnChk1_Flag4 = True
                End If
                If .chk1_5.Checked = True Then
                    gblnChk1_Flag5 = True
                End If
                If .chk1_6.Checked = True Then
                    gblnChk1_Flag6 = True
                End If
                If .chk1_7.Checked = True Then
                    gblnChk1_Flag7 = True
                End If
                If .chk1_8.Checked = True Then
                    gblnChk1_Flag8 = True
                End If

            End If

            If .gudtチェックボックス項目Data(2).mintFlag = 1 Then

                If .chk2_1.Checked = True Then
                    gblnChk2_Flag1 = True
                End If
                If .chk2_2.Checked = True Then
                    gblnChk2_Flag2 = True
                End If
                If .chk2_3.Checked = True Then
                    gblnChk2_Flag3 = True
                End If
                If .chk2_4.Checked = True Then
                    gblnChk2_Flag4 = True
                End If
                If .chk2_5.Checked = True Then
                    gblnChk2_Flag5 = True
                End If
                If .chk2_6.Checked = True Then
                    gblnChk2_Flag6 = True
                End If
                If .chk2_7.Checked = True Then
                    gblnChk2_Flag7 = True
                End If
                If .chk2_8.Checked = True Then
                    gblnChk2_Flag8 = True
                End If

            End If

            ' Group 3 is enabled the same way. Its first flag is the per-store count switch used
            ' by the row filtering in Fncデータ取得実行.
            If .gudtチェックボックス項目Data(3).mintFlag = 1 Then

                If .chk3_1.Checked = True Then
                    gblnChk3_Flag1 = True
                End If
                If .chk3_2.Checked = True Then
                    gblnChk3_Flag2 = True
                End If
                If .chk3_3.Checked = True Then
                    gblnChk3_Flag3 = True
                End If
                If .chk3_4.Checked = True Then
                    gblnChk3_Flag4 = True
                End If
                If .chk3_5.Checked = True Then
                    gblnChk3_Flag5 = True
                End If
                If .chk3_6.Checked = True Then
                    gblnChk3_Flag6 = True
                End If
                If .chk3_7.Checked = True Then
                    gblnChk3_Flag7 = True
                End If
                If .chk3_8.Checked = True Then
                    gblnChk3_Flag8 = True
                End If
            End If
        End With

    End Sub
#End Region
End Class
