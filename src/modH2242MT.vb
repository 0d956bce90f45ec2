'************************************************************************************************
'* H2242MT 品番詳細売上詳細表  グローバル定義
'************************************************************************************************
Module modH2242MT

    ''' <summary>
    ''' One item row: shop and brand codes with the 品番, colour and size as codes with their names,
    ''' two free string fields, and five Decimal totals from decKosu to decKyaku. gItemData below
    ''' holds one shared instance of it.
    ''' </summary>
    Public Structure udtItemData
        Public intTenpo As Integer
        Public intMaker As Integer
        Public strHinban As String
        Public intCOLOR As Integer
        Public intSIZE As Integer
        Public strCOLORNM As String
        Public strSIZENM As String
        Public strSUB1 As String
        Public strSUB2 As String
        Public decKosu As Decimal
        Public decUrkei As Decimal
        Public decNebiki As Decimal
        Public decArari As Decimal
        Public decKyaku As Decimal
    End Structure

    '帳票ヘッダー項目定義
    Public Structure udt帳票ヘッダー項目Data
        ''' <summary>
        ''' Thirty header name strings in one entry. gudt帳票ヘッダー項目Data below keeps five such entries.
        ''' </summary>
        Public mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5, mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8,
               mstrHeaderNm9, mstrHeaderNm10, mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15,
               mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20, mstrHeaderNm21, mstrHeaderNm22,
               mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25, mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29,
               mstrHeaderNm30 As String
    End Structure

    '共通オブジェクト
    Public gobjCommDB As New CommDB.clsCommDB
    Public gobjTenpo As New MsGet.clsTenpo
    Public gobjBumon As New MsGet.clsBumon
    Public gobjTanto As New MsGet.clsTanto
    Public gobjSystm As New MsGet.clsSystm
    Public gobjSname As New MsGet.clsSname
    Public gobjEigyo As New MsGet.clsEigyo
    Public gFrmMs_Get As New MsGet.FrmMs_Get
    Public gFrm集計明細 As New Frm集計明細.mFrm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲
    Public gobj日付管理 As New 日付管理.cls日付管理
    Public gobj画面 As New CommDB.cls画面
    Public gobjPassWord As New CommDB.FrmPassWord
    ''' <summary>
    ''' Created with no connection string, so it has to be given one before it is opened.
    ''' </summary>
    Public mcnnMate As New Mono.Data.Sqlite.SqliteConnection

    '作業テーブル
    Public gdtbMain As New DataTable
    Public gdtbkyaku As New DataTable
    Public gdtbTenpo As New DataTable
    ''' <summary>
    ''' gFncSNAME_Nm_Get calls Rows.Find with two values, so this table needs a two-column primary
    ''' key, main then sub. Without a primary key, DataRowCollection.Find throws
    ''' MissingPrimaryKeyException.
    ''' </summary>
    Public gdtbsname As New DataTable
    Public gItemData As udtItemData

    '画面定義
    Public gudt項目Data(23) As Frmプリント範囲.udt項目Data
    Public gudtチェックボックス項目Data(3) As Frmプリント範囲.udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As Frmプリント範囲.udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
    Public gudtCommandData(5) As Frmプリント範囲.udtCommandData

    ''' <summary>
    ''' Program ID, the same H2242MT as the module name.
    ''' </summary>
    Public gstrPGMID As String = "H2242MT"
    Public gstrVER As String
    Public gstrAPL_PATH As String
    Public gHeaderTitle As String
    Public gstrPrinterNm As String
    Public gstr_GMAKER As String = "GMAKER"
    ''' <summary>
    ''' Starts at 8. FncMAKER_Nm_Get and gFnc品番名称取得 treat only the value 7 as the switch to supplier
    ''' lookups, so 8 and every other value keep the brand lookups.
    ''' </summary>
    Public gint_基本8Maker As Integer = 8
    Public gintCOLOR_Type As Integer
    Public gintSIZE_Type As Integer
    Public gintCS_Type As Integer
    Public gintRbnFlag1 As Integer
    Public gintRbnFlag2 As Integer
    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer
    Public gintChkFlag2 As Integer
    ''' <summary>
    ''' Three groups of eight check flags, all False until something sets them.
    ''' </summary>
    Public gblnChk1_Flag1, gblnChk1_Flag2, gblnChk1_Flag3, gblnChk1_Flag4, gblnChk1_Flag5, gblnChk1_Flag6, gblnChk1_Flag7, gblnChk1_Flag8 As Boolean
    Public gblnChk2_Flag1, gblnChk2_Flag2, gblnChk2_Flag3, gblnChk2_Flag4, gblnChk2_Flag5, gblnChk2_Flag6, gblnChk2_Flag7, gblnChk2_Flag8 As Boolean
    Public gblnChk3_Flag1, gblnChk3_Flag2, gblnChk3_Flag3, gblnChk3_Flag4, gblnChk3_Flag5, gblnChk3_Flag6, gblnChk3_Flag7, gblnChk3_Flag8 As Boolean
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean
    Public gintPrintType As Integer
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer

    '初期設定ファイル
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer

    'ファンクションキー色
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black

    '------------------------------------------------------------------------------------------------
    ' 名称取得
    '------------------------------------------------------------------------------------------------
    Public Function fncTenpo_Nm_Get(ByVal intTenpo As Integer) As String
        ' Shop name under the configured company. The shop code is passed through unchanged.
        Return gobjTenpo.fnc店舗名_get(gintIni会社, intTenpo)
    End Function

    ''' <summary>The brand's name, or the supplier's when other-name 999/330 switched the column to suppliers.</summary>
    Public Function FncMAKER_Nm_Get(ByVal intMaker As Integer) As String
        ' Example: with the starting value 8 the call goes to fncメーカー名_get. Only after
        ' gint_基本8Maker is set to 7 is the same intMaker passed to fnc仕入先名_get instead.
        If gint_基本8Maker = 7 Then
            Return gFrmMs_Get.fnc仕入先名_get(gintIni会社, intMaker)
        End If
        Return gFrmMs_Get.fncメーカー名_get(gintIni会社, intMaker)
    End Function

    ''' <summary>The 品番's name under its brand, or under its supplier when other-name 999/330 switched the column to suppliers.</summary>
    Public Function gFnc品番名称取得(ByVal intMaker As Integer, ByVal strHinban As String) As String
        ' Uses the same switch as FncMAKER_Nm_Get. A maker name and a 品番 name fetched together
        ' therefore come from the same side, as long as gint_基本8Maker does not change between the
        ' two calls.
        If gint_基本8Maker = 7 Then
            Return gFrmMs_Get.fnc仕入先品番名_get(gintIni会社, intMaker, strHinban)
        End If
        Return gFrmMs_Get.fnc品番名_get(gintIni会社, intMaker, strHinban)
    End Function

    ''' <summary>NM of other-name (main, sub) from gdtbsname: main 8 colours, 6 sizes; "" when missing.</summary>
    Public Function gFncSNAME_Nm_Get(ByVal intMain As Integer, ByVal lngSub As Long) As String
        ' The key array order must match the primary key columns. gFncSNAME_Nm_Get(8, 3) looks for
        ' the row keyed (8, 3) and gives "" when there is none, so a caller cannot tell a missing
        ' entry from an empty name.
        Dim row As DataRow = gdtbsname.Rows.Find(New Object() {intMain, lngSub})
        Return If(row Is Nothing, "", CStr(row("NM")))
    End Function

End Module
