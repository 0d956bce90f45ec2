' Keeps in-memory DataTables for a sales report, runs the report's function-key actions, and
' gathers customer counts through an aggregation form. The setup routines give each table its
' columns, zero or empty defaults and primary key, and they have to run before the insert and
' update routines, which read those columns and add the current gItemData amounts onto them. The
' event handler reads the radio buttons into globals and then dispatches on the key code. For
' preview, print, PDF and CSV it calls the condition check first and then the data fetch, and it
' stops if either returns False. The customer-count routine runs the aggregation form several
' times with different groupings and passes every result row, tagged with its pass number, to
' subdtbDataTable_To_dtbKyaku.
Option Strict Off
Option Explicit On

Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.SectionReportModel

Partial Public Class mFrmH2242MT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds the current gItemData amounts to a row that already exists. intType 1 adds to the
    ''' current-period D_ columns, including the discount, and 2 adds to the prior-year ZD_ columns,
    ''' which have no discount column. Any other value leaves the row unchanged. CDec works here
    ''' because the table's defaults put 0 rather than DBNull in rows made by NewRow. For example,
    ''' D_KOSU 5 plus decKosu 3 becomes 8.
    ''' </summary>
    Private Sub subMain_Update(ByVal intType As Integer, ByVal rowFind As DataRow)
        '***************************************************************************************
        '機能      : 集計データテーブル更新　T2242KI_TEMP
        '
        '返り値    : なし
        '
        '機能説明  : 集計データテーブルへ対し、Updateを行う
        '             
        '
        '備考      :
        '***************************************************************************************


        Select Case intType

            Case 1  '数              量
                rowFind("D_KOSU") = CDec(rowFind("D_KOSU")) + gItemData.decKosu
                rowFind("D_URKEI") = CDec(rowFind("D_URKEI")) + gItemData.decUrkei  '売上
                rowFind("D_NEBIKI") = CDec(rowFind("D_NEBIKI")) + gItemData.decNebiki  '値引
                rowFind("D_SORI") = CDec(rowFind("D_SORI")) + gItemData.decArari  '粗利
            Case 2  '数　量（前年同期）
                rowFind("ZD_KOSU") = CDec(rowFind("ZD_KOSU")) + gItemData.decKosu  '数量
                rowFind("ZD_URKEI") = CDec(rowFind("ZD_URKEI")) + gItemData.decUrkei '売上
                rowFind("ZD_SORI") = CDec(rowFind("ZD_SORI")) + gItemData.decArari '粗利
        End Select

    End Sub

    ''' <summary>
    ''' Starts a new store subtotal row keyed only by TENPO and seeds it with the current item's
    ''' amounts. TENPO is the table's primary key, so Rows.Add throws a ConstraintException if that
    ''' store already has a row. A store that already has a row must be sent to subTenpoTotal_Update
    ''' instead.
    ''' </summary>
    Private Sub subTenpoTotal_Insert()
        '***************************************************************************************
        '機能      : 印刷用店舗小計データテーブル　インサート
        '
        '返り値    : なし
        '
        '機能説明  : 店舗小計データテーブルへ対し、インサートを行う
        '             
        '
        '備考      :
        '***************************************************************************************
        Dim rowFind As DataRow

        rowFind = gdtbTenpo.NewRow
        rowFind("TENPO") = gItemData.intTenpo

        ' The update runs on the detached row before it is added. NewRow has already filled the
        ' defaults, so the sums start from 0. For example, decKosu 2 gives D_KOSU = 0 + 2 = 2.
        subTenpoTotal_Update(rowFind)

        gdtbTenpo.Rows.Add(rowFind)


        Exit Sub

    End Sub

    ''' <summary>
    ''' Adds quantity, sales and gross profit onto a store subtotal row. The row's discount is not
    ''' kept, and D_KYAKU is not touched here.
    ''' </summary>
    Private Sub subTenpoTotal_Update(ByVal rowFind As DataRow)
        '***************************************************************************************
        '機能      : 印刷用店舗小計データテーブル　更新
        '
        '返り値    : なし
        '
        '機能説明  : 店舗小計データテーブルへ対し、Updateを行う
        '             
        '
        '備考      :
        '***************************************************************************************


        rowFind("D_KOSU") = CDec(rowFind("D_KOSU")) + gItemData.decKosu  '数量
        rowFind("D_URKEI") = CDec(rowFind("D_URKEI")) + gItemData.decUrkei  '売上
        rowFind("D_SORI") = CDec(rowFind("D_SORI")) + gItemData.decArari  '粗利


        Exit Sub

    End Sub


    ''' <summary>
    ''' Builds the main print table's schema. Clear empties only the rows, and the columns are added
    ''' afterwards.
    ''' </summary>
    Private Sub subMainDataTable_Set()
        '***************************************************************************************
        '機能      : データテーブル　印刷用　キー設定
        '
        '返り値    : なし
        '
        '機能説明  : データテーブル　印刷用　キー設定
        '           
        '
        '備考      :
        '***************************************************************************************
        Dim column(4) As DataColumn


        gdtbMain.Clear()

        '主キーⅠのセット
        column(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))
        column(1) = gdtbMain.Columns.Add("MAKER", GetType(Integer))
        column(2) = gdtbMain.Columns.Add("HINBAN", GetType(String))
        column(3) = gdtbMain.Columns.Add("SUB1", GetType(String))
        column(4) = gdtbMain.Columns.Add("SUB2", GetType(String))

        ' Primary-key columns refuse null, so these defaults let a row whose key parts are not all
        ' set still be added, as 0 or "" in those parts.
        gdtbMain.Columns("TENPO").DefaultValue = 0
        gdtbMain.Columns("MAKER").DefaultValue = 0
        gdtbMain.Columns("HINBAN").DefaultValue = ""
        gdtbMain.Columns("SUB1").DefaultValue = ""
        gdtbMain.Columns("SUB2").DefaultValue = ""
        '主キーの定義
        gdtbMain.PrimaryKey = column

        gdtbMain.Columns.Add("COLOR", GetType(Integer))
        gdtbMain.Columns("COLOR").DefaultValue = 0

        gdtbMain.Columns.Add("COLORNM", GetType(String))
        gdtbMain.Columns("COLORNM").DefaultValue = ""

        gdtbMain.Columns.Add("SIZE", GetType(Integer))
        gdtbMain.Columns("SIZE").DefaultValue = 0

        gdtbMain.Columns.Add("SIZENM", GetType(String))
        gdtbMain.Columns("SIZENM").DefaultValue = ""

        ' The zero defaults on the amount columns let subMain_Update's CDec additions on a new row
        ' start from 0 instead of failing on DBNull.
        gdtbMain.Columns.Add("D_KOSU", GetType(Decimal))
        gdtbMain.Columns("D_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("D_URKEI", GetType(Decimal))
        gdtbMain.Columns("D_URKEI").DefaultValue = 0

        gdtbMain.Columns.Add("D_NEBIKI", GetType(Decimal))
        gdtbMain.Columns("D_NEBIKI").DefaultValue = 0

        gdtbMain.Columns.Add("D_SORI", GetType(Decimal))
        gdtbMain.Columns("D_SORI").DefaultValue = 0

        gdtbMain.Columns.Add("ZD_KOSU", GetType(Decimal))
        gdtbMain.Columns("ZD_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("ZD_URKEI", GetType(Decimal))
        gdtbMain.Columns("ZD_URKEI").DefaultValue = 0

        gdtbMain.Columns.Add("ZD_SORI", GetType(Decimal))
        gdtbMain.Columns("ZD_SORI").DefaultValue = 0

        ' The Add call returns the new column, so its default is set in the same statement.
        gdtbMain.Columns.Add("NOPRINT", GetType(Boolean)).DefaultValue = False

    End Sub

    ''' <summary>
    ''' Builds the customer-count table, keyed by the same five columns as gdtbMain. It holds a
    ''' current count (D_KYAKU), a prior-year count (ZD_KYAKU) and an integer flag.
    ''' </summary>
    Private Sub subKyakuDataTable_Set()
        '***************************************************************************************
        '機能      : データテーブル　印刷用　キー設定
        '
        '返り値    : なし
        '
        '機能説明  : データテーブル　印刷用　キー設定
        '           
        '
        '備考      :
        '***************************************************************************************
        Dim column(4) As DataColumn


        gdtbkyaku.Clear()

        '主キーⅠのセット
        column(0) = gdtbkyaku.Columns.Add("TENPO", GetType(Integer))
        column(1) = gdtbkyaku.Columns.Add("MAKER", GetType(Integer))
        column(2) = gdtbkyaku.Columns.Add("HINBAN", GetType(String))
        column(3) = gdtbkyaku.Columns.Add("SUB1", GetType(String))
        column(4) = gdtbkyaku.Columns.Add("SUB2", GetType(String))

        gdtbkyaku.Columns("TENPO").DefaultValue = 0
        gdtbkyaku.Columns("MAKER").DefaultValue = 0
        gdtbkyaku.Columns("HINBAN").DefaultValue = ""
        gdtbkyaku.Columns("SUB1").DefaultValue = ""
        gdtbkyaku.Columns("SUB2").DefaultValue = ""
        '主キーの定義
        gdtbkyaku.PrimaryKey = column

        gdtbkyaku.Columns.Add("D_KYAKU", GetType(Decimal))
        gdtbkyaku.Columns("D_KYAKU").DefaultValue = 0

        gdtbkyaku.Columns.Add("ZD_KYAKU", GetType(Decimal))
        gdtbkyaku.Columns("ZD_KYAKU").DefaultValue = 0

        gdtbkyaku.Columns.Add("D_FLAG", GetType(Integer)).DefaultValue = 0
    End Sub

    ''' <summary>
    ''' Builds the store subtotal table with TENPO as its only key, so it holds one row per store.
    ''' The insert and update routines fill quantity, sales and profit, and they do not fill
    ''' D_KYAKU.
    ''' </summary>
    Private Sub subTenpoTotalDataTable_Set()
        '***************************************************************************************
        '機能      : データテーブル　印刷用　キー設定
        '
        '返り値    : なし
        '
        '機能説明  : データテーブル　印刷用　キー設定
        '           
        '
        '備考      :
        '***************************************************************************************
        Dim column(0) As DataColumn

        gdtbTenpo.Clear()

        '主キーⅠのセット
        column(0) = gdtbTenpo.Columns.Add("TENPO", GetType(Integer))

        gdtbTenpo.Columns("TENPO").DefaultValue = 0

        '主キーの定義
        gdtbTenpo.PrimaryKey = column

        gdtbTenpo.Columns.Add("D_KOSU", GetType(Decimal))
        gdtbTenpo.Columns("D_KOSU").DefaultValue = 0

        gdtbTenpo.Columns.Add("D_URKEI", GetType(Decimal))
        gdtbTenpo.Columns("D_URKEI").DefaultValue = 0

        gdtbTenpo.Columns.Add("D_SORI", GetType(Decimal))
        gdtbTenpo.Columns("D_SORI").DefaultValue = 0

        gdtbTenpo.Columns.Add("D_KYAKU", GetType(Decimal))
        gdtbTenpo.Columns("D_KYAKU").DefaultValue = 0


        gdtbTenpo.Columns.Add("PRINT", GetType(Boolean)).DefaultValue = False

    End Sub
    ''' <summary>
    ''' Gives gdtbsname a two-part key, an Integer MAIN and a Long SUB, plus a name column. The
    ''' table is then filled through gobjSname, and the company code is assigned before the fetch is
    ''' called.
    ''' </summary>
    Private Sub subMF_Index_Get_SName()
        Dim column(1) As DataColumn

        '主キーⅠのセット
        column(0) = gdtbsname.Columns.Add("MAIN", GetType(Integer))
        column(1) = gdtbsname.Columns.Add("SUB", GetType(Long))
        '主キーの定義
        gdtbsname.PrimaryKey = column
        gdtbsname.Columns.Add("NM", GetType(String))
        '文字列調整テーブル取得
        With gobjSname
            .mintKaisya = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbsname)
        End With
    End Sub
    ''' <summary>
    ''' Handles a function key from the print-range form. Every event first resets the progress bar
    ''' and clears the message area, and then reads the rbn2 radio group. If none of those buttons
    ''' is checked, gintRbnFlag2 keeps its previous value. The action then depends on e.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        '***************************************************************************************
        '機能      : プリント範囲Formイベント処理
        '
        '返り値    : なし
        '
        '機能説明  : プリント範囲Formより発生したイベントを処理する
        '          : 条件指定、設定の場合は設定Formをロードする
        'ファンクション実行
        '1：hlp 2：clr 3：fin 4：fnc条件　　5：fnc実行1
        '6：fnc実行2　　　　7：fnc実行3 　　8：fnc実行4　9：fnc実行5
        '10：fnc実行6　11：fnc実行7　12：fnc実行8　13：fnc実行9
        '14：fnc実行10　 　　15:fnc実行1１  16:fnc実行1２
        '17: 個別設定()   18：fn
        '***************************************************************************************
        Dim frmFrmRptPrint As New mFrmRptPrint        'プレビュー
        Dim Frm設定 As FrmH2242MT_設定                '設定
        Dim intRetCode As Integer                  'リターンコード

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)                       'プログレスバー再表示（初期化）
            .CntFP.mcntFPstrMsg = ""                      'メッセージエリアクリア
            .CntFP.cntsubFP_Disp(5)

            If gFrmプリント範囲.rbn2_1.Checked = True Then
                gintRbnFlag2 = 1
            ElseIf gFrmプリント範囲.rbn2_2.Checked = True Then
                gintRbnFlag2 = 2
            ElseIf gFrmプリント範囲.rbn2_3.Checked = True Then
                gintRbnFlag2 = 3
            ElseIf gFrmプリント範囲.rbn2_4.Checked = True Then
                gintRbnFlag2 = 4
            ElseIf gFrmプリント範囲.rbn2_5.Checked = True Then
                gintRbnFlag2 = 5
            ElseIf gFrmプリント範囲.rbn2_6.Checked = True Then
                gintRbnFlag2 = 6
            End If
            ' For preview, print and PDF, gintPrintType is set before the report dialog opens, and
            ' it is the only value these paths set differently.
            Select Case e
                Case 17 'F6:申し送り
                    ''''グレー部分に飛ぶ
                    Frm設定 = New FrmH2242MT_設定()
                    Frm設定.ShowDialog()
                    Frm設定 = Nothing
                    ''''新設ここまで

                    .CntFP.cntsubFP_Disp(1)
                Case 1 'F1:終了
                    ' The staff code is copied back from the range form before it closes, and then
                    ' this form closes as well.
                    glngIni担当者 = .glngIni担当者
                    gFrmプリント範囲.Close()
                    Me.Close()

                Case 5 'F15：プレビュー
                    ' The check must run first because it copies the check box and radio
                    ' selections into the globals the data fetch uses.
                    If Not (fnc実行条件チェック()) Then Exit Sub
                    If Not (Fncデータ取得実行()) Then Exit Sub

                    gintPrintType = 1
                    frmFrmRptPrint.ShowDialog()
                    frmFrmRptPrint.Dispose()
                    frmFrmRptPrint = Nothing

                Case 6 'F11：印刷
                    If Not (fnc実行条件チェック()) Then Exit Sub
                    If Not (Fncデータ取得実行()) Then Exit Sub

                    gintPrintType = 2

                    ' 帳票出力
                    With gobjCommDB

                        ' Message 24 is shown and the bar refreshed before the modal dialog opens,
                        ' because the dialog blocks repainting until it closes. Message 25
                        ' replaces it afterwards.
                        If .FncGET_MSG(24, 24) = True Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1  'メッセージエリアセット
                        End If

                    End With
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    gFrmプリント範囲.CntFP.Refresh()

                    frmFrmRptPrint.ShowDialog()
                    frmFrmRptPrint.Dispose()
                    frmFrmRptPrint = Nothing

                    With gobjCommDB
                        If .FncGET_MSG(25, 25) = True Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                ' Writes a PDF. The report dialog opens with type 3 only when subPDFFile_Out
                ' returns 0. On any other code the PDF-writing message stays and no dialog opens.
                Case 7
                    If fnc実行条件チェック() Then
                        If Fncデータ取得実行() Then
                            '->Adobe書込中...のメッセージを表示
                            With gobjCommDB
                                If .FncGET_MSG(28, 28) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1  'メッセージエリアセット
                                End If
                            End With

                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            intRetCode = subPDFFile_Out()
                            '->Adobeの書込が終わり一旦正常終了した場合
                            If intRetCode = 0 Then

                                gintPrintType = 3

                                frmFrmRptPrint.ShowDialog()
                                frmFrmRptPrint.Dispose()
                                frmFrmRptPrint = Nothing

                            End If
                        Else
                            ' If the fetch fails the message area is cleared. If the check fails,
                            ' its own error message is left in place.
                            With gobjCommDB
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With

                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If

                ' Writes a CSV. This path uses the same check and fetch as the others but sets no
                ' gintPrintType and opens no report dialog.
                Case 8
                    ''CSV処理

                    If fnc実行条件チェック() = False Then Exit Sub
                    If Fncデータ取得実行() = False Then Exit Sub

                    subＣＳＶ書出処理()

            End Select

        End With

    End Sub
    ''' <summary>
    ''' Returns False when the range form reports an input error, after showing message 17.
    ''' Otherwise it always returns True and copies the form's selections into globals. gintChkFlag2
    ''' is set to 1 only when chk1_2 is checked and chk1_1 is not, and in every other case it keeps
    ''' its old value. If no rbn1 button is checked, gintRbnFlag1 also keeps its old value.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        '***************************************************************************************
        '機能      : プレビュー/印刷/条件チェック
        '
        '返り値    : True:エラーなし/False：エラーあり
        '
        '機能説明  : ERR=TRUE　：　エラーメッセージセット後終了
        '          : ERR=FALSE　：　条件チェックせず
        '
        '備考      :
        '***************************************************************************************

        fnc実行条件チェック = True

        With gFrmプリント範囲
            If .mblnERR_On = True Then                    'エラーあり
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1          'エラーメッセージセット
                    End If
                End With

                .CntFP.cntsubFP_Disp(5)                   'メッセージエリア再表示
                fnc実行条件チェック = False
            Else
                If (gFrmプリント範囲.chk1_1.Checked) = True Then

                ElseIf gFrmプリント範囲.chk1_2.Checked = True Then
                    gintChkFlag2 = 1
                End If

                If gFrmプリント範囲.rbn1_1.Checked = True Then
                    gintRbnFlag1 = 1
                ElseIf gFrmプリント範囲.rbn1_2.Checked = True Then
                    gintRbnFlag1 = 2
                ElseIf gFrmプリント範囲.rbn1_3.Checked = True Then
                    gintRbnFlag1 = 3
                ElseIf gFrmプリント範囲.rbn1_4.Checked = True Then
                    gintRbnFlag1 = 4


                End If
                ' gintRbnFlag2 was filled from the rbn2 group by the event handler before this
                ' check runs, so both type values come from the current screen.
                gintRbn2_Type = gintRbnFlag2
                gintRbn1_Type = gintRbnFlag1



            End If
        End With
    End Function
    ''' <summary>
    ''' Runs the aggregation form up to five times, each with a coarser or finer grouping, and sends
    ''' every output row to subdtbDataTable_To_dtbKyaku with the pass number 1 to 5. int期間 is passed
    ''' through unchanged. Each pass resets the grouping, clears gudtOutTable_1 and then calls
    ''' ShowDialog, so the table holds only that pass's rows when they are read.
    ''' </summary>
    Private Sub sub客数取得_Main(ByVal int期間 As Integer)
        Dim intForm_Count As Integer
        Dim intRecordCount As Integer

        With gFrm集計明細
            .sub取得_new()
            .sub明細_new()

            ' These two flags are set after sub取得_new and sub明細_new reset the fetch lists, and
            ' they are not touched again, so they stay set for every pass.
            .gPara取得(39).blnGetFlag = True
            .gPara明細(6).blnGetFlag = True

            ' Pass 1 groups by company, maker and model. The grouping is reset first so that group
            ' numbers from an earlier run do not carry over.
            .sub基本Group_new()
            .subGroup_new()

            '全社
            .gPara基本(3).intGroup = 0
            'メーカー
            .gPara基本(gint_基本8Maker).intGroup = 1
            'モデル
            .gPara基本(26).intGroup = 2

            .gudtOutTable_1.Clear()
            .ShowDialog()

            ' The row count is read after the modal dialog returns, which is when this pass's
            ' output is complete. With 0 rows the loop does not run.
            intRecordCount = .gudtOutTable_1.Rows.Count

            For intForm_Count = 0 To intRecordCount - 1
                subdtbDataTable_To_dtbKyaku(int期間, 1, .gudtOutTable_1.Rows(intForm_Count))
            Next

            '同一集計レベルで再計
            .sub基本Group_new()
            ' Pass 2 repeats the reset and groups by company and maker only, without the model
            ' entry that pass 1 set.
            .subGroup_new()

            '全社
            .gPara基本(3).intGroup = 0
            'メーカー
            .gPara基本(gint_基本8Maker).intGroup = 1


            .gudtOutTable_1.Clear()
            .ShowDialog()

            intRecordCount = .gudtOutTable_1.Rows.Count
            For intForm_Count = 0 To intRecordCount - 1
                subdtbDataTable_To_dtbKyaku(int期間, 2, .gudtOutTable_1.Rows(intForm_Count))
            Next
            '----------------------------------------------
            '客数を店　月　メーカーにて取得
            '----------------------------------------------

            .sub基本Group_new()
            ' Pass 3 groups by company alone, which gives one total per remaining key of the
            ' aggregation.
            .subGroup_new()

            '全社
            .gPara基本(3).intGroup = 0
            .gudtOutTable_1.Clear()
            .ShowDialog()

            intRecordCount = .gudtOutTable_1.Rows.Count
            For intForm_Count = 0 To intRecordCount - 1
                subdtbDataTable_To_dtbKyaku(int期間, 3, .gudtOutTable_1.Rows(intForm_Count))
            Next


            ' Pass 4 resets once more, and the Select below then adds one colour or size entry as
            ' group 3 on top of company, maker and model.
            .sub基本Group_new()
            .subGroup_new()

            ' Level 4 adds a fourth group to company, maker and model. Model modes 1 and 3 use 27
            ' or 32, and item modes 2 and 4 use 28 or 33. For colour, gintCS_Type values 1 and 3
            ' pick the same entry, as do 2 and 4; for size, 1 and 2 do, as do 3 and 4. If
            ' gintRbnFlag1 is outside 1 to 4, this pass runs with only the reset grouping.
            Select Case gintRbnFlag1
                Case 1  'モデル
                    '全社
                    .gPara基本(3).intGroup = 0
                    'メーカー
                    .gPara基本(gint_基本8Maker).intGroup = 1
                    'モデル
                    .gPara基本(26).intGroup = 2

                    Select Case gintCS_Type
                        Case 1
                            .gPara基本(27).intGroup = 3

                        Case 2
                            .gPara基本(32).intGroup = 3

                        Case 3
                            .gPara基本(27).intGroup = 3

                        Case 4
                            .gPara基本(32).intGroup = 3

                    End Select

                Case 2  '品番
                    '全社
                    .gPara基本(3).intGroup = 0
                    'メーカー
                    .gPara基本(gint_基本8Maker).intGroup = 1
                    'モデル
                    .gPara基本(26).intGroup = 2

                    Select Case gintCS_Type
                        Case 1
                            .gPara基本(28).intGroup = 3
                        Case 2
                            .gPara基本(28).intGroup = 3

                        Case 3
                            .gPara基本(33).intGroup = 3
                        Case 4
                            .gPara基本(33).intGroup = 3

                    End Select

                Case 3  '分類別モデル
                    '全社
                    .gPara基本(3).intGroup = 0
                    'メーカー
                    .gPara基本(gint_基本8Maker).intGroup = 1
                    'モデル
                    .gPara基本(26).intGroup = 2

                    Select Case gintCS_Type
                        Case 1
                            .gPara基本(27).intGroup = 3

                        Case 2
                            .gPara基本(32).intGroup = 3

                        Case 3
                            .gPara基本(27).intGroup = 3

                        Case 4
                            .gPara基本(32).intGroup = 3

                    End Select


                Case 4  '分類別品番
                    '全社
                    .gPara基本(3).intGroup = 0
                    'メーカー
                    .gPara基本(gint_基本8Maker).intGroup = 1
                    'モデル
                    .gPara基本(26).intGroup = 2

                    Select Case gintCS_Type
                        Case 1
                            .gPara基本(28).intGroup = 3
                        Case 2
                            .gPara基本(28).intGroup = 3

                        Case 3
                            .gPara基本(33).intGroup = 3
                        Case 4
                            .gPara基本(33).intGroup = 3

                    End Select


            End Select
            ' Pass 4 runs even when gintRbnFlag1 matched no case, in which case it has only the
            ' grouping left by the reset.
            .gudtOutTable_1.Clear()
            .ShowDialog()

            intRecordCount = .gudtOutTable_1.Rows.Count
            For intForm_Count = 0 To intRecordCount - 1
                subdtbDataTable_To_dtbKyaku(int期間, 4, .gudtOutTable_1.Rows(intForm_Count))
            Next

            '----------------------------------------------
            'CS別客数を店　月　メーカー　CS・SCにて取得
            '----------------------------------------------


            Select Case gintRbnFlag1

                Case 3  '分類別モデル
                    .sub基本Group_new()
                    .subGroup_new()

                    '全社
                    .gPara基本(3).intGroup = 0
                    'メーカー
                    .gPara基本(gint_基本8Maker).intGroup = 1
                    'モデル
                    .gPara基本(26).intGroup = 2

                    ' Mode 3 puts colour or size as group 3 and the other one as group 4. For
                    ' example, gintCS_Type 3 gives entry 27 then entry 33.
                    Select Case gintCS_Type
                        Case 1
                            .gPara基本(27).intGroup = 3
                            .gPara基本(28).intGroup = 4

                        Case 2
                            .gPara基本(32).intGroup = 3
                            .gPara基本(28).intGroup = 4

                        Case 3
                            .gPara基本(27).intGroup = 3
                            .gPara基本(33).intGroup = 4

                        Case 4
                            .gPara基本(32).intGroup = 3
                            .gPara基本(33).intGroup = 4

                    End Select

                    .gudtOutTable_1.Clear()
                    .ShowDialog()

                    intRecordCount = .gudtOutTable_1.Rows.Count
                    For intForm_Count = 0 To intRecordCount - 1
                        subdtbDataTable_To_dtbKyaku(int期間, 5, .gudtOutTable_1.Rows(intForm_Count))
                    Next

                Case 4  '分類別品番
                    .sub基本Group_new()
                    .subGroup_new()

                    '全社
                    .gPara基本(3).intGroup = 0
                    'メーカー
                    .gPara基本(gint_基本8Maker).intGroup = 1
                    'モデル
                    .gPara基本(26).intGroup = 2

                    ' Mode 4 uses the same pairs of entries as mode 3 but swaps their order. For
                    ' example, gintCS_Type 2 gives entry 28 as group 3 and entry 32 as group 4,
                    ' where mode 3 gives 32 then 28.
                    Select Case gintCS_Type
                        Case 1
                            .gPara基本(28).intGroup = 3
                            .gPara基本(27).intGroup = 4
                        Case 2
                            .gPara基本(28).intGroup = 3
                            .gPara基本(32).intGroup = 4
                        Case 3
                            .gPara基本(33).intGroup = 3
                            .gPara基本(27).intGroup = 4
                        Case 4
                            .gPara基本(33).intGroup = 3
                            .gPara基本(32).intGroup = 4
                    End Select

                    .gudtOutTable_1.Clear()
                    .ShowDialog()

                    intRecordCount = .gudtOutTable_1.Rows.Count
                    For intForm_Count = 0 To intRecordCount - 1
                        subdtbDataTable_To_dtbKyaku(int期間, 5, .gudtOutTable_1.Rows(intForm_Count))
                    Next

            End Select
        End With
    End Sub
End Class
