' Builds the search settings held in gFrm集計明細 for a detail aggregation. It first resets them with
' subPara_new and fixes the data source and quantity mode. It then assigns grouping levels (store,
' maker, item code, then two more chosen by gintCS_Type), switches on the stock value and detail
' columns to fetch, and stores a hint string. Next it walks gudt項目Data, and for each enabled item
' it reads the From/To boxes on gFrmプリント範囲 to decide whether a range condition goes into gPara基本.
' For store, department, supplier, maker and season entries, flags 10 and 11 call a selection
' routine instead of reading the boxes; for stores that routine is sub店舗_範囲_To_集計, which copies
' the store codes ticked on gFrm店舗選択 into gFrm集計明細.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf

Partial Public Class mFrmH2242MT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs gFrmプリント範囲 and its text boxes to be filled before it runs, because nearly every branch
    ''' reads them. An entry whose mintFlag test fails, or whose boxes cover the full range, keeps
    ''' whatever state subPara_new gave it.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()

        With gFrm集計明細

            ' The reset has to come before every other assignment. The skipped and full-range
            ' branches below set nothing, so they depend on the state it leaves.
            .subPara_new()
            '初期化
            .gintDataTableNo = 1        'データをtbl売上欄外すべてから取得

            .gintBaraType = 0           '数量は１（バラ）入数換算

            .gblnFrmDisp = True

            .gintTanaDate = 0           '棚卸作成で使用

            '検索条件作成
            '前のデータを引き継ぐ
            .gPara基本(1).blnWhereFlag = True

            '店舗・・固定で指定する場合、処理店舗以外品番のみでソートする場合に指定
            .gPara基本(3).intGroup = 0

            '仕入先 gint_基本8Maker
            .gPara基本(gint_基本8Maker).intGroup = 1

            '品番
            .gPara基本(26).intGroup = 2

            ' Levels 3 and 4 depend on gintCS_Type: 1 gives entries 27 and 28, 2 gives 32 and 28,
            ' 3 gives 27 and 33, and 4 gives 32 and 33. Any other value leaves only levels 0 to 2
            ' assigned.
            Select Case gintCS_Type
                Case 1
                    'カラー
                    .gPara基本(27).intGroup = 3

                    'サイズ
                    .gPara基本(28).intGroup = 4
                Case 2
                    '英字
                    .gPara基本(32).intGroup = 3

                    'サイズ
                    .gPara基本(28).intGroup = 4
                Case 3
                    'カラー
                    .gPara基本(27).intGroup = 3

                    '数字
                    .gPara基本(33).intGroup = 4
                Case 4
                    '英字
                    .gPara基本(32).intGroup = 3

                    '数字
                    .gPara基本(33).intGroup = 4

            End Select

            '在庫
            .gPara取得(51).blnGetFlag = True

            '基本項目の明細出力
            '品番
            .gPara明細(1).blnGetFlag = True

            'カラー
            .gPara明細(4).blnGetFlag = True

            'サイズ
            .gPara明細(7).blnGetFlag = True

            .gPara明細(11).blnGetFlag = True

            'ヒントを設定
            '販売
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

            ' Any nonzero mintFlag enables the store condition. Where the stores come from then
            ' depends on whether gintIni処理店舗 equals 99999.
            If gudt項目Data(1).mintFlag <> 0 Then

                ' At 99999 the stores come from the print range screen. Any other value pins the
                ' condition to that single store and does not read the screen.
                If gintIni処理店舗 = 99999 Then

                    ' Flags 10 and 11 use the ticked store list instead of a From/To range, so the
                    ' store text boxes are not read in that case.
                    If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                        '印刷プリント範囲に設定された店舗を取得

                        sub店舗_範囲_To_集計()

                    Else

                        ' From 0 with To at or above 99999 counts as the full range, and only here
                        ' is the condition switched off explicitly. CLng throws if either box is
                        ' blank or not numeric.
                        If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then

                            '処理区分全店以外の場合

                            .gPara基本(3).blnWhereFlag = False

                        Else

                            .gPara基本(3).blnWhereFlag = True

                            ' The text is converted implicitly to the numeric bounds. For example,
                            ' boxes holding 100 and 250 give lngFrom 100 and lngTo 250.
                            .gPara基本(3).lngFrom = gFrmプリント範囲.txt店舗From.Text

                            .gPara基本(3).lngTo = gFrmプリント範囲.txt店舗To.Text

                        End If

                    End If

                Else

                    ' For example, gintIni処理店舗 = 12 gives lngFrom 12 and lngTo 12, whatever the
                    ' screen holds.
                    .gPara基本(3).blnWhereFlag = True

                    .gPara基本(3).lngFrom = gintIni処理店舗

                    .gPara基本(3).lngTo = gintIni処理店舗

                End If

            End If

            ' Large classification follows the shared pattern. From 0 with To at or above 9999
            ' means no limit, and gPara基本(4) is then left untouched.
            If gudt項目Data(4).mintFlag = 1 Then
                '印刷プリント範囲に設定された大分類を取得

                If CLng(gFrmプリント範囲.txt大分類From.Text) = 0 And CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then

                    '処理区分全店以外の場合

                Else

                    .gPara基本(4).blnWhereFlag = True

                    ' mintToTxtFlag 1 uses both boxes as a range. Any other value uses the From
                    ' box for both bounds, which gives a single-value match: From 3 and To 8
                    ' become 3..3. Every block below repeats this choice.
                    If gudt項目Data(4).mintToTxtFlag = 1 Then

                        .gPara基本(4).lngFrom = gFrmプリント範囲.txt大分類From.Text

                        .gPara基本(4).lngTo = gFrmプリント範囲.txt大分類To.Text

                    Else

                        .gPara基本(4).lngFrom = gFrmプリント範囲.txt大分類From.Text

                        .gPara基本(4).lngTo = gFrmプリント範囲.txt大分類From.Text

                    End If

                End If

            End If

            ' The full-range cut-off differs by entry: 9999 here and for department, class, report
            ' and register; 999999 for supplier; 999999999 for maker; 9999999999999 for product,
            ' staff and customer; 999 for colour, size and season.
            If gudt項目Data(5).mintFlag = 1 Then

                '印刷プリント範囲に設定された分類を取得

                If CLng(gFrmプリント範囲.txt分類From.Text) = 0 And CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then

                    '処理区分全店以外の場合

                Else

                    .gPara基本(5).blnWhereFlag = True

                    If gudt項目Data(5).mintToTxtFlag = 1 Then

                        .gPara基本(5).lngFrom = gFrmプリント範囲.txt分類From.Text

                        .gPara基本(5).lngTo = gFrmプリント範囲.txt分類To.Text

                    Else

                        .gPara基本(5).lngFrom = gFrmプリント範囲.txt分類From.Text

                        .gPara基本(5).lngTo = gFrmプリント範囲.txt分類From.Text

                    End If

                End If

            End If

            ' Department, supplier, maker and season follow the store's rule for flags 10 and 11:
            ' they hand over to a selection routine and never read the From/To boxes.
            If gudt項目Data(6).mintFlag <> 0 Then

                If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then

                    'プリント範囲に設定された部門を取得

                    sub部門_範囲_To_集計()

                Else

                    If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then

                        '処理区分全店以外の場合

                    Else

                        .gPara基本(6).blnWhereFlag = True

                        If gudt項目Data(6).mintToTxtFlag = 1 Then

                            .gPara基本(6).lngFrom = gFrmプリント範囲.txt部門From.Text

                            .gPara基本(6).lngTo = gFrmプリント範囲.txt部門To.Text

                        Else
                            .gPara基本(6).lngFrom = gFrmプリント範囲.txt部門From.Text

                            .gPara基本(6).lngTo = gFrmプリント範囲.txt部門From.Text

                        End If

                    End If

                End If

            End If

            ' The supplier range is written to gPara基本(7).
            If gudt項目Data(7).mintFlag <> 0 Then

                If gudt項目Data(7).mintFlag = 10 Or gudt項目Data(7).mintFlag = 11 Then

                    sub仕入先_範囲_To_集計()

                Else

                    If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then

                        '処理区分全店以外の場合

                    Else

                        .gPara基本(7).blnWhereFlag = True

                        If gudt項目Data(7).mintToTxtFlag = 1 Then

                            .gPara基本(7).lngFrom = gFrmプリント範囲.txt仕入先From.Text

                            .gPara基本(7).lngTo = gFrmプリント範囲.txt仕入先To.Text

                        Else

                            .gPara基本(7).lngFrom = gFrmプリント範囲.txt仕入先From.Text

                            .gPara基本(7).lngTo = gFrmプリント範囲.txt仕入先From.Text

                        End If
                    End If
                End If
            End If

            ' The grouping level above uses the variable gint_基本8Maker as its index, while this
            ' filter writes index 8 directly.
            If gudt項目Data(8).mintFlag <> 0 Then

                If gudt項目Data(8).mintFlag = 10 Or gudt項目Data(8).mintFlag = 11 Then

                    subメーカー_範囲_To_集計()

                Else

                    If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then

                        '処理区分全店以外の場合

                    Else

                        .gPara基本(8).blnWhereFlag = True

                        If gudt項目Data(8).mintToTxtFlag = 1 Then

                            .gPara基本(8).lngFrom = gFrmプリント範囲.txtメーカーFrom.Text

                            .gPara基本(8).lngTo = gFrmプリント範囲.txtメーカーTo.Text

                        Else

                            .gPara基本(8).lngFrom = gFrmプリント範囲.txtメーカーFrom.Text

                            .gPara基本(8).lngTo = gFrmプリント範囲.txtメーカーFrom.Text

                        End If

                    End If

                End If

            End If

            ' From here on, the gudt項目Data index and the gPara基本 index differ. Item 12 writes
            ' entry 9, 9 writes 10, 11 writes 11, 10 writes 12, 13 writes 19, 14 writes 13, 15
            ' writes 20, and 16 to 19 write 26 to 29. Keep each pair together when editing.
            If gudt項目Data(12).mintFlag = 1 Then

                If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then

                    '処理区分全店以外の場合

                Else

                    .gPara基本(9).blnWhereFlag = True

                    If gudt項目Data(12).mintToTxtFlag = 1 Then

                        .gPara基本(9).lngFrom = gFrmプリント範囲.txtクラスFrom.Text

                        .gPara基本(9).lngTo = gFrmプリント範囲.txtクラスTo.Text

                    Else

                        .gPara基本(9).lngFrom = gFrmプリント範囲.txtクラスFrom.Text

                        .gPara基本(9).lngTo = gFrmプリント範囲.txtクラスFrom.Text

                    End If

                End If

            End If

            ' The product entry is enabled by any nonzero mintFlag, while its neighbours need
            ' exactly 1. A flag of 10 or 11 here still reads the boxes.
            If gudt項目Data(9).mintFlag <> 0 Then

                If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then

                    '処理区分全店以外の場合

                Else

                    .gPara基本(10).blnWhereFlag = True

                    If gudt項目Data(9).mintToTxtFlag = 1 Then

                        .gPara基本(10).lngFrom = gFrmプリント範囲.txt商品From.Text

                        .gPara基本(10).lngTo = gFrmプリント範囲.txt商品To.Text

                    Else

                        .gPara基本(10).lngFrom = gFrmプリント範囲.txt商品From.Text

                        .gPara基本(10).lngTo = gFrmプリント範囲.txt商品From.Text

                    End If

                End If

            End If

            If gudt項目Data(11).mintFlag = 1 Then

                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then

                    '処理区分全店以外の場合

                Else

                    .gPara基本(11).blnWhereFlag = True

                    If gudt項目Data(11).mintToTxtFlag = 1 Then

                        .gPara基本(11).lngFrom = gFrmプリント範囲.txt担当者From.Text

                        .gPara基本(11).lngTo = gFrmプリント範囲.txt担当者To.Text

                    Else

                        .gPara基本(11).lngFrom = gFrmプリント範囲.txt担当者From.Text

                        .gPara基本(11).lngTo = gFrmプリント範囲.txt担当者From.Text

                    End If

                End If

            End If

            If gudt項目Data(10).mintFlag = 1 Then

                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then

                    '処理区分全店以外の場合

                Else

                    .gPara基本(12).blnWhereFlag = True

                    If gudt項目Data(10).mintToTxtFlag = 1 Then

                        .gPara基本(12).lngFrom = gFrmプリント範囲.txt得意先From.Text

                        .gPara基本(12).lngTo = gFrmプリント範囲.txt得意先To.Text

                    Else

                        .gPara基本(12).lngFrom = gFrmプリント範囲.txt得意先From.Text

                        .gPara基本(12).lngTo = gFrmプリント範囲.txt得意先From.Text

                    End If
                End If

            End If

            If gudt項目Data(13).mintFlag = 1 Then

                ' Here the To box must equal 999999999 exactly to count as the full range. A
                ' larger To value sets the condition.
                If CLng(gFrmプリント範囲.txt委託From.Text) = 0 And CLng(gFrmプリント範囲.txt委託To.Text) = 999999999 Then

                    '処理区分全店以外の場合

                Else

                    .gPara基本(19).blnWhereFlag = True

                    If gudt項目Data(13).mintToTxtFlag = 1 Then

                        .gPara基本(19).lngFrom = gFrmプリント範囲.txt委託From.Text

                        .gPara基本(19).lngTo = gFrmプリント範囲.txt委託To.Text

                    Else

                        .gPara基本(19).lngFrom = gFrmプリント範囲.txt委託From.Text

                        .gPara基本(19).lngTo = gFrmプリント範囲.txt委託From.Text

                    End If

                End If

            End If

            If gudt項目Data(14).mintFlag = 1 Then

                If CLng(gFrmプリント範囲.txtレポートFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレポートTo.Text) >= 9999 Then

                    '処理区分全店以外の場合

                Else

                    .gPara基本(13).blnWhereFlag = True

                    If gudt項目Data(14).mintToTxtFlag = 1 Then

                        .gPara基本(13).lngFrom = gFrmプリント範囲.txtレポートFrom.Text

                        .gPara基本(13).lngTo = gFrmプリント範囲.txtレポートTo.Text

                    Else

                        .gPara基本(13).lngFrom = gFrmプリント範囲.txtレポートFrom.Text

                        .gPara基本(13).lngTo = gFrmプリント範囲.txtレポートFrom.Text

                    End If

                End If

            End If

            If gudt項目Data(15).mintFlag = 1 Then

                If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then

                    '処理区分全店以外の場合

                Else

                    .gPara基本(20).blnWhereFlag = True

                    If gudt項目Data(15).mintToTxtFlag = 1 Then

                        .gPara基本(20).lngFrom = gFrmプリント範囲.txtレジFrom.Text

                        .gPara基本(20).lngTo = gFrmプリント範囲.txtレジTo.Text

                    Else

                        .gPara基本(20).lngFrom = gFrmプリント範囲.txtレジFrom.Text

                        .gPara基本(20).lngTo = gFrmプリント範囲.txtレジFrom.Text

                    End If

                End If

            End If

            If gudt項目Data(16).mintFlag = 1 Then

                ' Item codes are text, so this test compares strings. A From that is blank after
                ' trimming, together with a To that sorts at or above fifteen z characters, counts
                ' as no limit.
                If Trim(gFrmプリント範囲.txt品番From.Text) = "" And gFrmプリント範囲.txt品番to.Text >= "zzzzzzzzzzzzzzz" Then

                    '処理区分全店以外の場合

                Else

                    ' The flag goes on gPara基本(26), the same entry used as grouping level 2. The
                    ' bounds go to gstrHINBANFrom and gstrHINBANTo as strings, not to
                    ' lngFrom/lngTo, and the From text is stored untrimmed.
                    .gPara基本(26).blnWhereFlag = True

                    If gudt項目Data(16).mintToTxtFlag = 1 Then

                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番to.Text

                    Else

                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text

                        .gstrHINBANTo = gFrmプリント範囲.txt品番From.Text

                    End If

                End If

            End If

            ' Colour bounds go into gPara基本(27), which is also a grouping level when gintCS_Type
            ' is 1 or 3.
            If gudt項目Data(17).mintFlag = 1 Then

                'プリント範囲に設定されたカラーを取得

                If CLng(gFrmプリント範囲.txtカラーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtカラーTo.Text) >= 999 Then

                    '処理区分全店以外の場合

                Else

                    .gPara基本(27).blnWhereFlag = True

                    If gudt項目Data(17).mintToTxtFlag = 1 Then

                        .gPara基本(27).lngFrom = gFrmプリント範囲.txtカラーFrom.Text

                        .gPara基本(27).lngTo = gFrmプリント範囲.txtカラーTo.Text

                    Else

                        .gPara基本(27).lngFrom = gFrmプリント範囲.txtカラーFrom.Text

                        .gPara基本(27).lngTo = gFrmプリント範囲.txtカラーFrom.Text

                    End If

                End If

            End If

            ' Size bounds go into gPara基本(28), which is also a grouping level when gintCS_Type is
            ' 1 or 2.
            If gudt項目Data(18).mintFlag = 1 Then

                'プリント範囲に設定されたサイズを取得

                If CLng(gFrmプリント範囲.txtサイズFrom.Text) = 0 And CLng(gFrmプリント範囲.txtサイズTo.Text) >= 999 Then

                    '処理区分全店以外の場合

                Else

                    .gPara基本(28).blnWhereFlag = True

                    If gudt項目Data(18).mintToTxtFlag = 1 Then

                        .gPara基本(28).lngFrom = gFrmプリント範囲.txtサイズFrom.Text

                        .gPara基本(28).lngTo = gFrmプリント範囲.txtサイズTo.Text

                    Else

                        .gPara基本(28).lngFrom = gFrmプリント範囲.txtサイズFrom.Text

                        .gPara基本(28).lngTo = gFrmプリント範囲.txtサイズFrom.Text

                    End If

                End If

            End If

            ' Season combines the flag 10/11 handover with the usual range test, writing to
            ' gPara基本(29).
            If gudt項目Data(19).mintFlag <> 0 Then

                If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then

                    sub季節_範囲_To_集計()

                Else

                    If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then

                        '処理区分全店以外の場合

                    Else

                        .gPara基本(29).blnWhereFlag = True

                        If gudt項目Data(19).mintToTxtFlag = 1 Then

                            .gPara基本(29).lngFrom = gFrmプリント範囲.txt季節From.Text

                            .gPara基本(29).lngTo = gFrmプリント範囲.txt季節To.Text

                        Else

                            .gPara基本(29).lngFrom = gFrmプリント範囲.txt季節From.Text

                            .gPara基本(29).lngTo = gFrmプリント範囲.txt季節From.Text

                        End If

                    End If

                End If

            End If

        End With

    End Sub

    ''' <summary>
    ''' Rebuilds gFrm集計明細.mudtTENPO_SET as the codes of the stores ticked on gFrm店舗選択, in their
    ''' order there, and sets mintTENPO_Free_MAX to how many there are.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()

        Dim intLOOP As Integer

        Dim intMax As Integer

        ' intWORK holds the last filled index, so it starts at -1 and the count is always intWORK
        ' + 1.
        Dim intWORK As Integer = -1

        intMax = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrm集計明細

            ' The store condition is switched on even when nothing is ticked; in that case the
            ' list ends empty with a count of 0.
            .gPara基本(3).blnWhereFlag = True

            '初期化
            ReDim .mudtTENPO_SET(-1)

            ' Together with the ReDim to upper bound -1, which leaves a zero-length array, this
            ' clears any list from an earlier run.
            .mintTENPO_Free_MAX = 0

            .mblnTenpoFree = True

            ' Only the first mintTenpo_Max entries of the selection array are scanned. Example:
            ' with five entries and ticks on 0, 2 and 4, the result holds their three intCd values
            ' at indexes 0 to 2, and mintTENPO_Free_MAX is 3.
            For intLOOP = 0 To intMax - 1
                '配列に店拡入力情報を設定

                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intLOOP).blnTSEL = True Then
                    '選択されていたらエリア再設定
                    intWORK = intWORK + 1

                    ' The count is updated on every hit, so it is already correct whenever the
                    ' loop finishes.
                    .mintTENPO_Free_MAX = intWORK + 1

                    '配列の再設定
                    ReDim Preserve .mudtTENPO_SET(intWORK)

                    ' The ReDim Preserve above grows the array by one for each ticked store and
                    ' keeps the earlier codes, so each intCd lands in the new last slot.
                    .mudtTENPO_SET(intWORK) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intLOOP).intCd

                End If

            Next

        End With

    End Sub

End Class
