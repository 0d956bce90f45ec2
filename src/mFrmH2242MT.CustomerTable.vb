' Accumulates customer counts from source rows into the shared table gdtbkyaku, keyed by store,
' maker, item number and two sub-keys, and, for store-level rows, into per-store totals in
' gdtbTenpo. The entry routine loads the key and count into the shared gItemData, looks the key
' up, and either inserts a new row or adds to the row it found. Insert fills only the key columns
' and hands the amount to the same update routine, so both paths add the count the same way.
' gItemData is overwritten on every call, and the all-store pass changes its store value after the
' per-store pass has used it.
Option Strict Off
Option Explicit On

Imports cntFkeyPanel86.cntFkeyPanel
Imports cntHaedPanel86.cntHeadPanel86
Imports GrapeCity.ActiveReports


Partial Public Class mFrmH2242MT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' intType picks which key parts come from dROW and which get fixed filler values, and int期間
    ''' picks the amount column. For example, intType 3 for store 5 builds the key (5, 999999999,
    ''' "zzzzzzzzzzzzzzz", "zzzzzzzzzz", "zzzzzzzzzz"), so every row of store 5 adds into one row.
    ''' </summary>
    Private Sub subdtbDataTable_To_dtbKyaku(ByVal int期間 As Integer, ByVal intType As Integer, ByVal dROW As DataRow)

        ' Rows.Find matches these values against gdtbkyaku's primary key columns in order, so the
        ' five slots must follow that key order.
        Dim ObjKey(4) As Object      'key値
        Dim ObjKeyTen(0) As Object   '店舗合計

        Dim drowFind As DataRow

        Select Case intType
            Case 1  '店舗、素材品番、色、サイズ
                gItemData.intTenpo = dROW("GTENPO")
                gItemData.intMaker = dROW(gstr_GMAKER)
                gItemData.strHinban = Trim(dROW("GHINBAN"))
                ' Filler values stand in for key parts this level does not break down, so rows
                ' that differ only there share one key.
                gItemData.strSUB1 = "zzzzzzzzzz"
                gItemData.strSUB2 = "zzzzzzzzzz"

            Case 2  '店舗、メーカー
                gItemData.intTenpo = dROW("GTENPO")
                gItemData.intMaker = dROW(gstr_GMAKER)
                gItemData.strHinban = "zzzzzzzzzzzzzzz"
                gItemData.strSUB1 = "zzzzzzzzzz"
                gItemData.strSUB2 = "zzzzzzzzzz"

            Case 3  '店舗
                gItemData.intTenpo = dROW("GTENPO")
                ' A fixed maker value merges all makers of a store into one row.
                gItemData.intMaker = 999999999
                gItemData.strHinban = "zzzzzzzzzzzzzzz"
                gItemData.strSUB1 = "zzzzzzzzzz"
                gItemData.strSUB2 = "zzzzzzzzzz"

            Case 4  '店舗、メーカー、素材品番、色 or サイズ
                '色とサイズを集計して出す
                gItemData.intTenpo = dROW("GTENPO")
                gItemData.intMaker = dROW(gstr_GMAKER)
                gItemData.strHinban = Trim(dROW("GHINBAN"))
                gItemData.strSUB1 = "zzzzzzzzzz"
                ' Only strSUB2 varies at this level: flags 1 and 3 put color there, and flags 2
                ' and 4 put size. Any other flag leaves strSUB2 with the value from the previous
                ' call.
                Select Case gintRbnFlag1
                    Case 1, 3   'サイズ単位 Or サイズかつ色単位 → 色で出す
                        ' Types 1 and 3 look the color code up through gFncSNAME_Nm_Get with 8,
                        ' and types 2 and 4 read the color name column. For size below, types 1
                        ' and 2 look up with 6, and types 3 and 4 read GSIZENM.
                        Select Case gintCS_Type
                            Case 1
                                gItemData.strSUB2 = gFncSNAME_Nm_Get(8, dROW("GCOLOR"))
                            Case 2
                                gItemData.strSUB2 = dROW("GCOLORNM")
                            Case 3
                                gItemData.strSUB2 = gFncSNAME_Nm_Get(8, dROW("GCOLOR"))
                            Case 4
                                gItemData.strSUB2 = dROW("GCOLORNM")
                        End Select
                    Case 2, 4   '色単位 Or 色かつサイズ単位 → サイズで出す
                        Select Case gintCS_Type
                            Case 1
                                gItemData.strSUB2 = gFncSNAME_Nm_Get(6, dROW("GSIZE"))
                            Case 2
                                gItemData.strSUB2 = gFncSNAME_Nm_Get(6, dROW("GSIZE"))
                            Case 3
                                gItemData.strSUB2 = dROW("GSIZENM")
                            Case 4
                                gItemData.strSUB2 = dROW("GSIZENM")
                        End Select
                End Select


            Case 5  '店舗、メーカー、素材品番、色 and サイズ
                gItemData.intTenpo = dROW("GTENPO")
                gItemData.intMaker = dROW(gstr_GMAKER)
                gItemData.strHinban = Trim(dROW("GHINBAN"))

                '出力切換 1:サイズ、色   2:サイズ、色名
                '         3:サイズ名、色 4:サイズ名、色名
                '中項目、小項目の設定
                If gintRbnFlag1 = 3 Then        'サイズかつ色単位
                    ' Flag 3 puts color in SUB1 and size in SUB2, and flag 4 reverses them. Any
                    ' other flag leaves both sub-keys as the previous call left them.
                    Select Case gintCS_Type
                        Case 1
                            gItemData.strSUB1 = gFncSNAME_Nm_Get(8, dROW("GCOLOR"))
                            gItemData.strSUB2 = gFncSNAME_Nm_Get(6, dROW("GSIZE"))
                        Case 2
                            gItemData.strSUB1 = dROW("GCOLORNM")
                            gItemData.strSUB2 = gFncSNAME_Nm_Get(6, dROW("GSIZE"))
                        Case 3
                            gItemData.strSUB1 = gFncSNAME_Nm_Get(8, dROW("GCOLOR"))
                            gItemData.strSUB2 = dROW("GSIZENM")
                        Case 4
                            gItemData.strSUB1 = dROW("GCOLORNM")
                            gItemData.strSUB2 = dROW("GSIZENM")
                    End Select
                Else
                    If gintRbnFlag1 = 4 Then        '色かつサイズ単位
                        Select Case gintCS_Type
                            Case 1
                                gItemData.strSUB1 = gFncSNAME_Nm_Get(6, dROW("GSIZE"))
                                gItemData.strSUB2 = gFncSNAME_Nm_Get(8, dROW("GCOLOR"))
                            Case 2
                                gItemData.strSUB1 = gFncSNAME_Nm_Get(6, dROW("GSIZE"))
                                gItemData.strSUB2 = dROW("GCOLORNM")
                            Case 3
                                gItemData.strSUB1 = dROW("GSIZENM")
                                gItemData.strSUB2 = gFncSNAME_Nm_Get(8, dROW("GCOLOR"))
                            Case 4
                                gItemData.strSUB1 = dROW("GSIZENM")
                                gItemData.strSUB2 = dROW("GCOLORNM")
                        End Select
                    End If
                End If

        End Select

        ' The same count feeds both the per-store and the all-store pass.
        gItemData.decKyaku = dROW("KYAKU_KSUU")

        'gdtbkyaku　更新  店舗
        If gblnItemTenpo Then
            ObjKey(0) = gItemData.intTenpo
            ObjKey(1) = gItemData.intMaker
            ObjKey(2) = gItemData.strHinban
            ObjKey(3) = gItemData.strSUB1
            ObjKey(4) = gItemData.strSUB2

            ' Find returns Nothing when no row has this key, which sends the count to the insert
            ' path.
            drowFind = gdtbkyaku.Rows.Find(ObjKey)
            If drowFind Is Nothing Then
                Call subKyaku_Insert(int期間)
            Else
                Call subKyaku_Update(int期間, drowFind)
            End If

            '店舗合計  店舗のみの時に集計
            If int期間 = 1 And intType = 3 Then
                ' The store total is keyed on store alone. It is built only from period 1
                ' store-level rows, so each source row is counted once per store.
                ObjKeyTen(0) = gItemData.intTenpo

                drowFind = gdtbTenpo.Rows.Find(ObjKeyTen)
                If drowFind Is Nothing Then
                    Call subKyakuTenpoTotal_Insert()
                Else
                    Call subKyakuTenpoTotal_Update(drowFind)
                End If
            End If
        End If

        '※店舗選択の場合は上でやっていたが、CNTで以下を何度も処理するより上でやった方が処理性能が上がっていた
        '　効率化の為、下の処理も上でやった方が良いと思われます
        '　但し、下の処理を使用していた為の不具合もある為、慎重に対応して下さい
        'gdtbkyaku　更新　全店
        If gblnAllTenpo Then
            ' 99999 replaces the store while keeping the other key parts, so equal keys from
            ' different stores add into one row. This must follow the per-store pass, and
            ' gItemData keeps 99999 after the call.
            gItemData.intTenpo = 99999

            ObjKey(0) = gItemData.intTenpo
            ObjKey(1) = gItemData.intMaker
            ObjKey(2) = gItemData.strHinban
            ObjKey(3) = gItemData.strSUB1
            ObjKey(4) = gItemData.strSUB2

            drowFind = gdtbkyaku.Rows.Find(ObjKey)
            If drowFind Is Nothing Then
                Call subKyaku_Insert(int期間)
            Else
                Call subKyaku_Update(int期間, drowFind)
            End If

            '店舗合計  店舗のみの時に集計
            If int期間 = 1 And intType = 3 Then
                ObjKeyTen(0) = gItemData.intTenpo

                drowFind = gdtbTenpo.Rows.Find(ObjKeyTen)
                If drowFind Is Nothing Then
                    Call subKyakuTenpoTotal_Insert()
                Else
                    Call subKyakuTenpoTotal_Update(drowFind)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the row with its five key columns, sets the amount through subKyaku_Update, and only
    ''' then adds the row to the table.
    ''' </summary>
    Private Sub subKyaku_Insert(ByVal int期間 As Integer)

        Dim drowINS As DataRow

        '処理わけ
        '＊更新（Find）の場合

        '＊DataRow追加の場合
        '*************************
        'if gDrowで追加   ※
        '*************************
        drowINS = gdtbkyaku.NewRow()

        '**************キー項目*******************
        drowINS("TENPO") = gItemData.intTenpo
        drowINS("MAKER") = gItemData.intMaker
        drowINS("HINBAN") = gItemData.strHinban
        drowINS("SUB1") = gItemData.strSUB1
        drowINS("SUB2") = gItemData.strSUB2

        'データ項目
        Call subKyaku_Update(int期間, drowINS)  'Update

        '*****DataRowへ項目追加処理***** ※
        gdtbkyaku.Rows.Add(drowINS)

    End Sub

    ''' <summary>
    ''' Adds gItemData.decKyaku to the column for the given period; any other period changes
    ''' nothing. CDec fails on DBNull, so new rows need a numeric default in these columns. Example:
    ''' D_KYAKU 10 plus a count of 3 gives 13.
    ''' </summary>
    Private Sub subKyaku_Update(ByVal int期間 As Integer, ByVal rowFind As DataRow)

        Select Case int期間
            Case 1
                rowFind("D_KYAKU") = CDec(rowFind("D_KYAKU")) + gItemData.decKyaku
                ' D_FLAG marks rows that received period 1 data; period 2 additions leave it
                ' unchanged.
                rowFind("D_FLAG") = 1

            Case 2
                rowFind("ZD_KYAKU") = CDec(rowFind("ZD_KYAKU")) + gItemData.decKyaku

        End Select

    End Sub

    '店舗合計項目追加処理
    Private Sub subKyakuTenpoTotal_Insert()

        ' Builds a store-total row keyed only on TENPO, sets its amount through the shared add
        ' routine, then adds it to gdtbTenpo.
        Dim drowINS As DataRow

        '処理わけ
        '＊更新（Find）の場合

        '＊DataRow追加の場合
        '*************************
        'if gDrowで追加   ※
        '*************************
        drowINS = gdtbTenpo.NewRow()

        '**************キー項目*******************
        drowINS("TENPO") = gItemData.intTenpo

        'データ項目
        Call subKyakuTenpoTotal_Update(drowINS)  'Update

        '*****DataRowへ項目追加処理***** ※
        gdtbTenpo.Rows.Add(drowINS)

    End Sub

    '店舗合計項目加算処理
    Private Sub subKyakuTenpoTotal_Update(ByVal rowFind As DataRow)
        ' Uses the same accumulation as subKyaku_Update, but only for D_KYAKU.
        rowFind("D_KYAKU") = CDec(rowFind("D_KYAKU")) + gItemData.decKyaku
    End Sub

End Class
