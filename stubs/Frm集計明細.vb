' Stand-in for the maker's aggregation form (gFrm集計明細): ShowDialog runs one grouped query over
' the sales lines of the stand-in database into gudtOutTable_1, with the filters, groups and free
' lists that the caller set in its parameters.
Namespace Frm集計明細

    Public Structure udtPara基本
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
        ''' <summary>The grouping order (0 first); -1 not grouped.</summary>
        Public intGroup As Integer
    End Structure

    Public Structure udtPara取得
        Public blnGetFlag As Boolean
    End Structure

    Public Structure udtParaヒント
        Public strHinto As String
    End Structure

    Public Class mFrm集計明細
        Inherits Form

        ''' <summary>The sales-line column of each parameter number; the output column is "G" and the name.</summary>
        Private Shared mstrCol() As String = {"", "URDATE", "", "TENPO", "DAIBUN", "BUNRUI", "BUMON", "SIIRE", "MAKER", "CLASS", "SHOHIN",
            "TANTO", "TOKUI", "KYAKUSO", "", "", "", "", "", "ITAKU", "REGI", "", "", "", "", "", "HINBAN", "COLOR", "SIZE", "KISETU",
            "", "", "COLORNM", "SIZENM", "", "", "", "", "", "", ""}

        Public gPara基本(40) As udtPara基本
        Public gPara取得(60) As udtPara取得
        Public gPara明細(20) As udtPara取得
        Public gParaヒント(10) As udtParaヒント
        Public gintDataTableNo As Integer
        Public gintBaraType As Integer
        Public gblnFrmDisp As Boolean
        Public gintTanaDate As Integer
        Public gstrHINBANFrom As String = ""
        Public gstrHINBANTo As String = ""
        Public gcnnMate As SqliteConnection
        Public gudtOutTable_1 As New DataTable

        Public mudtTENPO_SET(-1) As Integer
        Public mintTENPO_Free_MAX As Integer
        Public mblnTenpoFree As Boolean
        Public mudtBUMON_SET(-1) As Integer
        Public mintBUMON_Free_MAX As Integer
        Public mblnBumonFree As Boolean
        Public mudtSIIRE_SET(-1) As Integer
        Public mintSIIRE_Free_MAX As Integer
        Public mblnSiireFree As Boolean
        Public mudtMAKER_SET(-1) As Integer
        Public mintMAKER_Free_MAX As Integer
        Public mblnMakerFree As Boolean
        Public mudtKISETU_SET(-1) As Integer
        Public mintKISETU_Free_MAX As Integer
        Public mblnKisetuFree As Boolean

        Public Sub New()
            subPara_new()
        End Sub

        ''' <summary>Every parameter back to no filter, no group, nothing fetched, no free list.</summary>
        Public Sub subPara_new()
            For i As Integer = 0 To 40
                gPara基本(i) = New udtPara基本
            Next
            sub基本Group_new()
            sub取得_new()
            sub明細_new()
            For i As Integer = 0 To 10
                gParaヒント(i).strHinto = ""
            Next
            gstrHINBANFrom = ""
            gstrHINBANTo = ""
            mblnTenpoFree = False
            mblnBumonFree = False
            mblnSiireFree = False
            mblnMakerFree = False
            mblnKisetuFree = False
        End Sub

        Public Sub sub取得_new()
            ReDim gPara取得(60)
        End Sub

        Public Sub sub明細_new()
            ReDim gPara明細(20)
        End Sub

        Public Sub sub基本Group_new()
            For i As Integer = 0 To 40
                gPara基本(i).intGroup = -1
            Next
        End Sub

        ''' <summary>A new, empty output table for the next grouping.</summary>
        Public Sub subGroup_new()
            gudtOutTable_1 = New DataTable
        End Sub

        ''' <summary>Runs the grouped query into gudtOutTable_1.</summary>
        Public Shadows Function ShowDialog() As DialogResult
            ' Unlike Windows Forms' ShowDialog, which shows the form modally and returns the
            ' user's choice, this stub opens no window; it runs the grouped query straight away,
            ' fills gudtOutTable_1 and always returns DialogResult.OK.
            Dim lstGroup As New List(Of Integer)
            For i As Integer = 1 To 40
                If gPara基本(i).intGroup >= 0 And mstrCol(i) <> "" Then lstGroup.Add(i)
            Next
            lstGroup.Sort(Function(a, b) gPara基本(a).intGroup.CompareTo(gPara基本(b).intGroup))

            Dim lstPara As New List(Of Object)
            Dim strWhere As String = "1 = 1"
            For i As Integer = 1 To 40
                If Not gPara基本(i).blnWhereFlag Or mstrCol(i) = "" Then Continue For
                Dim intFree() As Integer = fncFreeList(i)
                If intFree IsNot Nothing Then
                    Dim strIn As New List(Of String)
                    For Each intCd As Integer In intFree
                        strIn.Add("@p" & lstPara.Count)
                        lstPara.Add(intCd)
                    Next
                    strWhere &= If(strIn.Count = 0, " AND 1 = 0", " AND urtzm." & mstrCol(i) & " IN (" & String.Join(", ", strIn) & ")")
                Else
                    strWhere &= " AND urtzm." & mstrCol(i) & " BETWEEN @p" & lstPara.Count & " AND @p" & lstPara.Count + 1
                    If i = 26 Then
                        lstPara.Add(gstrHINBANFrom)
                        lstPara.Add(gstrHINBANTo)
                    Else
                        lstPara.Add(gPara基本(i).lngFrom)
                        lstPara.Add(gPara基本(i).lngTo)
                    End If
                End If
            Next

            Dim strSelect As String = ""
            Dim strGroup As String = ""
            For Each i As Integer In lstGroup
                strSelect &= "urtzm." & mstrCol(i) & " AS G" & mstrCol(i) & ", "
                strGroup &= If(strGroup = "", "", ", ") & "urtzm." & mstrCol(i)
            Next
            Dim strSQL As String = "SELECT " & gParaヒント(4).strHinto & strSelect &
                "SUM(urtzm.KOSU) AS URIALL_KOSU, SUM(urtzm.URKEI) AS URIALL_URKEI, SUM(urtzm.NEBIKI) AS URIALL_UNEBIK, " &
                "SUM(urtzm.SORI) AS URIALL_SORI, COUNT(DISTINCT urtzm.TENPO || '-' || urtzm.DENNO) AS KYAKU_KSUU " &
                "FROM URIAGE urtzm WHERE " & strWhere &
                If(strGroup = "", " HAVING COUNT(*) > 0", " GROUP BY " & strGroup & " ORDER BY " & strGroup)
            gudtOutTable_1 = CommDB.fncSQL_Table(gcnnMate, strSQL, lstPara.ToArray)
            Return DialogResult.OK
        End Function

        ''' <summary>The ticked codes of parameter i when its free list is in use, else Nothing.</summary>
        Private Function fncFreeList(ByVal i As Integer) As Integer()
            Select Case True
                Case i = 3 And mblnTenpoFree : Return mudtTENPO_SET.Take(mintTENPO_Free_MAX).ToArray
                Case i = 6 And mblnBumonFree : Return mudtBUMON_SET.Take(mintBUMON_Free_MAX).ToArray
                Case i = 7 And mblnSiireFree : Return mudtSIIRE_SET.Take(mintSIIRE_Free_MAX).ToArray
                Case i = 8 And mblnMakerFree : Return mudtMAKER_SET.Take(mintMAKER_Free_MAX).ToArray
                Case i = 29 And mblnKisetuFree : Return mudtKISETU_SET.Take(mintKISETU_Free_MAX).ToArray
            End Select
            Return Nothing
        End Function

    End Class

End Namespace
