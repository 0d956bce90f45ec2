' Flattens aggregated detail rows into gdtbMain and then writes each gdtbMain row out as one CSV
' line. subdtbData_To_dtbMain_Syori walks gudtOutTable_1 and passes each row to subRowData_Syori.
' That routine loads the shared gItemData and inserts or updates a gdtbMain row keyed by store,
' maker, item number and two sub keys, plus a store total in gdtbTenpo when the type is 1.
' fncCSV_Write_Item then loops over gdtbMain, putting each row in the form-level mRow and building
' the key columns in mstrData. It then calls subMain_To_CSVﾃﾞｰﾀ設定, which appends metric columns
' computed against gdtbkyaku and gdtbTenpo, before the line is written. gintRbnFlag1 must stay the
' same between building and export, because it fixes both the sub-key layout and the lookup keys.
Partial Public Class mFrmH2242MT
    Inherits System.Windows.Forms.Form

    '=========================================
    'CSV明細データ出力処理
    '=========================================
    Private Function fncCSV_Write_Item() As Boolean
        Dim IntRecCnt As Integer

        IntRecCnt = 0

        ' Element 0 of the progress array receives the total row count and element 1 the running
        ' count, which starts at zero before the loop.
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = IntRecCnt
        ' The result defaults to True, so an empty gdtbMain returns True without writing anything.
        fncCSV_Write_Item = True

        ' mRow is not declared locally, so each loop pass sets the form-level field that
        ' subMain_To_CSVﾃﾞｰﾀ設定 reads.
        For Each mRow In gdtbMain.Rows

            IntRecCnt = IntRecCnt + 1
            ' The count advances before the NOPRINT check, so skipped rows still move the
            ' progress.
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = IntRecCnt

            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            ' Rows flagged NOPRINT are dropped only while gblnChk3_Flag1 is True; otherwise every
            ' row is written.
            If gblnChk3_Flag1 = True And CBool(mRow("NOPRINT")) = True Then
                Continue For
            End If

            ' mstrData is shared with subMain_To_CSVﾃﾞｰﾀ設定, so it must be cleared here before each
            ' line is built.
            mstrData = ""

            ' Store 99999 is the all-store row that subRowData_Syori creates when gblnAllTenpo is
            ' set; its code column stays empty and a fixed label replaces the store name.
            If CInt(mRow("TENPO")) = 99999 Then
                mstrData = mstrData & ","
                mstrData = mstrData & "店舗合計" & ","
            Else
                ' The "#0" format prints the integer without grouping, e.g. 12345 becomes "12345".
                mstrData = mstrData & Format(CInt(mRow("TENPO")), "#0") & ","
                mstrData = mstrData & fncTenpo_Nm_Get(CInt(mRow("TENPO"))) & ","
            End If

            mstrData = mstrData & Format(CInt(mRow("MAKER")), "#0") & ","
            mstrData = mstrData & FncMAKER_Nm_Get(CInt(mRow("MAKER"))) & ","
            mstrData = mstrData & CStr(mRow("HINBAN")) & ","
            mstrData = mstrData & gFnc品番名称取得(CInt(mRow("MAKER")), CStr(mRow("HINBAN"))) & ","

            ' The sub columns follow the same arrangement as the SUB1/SUB2 keys: color only (1),
            ' size only (2), color then size (3), or size then color (4); any other value adds no
            ' sub columns.
            Select Case gintRbnFlag1
                Case 1
                    ' The numeric code column appears only when the type flag is 0, but the name
                    ' column is always written, so the column count varies with these flags.
                    If gintCOLOR_Type = 0 Then
                        mstrData = mstrData & Format(CInt(mRow("COLOR")), "#0") & ","
                    End If
                    mstrData = mstrData & CStr(mRow("COLORNM")) & ","

                Case 2
                    If gintSIZE_Type = 0 Then
                        mstrData = mstrData & Format(CInt(mRow("SIZE")), "#0") & ","
                    End If
                    mstrData = mstrData & CStr(mRow("SIZENM")) & ","

                Case 3
                    '規格毎
                    If gintCOLOR_Type = 0 Then
                        mstrData = mstrData & Format(CInt(mRow("COLOR")), "#0") & ","
                    End If
                    mstrData = mstrData & CStr(mRow("COLORNM")) & ","

                    If gintSIZE_Type = 0 Then
                        mstrData = mstrData & Format(CInt(mRow("SIZE")), "#0") & ","
                    End If
                    mstrData = mstrData & CStr(mRow("SIZENM")) & ","

                Case 4

                    If gintSIZE_Type = 0 Then
                        mstrData = mstrData & Format(CInt(mRow("SIZE")), "#0") & ","
                    End If
                    mstrData = mstrData & CStr(mRow("SIZENM")) & ","

                    If gintCOLOR_Type = 0 Then
                        mstrData = mstrData & Format(CInt(mRow("COLOR")), "#0") & ","
                    End If
                    mstrData = mstrData & CStr(mRow("COLORNM")) & ","

            End Select

            ' Appends every metric column, and each one ends with a comma, so the finished line
            ' carries a trailing comma.
            Call subMain_To_CSVﾃﾞｰﾀ設定()

            ' On a failed write, the message from FncGET_MSG(20, 20) is shown only if that call
            ' returns True; the function then returns False and no later rows are processed.
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, mstrData) = False Then

                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                fncCSV_Write_Item = False
                Exit Function
            End If
        Next mRow

    End Function

    '=========================================
    'CSV出力処理
    '=========================================
    Private Function FncCSV_Write(ByVal strData As String) As Boolean

        ' Handles a single prebuilt string with the same success result and failure message as the
        ' loop above.
        FncCSV_Write = True

        'CSV出力ロジック

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = False Then
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            FncCSV_Write = False
            Exit Function

        End If

    End Function

    ''' <summary>
    ''' Reads mRow and appends to mstrData, so it only gives meaningful output after
    ''' fncCSV_Write_Item has set both. Every ratio falls back to zero when a lookup row is missing
    ''' or either operand is zero, which avoids division by zero.
    ''' </summary>
    Public Sub subMain_To_CSVﾃﾞｰﾀ設定()

        Dim decSUM_KYAKU_SU As Decimal
        Dim decGOUKEI_SU As Decimal


        ' strArray is the five-part key for gdtbkyaku and strArray2 the one-part key for
        ' gdtbTenpo; Rows.Find with an array requires a primary key with the same column count and
        ' order.
        Dim strArray(4) As Object
        Dim strArray2(0) As Object

        Dim TenpoRow As DataRow

        'CSV出力項目制御
        '元帳数  --------------------------------
        mstrData = mstrData & mRow("D_KOSU").ToString & ","
        '店平均  --------------------------------
        decGOUKEI_SU = 0
        strArray(0) = mRow("TENPO")
        strArray(1) = mRow("MAKER")
        strArray(2) = mRow("HINBAN")
        Select Case gintRbnFlag1
            Case 1, 2
                ' In modes 1 and 2 there is only one sub key: the fourth key slot takes the fixed
                ' filler and the fifth the name, as gdtbkyaku level 4 stores them.
                strArray(3) = "zzzzzzzzzz"
                strArray(4) = mRow("SUB2")

            Case 3, 4
                ' In modes 3 and 4 both sub keys come from the row, matching how subRowData_Syori
                ' fills SUB1 and SUB2.
                strArray(3) = mRow("SUB1")
                strArray(4) = mRow("SUB2")

        End Select

        ' With no customer row, the average is written as 0.0 and decGOUKEI_SU stays 0, which
        ' later forces the count-unit composition column to 0.
        TenpoRow = gdtbkyaku.Rows.Find(strArray)
        If TenpoRow Is Nothing Then
            mstrData = mstrData & Format(0, "#######0.0") & ","
            decGOUKEI_SU = 0
        Else
            If CDec(mRow("D_KOSU")) = 0 Or CDec(TenpoRow("D_KYAKU")) = 0 Then
                mstrData = mstrData & Format(0, "#######0.0") & ","
                decGOUKEI_SU = 0
            Else
                Dim decKekka As Decimal
                Dim decTenpoHeikin As Decimal
                Dim decTenpoHeikin1 As Decimal
                ' The result is truncated, not rounded, to one decimal: D_KOSU 7 with D_KYAKU 3
                ' gives 23.33, Fix gives 23, and 23 / 10 = 2.3.
                decKekka = CDec(mRow("D_KOSU")) / CDec(TenpoRow("D_KYAKU")) * 10
                decTenpoHeikin = Fix(decKekka)
                decTenpoHeikin1 = decTenpoHeikin / 10
                mstrData = mstrData & Format(decTenpoHeikin1, "#######0.0") & ","
                ' The truncated average is kept for the count-unit composition column further
                ' down.
                decGOUKEI_SU = decTenpoHeikin1
            End If

        End If

        '点数構成比----------
        strArray2(0) = mRow("TENPO")
        ' Share of the store total, e.g. item count 25 against store count 200 gives 12.50.
        TenpoRow = gdtbTenpo.Rows.Find(strArray2)
        If TenpoRow Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            If CDec(mRow("D_KOSU")) = 0 Or CDec(TenpoRow("D_KOSU")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                mstrData = mstrData & Format(CDec(mRow("D_KOSU")) / CDec(TenpoRow("D_KOSU")) * 100, "###0.00") & ","
            End If
        End If
        '点数前年比----------
        If CDec(mRow("D_KOSU")) = 0 Or CDec(mRow("ZD_KOSU")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format(CDec(mRow("D_KOSU")) / CDec(mRow("ZD_KOSU")) * 100, "###0.00") & ","
        End If
        '客数  --------------------------------
        strArray(0) = mRow("TENPO")
        strArray(1) = mRow("MAKER")
        strArray(2) = mRow("HINBAN")
        Select Case gintRbnFlag1
            Case 1, 2
                strArray(3) = "zzzzzzzzzz"
                strArray(4) = mRow("SUB2")

            Case 3, 4
                strArray(3) = mRow("SUB1")
                strArray(4) = mRow("SUB2")
        End Select
        ' The same five-part key is rebuilt, and the customer count found here is kept in
        ' decSUM_KYAKU_SU for the next column.
        TenpoRow = gdtbkyaku.Rows.Find(strArray)

        If TenpoRow Is Nothing Then
            mstrData = mstrData & "0" & ","
            decSUM_KYAKU_SU = 0
        Else
            ' A missing row writes "0" without decimals, while a found row writes the raw Decimal
            ' text.
            mstrData = mstrData & CStr(CDec(TenpoRow("D_KYAKU"))) & ","
            decSUM_KYAKU_SU = CDec(TenpoRow("D_KYAKU"))
        End If
        '客数単位（単位・平均）----------
        strArray2(0) = mRow("TENPO")
        TenpoRow = gdtbTenpo.Rows.Find(strArray2)
        If TenpoRow Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' The item's customer count is compared with the store total's D_KYAKU as a
            ' percentage.
            If decSUM_KYAKU_SU = 0 Or CDec(TenpoRow("D_KYAKU")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                mstrData = mstrData & Format(decSUM_KYAKU_SU / CDec(TenpoRow("D_KYAKU")) * 100, "###0.00") & ","
            End If
        End If
        '客数単位（前年比）----------
        strArray(0) = mRow("TENPO")
        strArray(1) = mRow("MAKER")
        strArray(2) = mRow("HINBAN")
        Select Case gintRbnFlag1
            Case 1, 2
                strArray(3) = "zzzzzzzzzz"
                strArray(4) = mRow("SUB2")

            Case 3, 4
                strArray(3) = mRow("SUB1")
                strArray(4) = mRow("SUB2")

        End Select
        TenpoRow = gdtbkyaku.Rows.Find(strArray)
        If TenpoRow Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Both current and prior customer counts come from the same gdtbkyaku row.
            If CDec(TenpoRow("D_KYAKU")) = 0 Or CDec(TenpoRow("ZD_KYAKU")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                mstrData = mstrData & Format(CDec(TenpoRow("D_KYAKU")) / CDec(TenpoRow("ZD_KYAKU")) * 100, "###0.00") & ","
            End If

        End If
        '売上個数  --------------------------------
        mstrData = mstrData & mRow("D_URKEI").ToString & ","

        '個数単位(単位・平均) ----------
        If CDec(mRow("D_URKEI")) = 0 Or CDec(mRow("D_KOSU")) = 0 Then
            mstrData = mstrData & "0" & ","
        Else
            mstrData = mstrData & Format(CDec(mRow("D_URKEI")) / CDec(mRow("D_KOSU")), "0") & ","
        End If
        '個数単位(単位・構成比) --------
        If CDec(mRow("D_URKEI")) = 0 Or decGOUKEI_SU = 0 Then
            mstrData = mstrData & "0" & ","
        Else
            mstrData = mstrData & Fix(CDec(mRow("D_URKEI")) / decGOUKEI_SU) & ","
        End If
        '個数単位(単位・前年比) --------
        strArray2(0) = mRow("TENPO")
        TenpoRow = gdtbTenpo.Rows.Find(strArray2)
        If TenpoRow Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Compares the item's sales figure with the store total's D_URKEI.
            If CDec(mRow("D_URKEI")) = 0 Or CDec(TenpoRow("D_URKEI")) = 0 Then
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                mstrData = mstrData & Format(CDec(mRow("D_URKEI")) / CDec(TenpoRow("D_URKEI")) * 100, "###0.00") & ","
            End If
        End If
        '値引点数  --------------------------------
        mstrData = mstrData & mRow("D_NEBIKI").ToString & ","
        '値引率(前年比)----
        If CDec(mRow("D_URKEI")) = 0 Or CDec(mRow("ZD_URKEI")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format(CDec(mRow("D_URKEI")) / CDec(mRow("ZD_URKEI")) * 100, "###0.00") & ","
        End If
        '粗利額(前年対比)
        mstrData = mstrData & mRow("D_SORI").ToString & ","
        ' Ratio of D_SORI to D_URKEI in percent, e.g. 300 against 1000 gives 30.00.
        If CDec(mRow("D_SORI")) = 0 Or CDec(mRow("D_URKEI")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format(CDec(mRow("D_SORI")) / CDec(mRow("D_URKEI")) * 100, "###0.00") & ","
        End If

        '粗利額(構成比)----
        strArray2(0) = mRow("TENPO")
        TenpoRow = gdtbTenpo.Rows.Find(strArray2)
        If TenpoRow Is Nothing Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Compares the item's D_SORI with the store total's D_SORI.
            If (CDec(mRow("D_SORI")) = 0 Or CDec(TenpoRow("D_SORI")) = 0) Then
                mstrData = mstrData & Format(0, "###0.00") & ","
            Else
                mstrData = mstrData & Format(CDec(mRow("D_SORI")) / CDec(TenpoRow("D_SORI")) * 100, "###0.00") & ","
            End If
        End If
        '粗利額(前年比)
        If CDec(mRow("D_SORI")) = 0 Or CDec(mRow("ZD_SORI")) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format(CDec(mRow("D_SORI")) / CDec(mRow("ZD_SORI")) * 100, "###0.00") & ","
        End If

    End Sub

    ''' <summary>
    ''' Both cases read gudtOutTable_1 and differ only in the type passed on; type 1 also
    ''' accumulates store totals, and any other value does nothing.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal Type As Integer)

        Dim Cnt As Integer
        Dim intRecCnt As Integer
        Select Case Type
            Case 1

                intRecCnt = gFrm集計明細.gudtOutTable_1.Rows.Count

                For Cnt = 0 To intRecCnt - 1 Step 1
                    Call subRowData_Syori(1, gFrm集計明細.gudtOutTable_1.Rows(Cnt))
                Next

            Case 2
                intRecCnt = gFrm集計明細.gudtOutTable_1.Rows.Count

                For Cnt = 0 To intRecCnt - 1 Step 1
                    Call subRowData_Syori(2, gFrm集計明細.gudtOutTable_1.Rows(Cnt))
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds gItemData from one source row and merges it into gdtbMain, once per store and once
    ''' under store 99999, depending on the flags.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal intTYpe As Integer, ByVal dROW As DataRow)

        Dim strArray(4) As Object
        Dim strArray2(0) As Object

        Dim MainRow As DataRow
        Dim TenpoRow As DataRow

        ' The maker column name comes from gstr_GMAKER rather than a fixed name, and the item
        ' number is trimmed so it matches stored keys.
        gItemData.intTenpo = CInt(dROW("GTENPO"))
        gItemData.intMaker = CInt(dROW(gstr_GMAKER))
        gItemData.strHinban = Trim(CStr(dROW("GHINBAN")))
        gItemData.intSIZE = 0
        gItemData.strCOLORNM = ""
        gItemData.strSIZENM = ""
        gItemData.strSUB1 = ""
        gItemData.strSUB2 = ""


        ' gintCS_Type decides, separately for color and size, whether the name is looked up from
        ' the numeric code through gFncSNAME_Nm_Get or read directly from a name column.
        Select Case gintCS_Type
            Case 1
                gItemData.intCOLOR = CInt(dROW("GCOLOR"))
                gItemData.intSIZE = CInt(dROW("GSIZE"))
                gItemData.strCOLORNM = gFncSNAME_Nm_Get(8, gItemData.intCOLOR)
                gItemData.strSIZENM = gFncSNAME_Nm_Get(6, gItemData.intSIZE)
            Case 2
                gItemData.strCOLORNM = CStr(dROW("GCOLORNM"))
                gItemData.intSIZE = CInt(dROW("GSIZE"))
                gItemData.strSIZENM = gFncSNAME_Nm_Get(6, gItemData.intSIZE)
            Case 3
                gItemData.intCOLOR = CInt(dROW("GCOLOR"))
                gItemData.strCOLORNM = gFncSNAME_Nm_Get(8, gItemData.intCOLOR)
                gItemData.strSIZENM = CStr(dROW("GSIZENM"))
            Case 4
                gItemData.strCOLORNM = CStr(dROW("GCOLORNM"))
                gItemData.strSIZENM = CStr(dROW("GSIZENM"))
        End Select

        ' Single-axis modes put a fixed filler in SUB1, so gdtbMain keys always have five parts
        ' and the CSV export rebuilds the same key.
        Select Case gintRbnFlag1
            Case 1
                gItemData.strSUB1 = "zzzzzzzzzz"
                gItemData.strSUB2 = gItemData.strCOLORNM
            Case 2
                gItemData.strSUB1 = "zzzzzzzzzz"
                gItemData.strSUB2 = gItemData.strSIZENM
            Case 3
                gItemData.strSUB1 = gItemData.strCOLORNM
                gItemData.strSUB2 = gItemData.strSIZENM
            Case 4
                gItemData.strSUB1 = gItemData.strSIZENM
                gItemData.strSUB2 = gItemData.strCOLORNM
        End Select

        ' These totals are copied to gItemData for subMain_Update and the store-total routines.
        gItemData.decKosu = CDec(dROW("URIALL_KOSU"))
        gItemData.decUrkei = CDec(dROW("URIALL_URKEI"))
        gItemData.decNebiki = CDec(dROW("URIALL_UNEBIK"))
        gItemData.decArari = CDec(dROW("URIALL_SORI"))

        ' Both flags can be True, so one source row can feed two gdtbMain rows. This block must
        ' run first because the next block overwrites gItemData.intTenpo with 99999.
        If gblnItemTenpo = True Then

            strArray(0) = gItemData.intTenpo
            strArray(1) = gItemData.intMaker
            strArray(2) = gItemData.strHinban
            strArray(3) = gItemData.strSUB1
            strArray(4) = gItemData.strSUB2

            ' A missing key inserts a new row; an existing one is passed to subMain_Update.
            MainRow = gdtbMain.Rows.Find(strArray)
            If (MainRow Is Nothing) Then
                Call subMain_Insert(intTYpe)
            Else
                Call subMain_Update(intTYpe, MainRow)
            End If
            ' Store totals in gdtbTenpo are maintained only for type 1, and they are keyed by
            ' store alone.
            If intTYpe = 1 Then
                strArray2(0) = gItemData.intTenpo
                TenpoRow = gdtbTenpo.Rows.Find(strArray2)
                If (TenpoRow Is Nothing) Then
                    Call subTenpoTotal_Insert()
                Else
                    Call subTenpoTotal_Update(TenpoRow)
                End If
            End If
        End If

        If gblnAllTenpo = True Then
            ' 99999 is the same marker that fncCSV_Write_Item turns into the all-store label.
            gItemData.intTenpo = 99999

            strArray(0) = gItemData.intTenpo
            strArray(1) = gItemData.intMaker
            strArray(2) = gItemData.strHinban
            strArray(3) = gItemData.strSUB1
            strArray(4) = gItemData.strSUB2

            MainRow = gdtbMain.Rows.Find(strArray)
            If (MainRow Is Nothing) Then
                Call subMain_Insert(intTYpe)
            Else
                Call subMain_Update(intTYpe, MainRow)
            End If
            If intTYpe = 1 Then
                strArray2(0) = gItemData.intTenpo
                TenpoRow = gdtbTenpo.Rows.Find(strArray2)
                If (TenpoRow Is Nothing) Then
                    Call subTenpoTotal_Insert()
                Else
                    Call subTenpoTotal_Update(TenpoRow)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the key and descriptive columns from gItemData and then lets subMain_Update set the
    ''' figures before the row is added. The caller has already checked with Find that the key is
    ''' absent, so Add does not hit a duplicate key.
    ''' </summary>
    Private Sub subMain_Insert(ByVal intType As Integer)

        Dim dROW As DataRow

        dROW = gdtbMain.NewRow()

        dROW("TENPO") = gItemData.intTenpo
        dROW("MAKER") = gItemData.intMaker
        dROW("HINBAN") = gItemData.strHinban
        dROW("SUB1") = gItemData.strSUB1
        dROW("SUB2") = gItemData.strSUB2
        dROW("COLOR") = gItemData.intCOLOR
        dROW("COLORNM") = gItemData.strCOLORNM
        dROW("SIZE") = gItemData.intSIZE
        dROW("SIZENM") = gItemData.strSIZENM

        Call subMain_Update(intType, dROW)

        ' Added only after subMain_Update, so the row enters the table with its figures already
        ' set.
        gdtbMain.Rows.Add(dROW)

    End Sub

End Class
