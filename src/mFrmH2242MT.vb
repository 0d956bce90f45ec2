' Runs a report program as a tiny form that never shows its own content. Load starts the common
' module, opens or reuses the database connection, and gives that connection to the shared lookup
' and dialog objects. It also copies the XML settings into globals, derives the colour/size mode,
' and reads the screen definition and system record. Shown checks that the search item needed for
' the current mode is defined, then sets up the print-range dialog and shows it modally. When the
' form closes, FormClosed writes settings back, closes the connection if this form opened it, and
' ends the application.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text
Imports NnsTextBox.NnsTextBox

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mFrmH2242MT
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Set to True in Load only when Load opened the connection itself; when an already-open
    ''' mcnnMate was reused it stays False, so FormClosed leaves that connection open.
    ''' </summary>
    Private mblnDBOpen As Boolean             'DBをクローズするか

    'メニュー処理用
    Private mstrXml画面定義_File As String         'Xml画面定義ファイル名
    ''' <summary>
    ''' When its Xmlプリンター value is not blank, the Shown handler puts it in header slot 11 of the
    ''' print-range dialog.
    ''' </summary>
    Public mXml画面定義 As XmlData
    Private mdecRec_Cnt As Decimal                                          '初期呼び出しカウント
    Private mdecRec_Cnt_M As Decimal                                        '-------
    Private mdecRec_Cnt_T As Decimal                                        '-------

    Private mTxtBox As NnsTextBox.NnsTextBox

    Private mintTag As Integer
    ''' <summary>
    ''' Filled in Load from Command(), the raw argument text after the program name.
    ''' </summary>
    Private mstrCommand As String

    Dim mintBakGot_e As Integer
    '2014/03/14 障害№199 add -------------------------------------- start

    Private mRow As DataRow
    Private mstrData As String
    '2014/03/14 障害№199 add -------------------------------------- end


    '------------------------------------------------------------------------------------------------
    ' ＰＧ起動
    '------------------------------------------------------------------------------------------------
    Public Shared Sub Main()
        ' This form is tiny and stays enabled (Mono does not close a disabled form). Its Shown
        ' handler does the work and then closes it, which ends the program.
        Application.Run(New mFrmH2242MT)

    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only the designer's component container is released here; the database connection is
        ' handled in FormClosed instead.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'mFrmH2242MT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(104, 19)
        Me.ControlBox = False
        Me.ForeColor = System.Drawing.Color.White
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "mFrmH2242MT"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.TransparencyKey = System.Drawing.Color.White
        Me.ResumeLayout(False)

    End Sub

    '------------------------------------------------------------------------------------------------
    ' ＰＧ終了処理
    '------------------------------------------------------------------------------------------------
    Private Sub mFrmH2242MT_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Formats the operator number to five digits, so 42 becomes "00042". The level uses one
        ' digit. These values and the last CSV write path are assigned before psb共通終了 runs.
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        '共通処理モジュール終了処理
        gobjCommDB.psb共通終了()
        'ＤＢクローズ
        If mblnDBOpen = True Then
            ' gobjCommDB is still referenced here, so the connection is closed before the globals
            ' below are cleared.
            gobjCommDB.mcnnMate.Close()
        End If


        ' Clears the shared helper objects and forms so nothing keeps a reference to the closed
        ' connection.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjSname = Nothing
        gobjEigyo = Nothing
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing
        ' Closed from inside the condition screen's modal loop, Mono's Application.Run would not end.
        Application.Exit()
    End Sub

    Private Sub mFrmH2242MT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath
        ' The start-up path is set before pfc共通開始, which runs next.
        gobjCommDB.mstrPATH = gstrAPL_PATH

        '共通処理モジュール開始処理
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            ' The End statement stops the process at once, so FormClosed does not run and nothing
            ' is written back.
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' An already-open connection is reused and handed to gobjCommDB; only a closed one causes
        ' a new open through pfcDBOpen.
        If mcnnMate.State = ConnectionState.Closed Then

            'ＤＢオープン
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True

        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False

        End If

        'オブジェクト生成
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        ' Every lookup object and sub-form gets the same connection, so all their queries run on
        ' the one connection this form owns or borrows.
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gobjEigyo.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        ' These objects also get the common module itself.
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB
        gobjEigyo.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB


        ' Reads the date and time from the database; the start values taken here are replaced by
        ' the local clock a few steps later.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' Copies each XML start-up setting into a global so the rest of the program reads the
        ' globals rather than Xml初期設定.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage


        '---------------------------------------------------------
        'COLOR_Type  0 -> その他名称 01-049 01
        'SIZE_Type   0 -> その他名称 01-050 01
        'COLOR + SIZE_Type = 0 -> 1 COLOR無し SIZE無し
        'COLOR + SIZE_Type = 1 -> 2 COLOR有り SIZE無し
        'COLOR + SIZE_Type = 1 -> 3 COLOR無し SIZE有り
        'COLOR + SIZE_Type = 2 -> 4 COLOR有り SIZE有り
        '---------------------------------------------------------

        gintCOLOR_Type = 0
        ' Looks up the other-name record for this company with main 999 and sub 49. Its VALUE1
        ' becomes the colour type, and the type stays 0 if the lookup fails.
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 49
            If .fncその他名_get() = True Then
                gintCOLOR_Type = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        gintSIZE_Type = 0
        ' Same lookup with sub 50 for the size type, again keeping 0 on failure.
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 50
            If .fncその他名_get() = True Then
                gintSIZE_Type = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        ' Maps the pair to a mode from 1 to 4; for example, colour 1 and size 0 gives 2. If either
        ' type is a value other than 0 or 1, none of the four tests matches and gintCS_Type is
        ' left unchanged.
        If gintCOLOR_Type = 0 And gintSIZE_Type = 0 Then
            gintCS_Type = 1
        End If
        If gintCOLOR_Type = 1 And gintSIZE_Type = 0 Then
            gintCS_Type = 2
        End If
        If gintCOLOR_Type = 0 And gintSIZE_Type = 1 Then
            gintCS_Type = 3
        End If
        If gintCOLOR_Type = 1 And gintSIZE_Type = 1 Then
            gintCS_Type = 4
        End If


        mstrCommand = Command()

        ' The screen definition is read after the command line is captured and before the data
        ' tables are built.
        Call subXml_画面定義_Read()

        ' Clears the system records, keys the first one by company, and fetches it. The period
        ' start and closing day are then taken from that first record.
        With gobjSystm
            .subシステム_Clear_All()
            .mudtSYSTM(0).mintKAISYA = gintIni会社
            .fncシステム_get()
            gint期首 = .mudtSYSTM(0).mintHAJIME
            gint締日 = .mudtSYSTM(0).mintSIME
        End With

        ' The date helper gets the week start day, period start and closing day just read, so its
        ' date ranges follow this company's settings.
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        '2014/01/30 mod ----------------------------------------------------------------------start
        gintSTART_Date = Format(Now, "yyyyMMdd")
        ' Together with the line above, this replaces the database time with the local clock; for
        ' example, 14:05:09 gives 140509.
        gintSTART_Time = Format(Now, "HHmmss")
        '2014/01/30 mod ----------------------------------------------------------------------end

        Call subMainDataTable_Set()                   'Mainテーブル作成処理
        ' The three table set-ups and the index lookup run last, once the connection, settings,
        ' command line and definition are all in place.
        Call subKyakuDataTable_Set()
        Call subTenpoTotalDataTable_Set()             'TenpoTotalテーブル作成処理

        Call subMF_Index_Get_SName()
    End Sub


    Private Sub FrmH2242MT_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Closed in Load (definition unreadable): Mono still raises Shown.
        If Me.IsDisposed Then Exit Sub

        ' Defaults to brand mode (item 8, "GMAKER"). If other-name sub 330 has VALUE1 equal to 1,
        ' item 7 and "GSIIRE" are used instead.
        gint_基本8Maker = 8
        gstr_GMAKER = "GMAKER"
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 330
            If .fncその他名_get() = True Then
                If CInt(.mudtSNAME(0).mdecVALUE1) = 1 Then
                    gint_基本8Maker = 7
                    gstr_GMAKER = "GSIIRE"
                End If
            End If
        End With
        ' Stays empty unless the item the current mode depends on is undefined.
        Dim wkMES As String = ""
        ' The brand or supplier field counts as defined unless its flag is 0 (1 From/To, 10 or 11
        ' free selection). Otherwise a warning is shown, the print-range dialog is never opened,
        ' and the program ends at Me.Close.
        If gint_基本8Maker = 8 And gudt項目Data(8).mintFlag = 0 Then
            wkMES = "検索条件に [ ブランド ] がありません。" & vbCrLf
        ElseIf gint_基本8Maker = 7 And gudt項目Data(7).mintFlag = 0 Then
            wkMES = "検索条件に [ 仕入先 ] がありません。" & vbCrLf
        End If

        If wkMES <> "" Then
            ' Adds the name of the definition file to check, so the warning tells the user where
            ' the missing item belongs.
            wkMES = wkMES & "設定ファイル (H2242MT_品番詳細別売上詳細表.xml) を確認して下さい"
            MessageBox.Show(wkMES, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            With gFrmプリント範囲
                ' The handlers are attached before ShowDialog, so each event the dialog raises
                ' runs code of this program while it is open.
                AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
                AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
                AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
                AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
                AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
                AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
                AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
                AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
                AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
                AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
                AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
                AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg
                ' Array assignment shares the array objects rather than copying them, so the
                ' dialog and these globals see the same definition data.
                .mstr画面定義_File = mstr画面定義_File
                ReDim .gudtCommandData(gudtCommandData.Length)
                .gudtCommandData = gudtCommandData
                ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
                .gudtチェックボックス項目Data = gudtチェックボックス項目Data
                ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
                .gudtラジオボックス項目Data = gudtラジオボックス項目Data
                ReDim .gudt項目Data(gudt項目Data.Length)
                .gudt項目Data = gudt項目Data

                ' Item 0's first memo, with trailing spaces removed, becomes the report title in
                ' header slot 0.
                gHeaderTitle = RTrim(gudt項目Data(0).mstrMemo1)

                With .CntHP
                    .mcntHP_Init()
                    .mcntHP_NAME(0) = gHeaderTitle
                    .mcntHP_NAME(1) = gstrPGMID
                    .mcntHP_NAME(2) = gstrVER
                    .mcntHP_NAME(3) = "店舗番号:"
                    ' The "####0" format shows plain numbers with no padding: 7 stays "7", and 0
                    ' gives "0".
                    .mcntHP_NAME(4) = Format(gintIni店舗, "####0")
                    .mcntHP_NAME(5) = "端末番号:"
                    .mcntHP_NAME(6) = Format(gintIni端末, "####0")
                    .mcntHP_NAME(7) = "担当者:"
                    .mcntHP_NAME(8) = Format(glngIni担当者, "####0")
                    If Len(Trim(mXml画面定義.Xmlプリンター)) > 0 Then
                        .mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
                    End If
                    .mcntHP_Disp()
                End With

                With .CntFP

                    .mcntFP_Init()


                    '1行目
                    .mcntFPintF_FUNC(0) = True
                    .mcntFPintF_FUNC(1) = True                          '終了
                    .mcntFPstrL_NAME(1) = "F1"
                    .mcntFPstrB_NAME(1) = "終了"
                    .mcntFPcolBColor(1) = Color.LightCoral
                    .mcntFPcolFColor(1) = Color.Black
                    .mcntFPintF_FUNC(3) = False                          '中止
                    .mcntFPstrL_NAME(3) = "F3"
                    .mcntFPstrB_NAME(3) = "中止"
                    .mcntFPcolBColor(3) = Color.LightPink
                    .mcntFPcolFColor(3) = Color.Red
                    .mcntFPintF_FUNC(5) = True                          '表示
                    .mcntFPstrL_NAME(5) = "F5"
                    .mcntFPstrB_NAME(5) = "表示"
                    .mcntFPcolBColor(5) = gcolB表示
                    .mcntFPcolFColor(5) = gcolF表示
                    .mcntFPintF_FUNC(6) = True                          '即印字
                    .mcntFPstrL_NAME(6) = "F6"
                    .mcntFPstrB_NAME(6) = "即印字"
                    .mcntFPcolBColor(6) = gcolB即印字
                    .mcntFPcolFColor(6) = gcolF即印字
                    .mcntFPintF_FUNC(7) = True                          'ＰＤＦ
                    .mcntFPstrL_NAME(7) = "F7"
                    .mcntFPstrB_NAME(7) = "ＰＤＦ"
                    .mcntFPcolBColor(7) = gcolBＰＤＦ
                    .mcntFPcolFColor(7) = gcolFＰＤＦ
                    .mcntFPintF_FUNC(8) = True                          'ＣＳＶ
                    .mcntFPstrL_NAME(8) = "F8"
                    .mcntFPstrB_NAME(8) = "ＣＳＶ"
                    .mcntFPcolBColor(8) = gcolBＣＳＶ
                    .mcntFPcolFColor(8) = gcolFＣＳＶ
                    .mcntFPintF_FUNC(9) = False                         '再分析
                    .mcntFPstrL_NAME(9) = "F9"
                    .mcntFPstrB_NAME(9) = "再分析"
                    .mcntFPcolBColor(9) = gcolBＣＳＶ
                    .mcntFPcolFColor(9) = gcolFＣＳＶ

                    .mcntFPintF_FUNC(12) = False
                    .mcntFPstrL_NAME(12) = "F12"
                    .mcntFPstrB_NAME(12) = "実行"
                    .mcntFPcolBColor(12) = Color.White
                    .mcntFPcolFColor(12) = Color.Black

                    .mcntFPintF_FUNC(13) = False
                    .mcntFPstrL_NAME(13) = "F1 "
                    .mcntFPstrB_NAME(13) = "担当者"
                    .mcntFPcolBColor(13) = Color.LightGray
                    .mcntFPcolFColor(13) = Color.Black

                    .mcntFPintF_FUNC(17) = False
                    .mcntFPstrL_NAME(17) = "F5 "
                    .mcntFPstrB_NAME(17) = "設定"
                    .mcntFPcolBColor(17) = Color.LightGray
                    .mcntFPcolFColor(17) = Color.Black
                    Dim i As Integer
                    ' Copies the panel's enabled flags for keys 1 to 24 into the dialog's Fkey
                    ' array, so both arrays must reach index 24.
                    For i = 1 To 24
                        gFrmプリント範囲.Fkey(i) = .mcntFPintF_FUNC(i)
                    Next
                    .cntsubFP_Disp(1)
                End With
                ' After the panel is drawn, the cancel flag is cleared and header slot 8 is
                ' redrawn with five digits. For example, operator 42 shows "00042" instead of the
                ' "42" set above.
                .mblnChk_Cancel = False              '2014/02/17 add
                .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")            '2014/02/14 add
                .CntHP.mcntHP_Disp()                 '2014/02/17 add
                ' These assignments override the copied flags. F3, F13 and F17, which were
                ' disabled on the panel, become enabled, while F12 stays disabled.
                .Fkey(1) = True
                .Fkey(3) = True
                .Fkey(5) = True
                .Fkey(6) = True
                .Fkey(7) = True
                .Fkey(8) = True
                .Fkey(12) = False
                .Fkey(13) = True
                .Fkey(17) = True
                ' Called only after every Fkey entry is final, so the key state it uses matches
                ' the assignments above.
                .subFkey_Function()
                ' Runs before the dialog is shown, so whatever it sets is in place when the dialog
                ' first appears.
                subCommand_処理()
                ' When gintIni処理店舗 is anything other than 99999, the chkNm2 check on checkbox item
                ' 1 is cleared before the dialog opens.
                If gintIni処理店舗 <> 99999 Then
                    .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = False
                End If
                ' ShowDialog blocks here until the dialog closes; meanwhile the dialog's events
                ' are served by the handlers attached above.
                .ShowDialog()
            End With
        End If
        ' Reached both after the warning and after the dialog returns. Closing raises FormClosed,
        ' which saves the settings and calls Application.Exit.
        Me.Close()
    End Sub
End Class
