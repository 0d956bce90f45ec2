Imports H2242MT

''' <summary>Job 5 (F8 ＣＳＶ) and the rules the data fetch rests on.</summary>
Public Class CsvTests

    ''' <summary>
    ''' The single output path that every F8 in this class writes to, unless a test passes another
    ''' path to fncF8.
    ''' </summary>
    Private ReadOnly strCSV As String = Path.Combine(strOutDir, "out.csv")

    ''' <summary>Sets the screen, presses F8 with the save dialog answering strSaveAs, then F1.</summary>
    Private Function fncF8(ByVal subSet As Action(Of Frmプリント範囲.mFrmプリント範囲), Optional ByVal strSaveAs As String = "") As String
        ' strSaveAs is the path the test's save dialog answers with. An empty argument falls back
        ' to strCSV, and so does Nothing, because VB compares Nothing equal to "".
        TestCommDB.strSaveAs = If(strSaveAs = "", strCSV, strSaveAs)
        Dim strMsg As String = Nothing
        ' The November 2026 range is set before subSet runs, so a test can override it. The
        ' message is read right after F8 and before F1 is pressed.
        fncRun(Sub(frm)
                   frm.txt日付From.Text = "2026/11/01"
                   frm.txt日付To.Text = "2026/11/30"
                   If subSet IsNot Nothing Then subSet(frm)
                   subKey(frm, 8)
                   strMsg = fncMsg(frm)
                   subKey(frm, 1)
               End Sub)
        Return strMsg
    End Function

    Private Function fncLine(ByVal strStart As String) As String()
        ' Single throws unless exactly one CSV line starts with strStart, so the prefix must pick
        ' out exactly one row.
        Return fncCSV(strCSV).Single(Function(s) s.StartsWith(strStart)).Split(","c)
    End Function

    <Fact>
    Public Sub F8_WritesTheCsvAndRemembersTheFolder()
        subPrepare()
        Dim strMsg As String = fncF8(Nothing)
        Dim strLine() As String = fncCSV(strCSV)
        Assert.Equal("ＣＳＶ書出しが終了しました。", strMsg)
        Assert.Equal("品番詳細別売上詳細表(H2242MT)", strLine(0))
        Assert.Equal("品番詳細別売上詳細表(期間)(H2242MT)", strLine(1))
        Assert.StartsWith("店舗,店舗名称,ブランド,ブランド名称,品番,品番名称,カラー,カラー名称,サイズ,サイズ名称,売上数量＿売上数量,", strLine(2))
        ' 27 commas means the header has 28 columns.
        Assert.Equal(27, strLine(2).Split(","c).Length - 1)
        ' Store 1, A-001 white M: receipts 1001 (1) and 1002 (2) against 1 unit a year earlier; store 1 sold 6 units to 3 receipts.
        Assert.Contains("1,本店,100,ブランドＡ,A-001,ワンピース,1,ホワイト,2,M,3,1.5,50.00,300.00,2,66.67,200.00,29400,9800,19600,53.55,0,309.47,14700,50.00,54.85,326.67,", strLine)
        ' All stores: store 1 and store 2 (receipt 2001) together.
        Assert.Contains(",店舗合計,100,ブランドＡ,A-001,ワンピース,1,ホワイト,2,M,4,1.3,36.36,400.00,3,42.86,300.00,39200,9800,30153,29.14,0,412.63,19600,50.00,31.77,435.56,", strLine)
        ' Sold only a year earlier: every figure with a zero divisor is 0.
        Assert.Contains("3,郊外店,200,ブランドＢ,B-001,ジャケット,3,ネイビー,3,L,0,0.0,0.00,0.00,0,0.00,0.00,0,0,0,0.00,0,0.00,0,0.00,0.00,0.00,", strLine)
        ' The file has 3 heading lines (two titles and the column header), then 9 per-store rows
        ' and 8 all-store rows. These match the counts that PrintStores_PerStoreAndAllStoreRows
        ' checks.
        Assert.Equal(3 + 9 + 8, strLine.Length)
        ' After a successful export, the folder of the written file is stored in the ini's last
        ' CSV path.
        Assert.Equal(strOutDir, fncIni().XmlCSV_WRITE_PATHLast)
    End Sub

    <Theory>
    <InlineData(1, "1,ホワイト,", 4, 2)>
    <InlineData(2, "2,M,", 4, 3)>
    <InlineData(3, "1,ホワイト,2,M,", 3, 2)>
    <InlineData(4, "2,M,1,ホワイト,", 3, 2)>
    <InlineData(2, "M寸,", 4, 3, "UPDATE SNAME SET VALUE1 = 1 WHERE MAIN = 999 AND SUB = 50;")>
    <InlineData(2, "2,M,", 4, 3, "UPDATE SNAME SET VALUE1 = 1 WHERE MAIN = 999 AND SUB = 49;")>
    Public Sub DetailModes_GiveTheirColumnsAndCustomers(ByVal intMode As Integer, ByVal strKey As String, ByVal intKosu As Integer, ByVal intKyaku As Integer, Optional ByVal strSQL As String = "")
        ' The sales lines' size name differs from the size master's, so each size type must key its customers alike.
        subPrepare(strSQL & "UPDATE URIAGE SET SIZENM = 'M寸' WHERE SIZE = 2;")
        ' The detail mode is chosen by position: radio intMode is child intMode-1 of the "詳細項目"
        ' group box. This depends on the order of the group's controls.
        fncF8(Sub(frm) CType(frm.Controls.OfType(Of GroupBox).Single(Function(g) g.Text = "詳細項目").Controls(intMode - 1), RadioButton).Checked = True)
        Dim strItem() As String = fncLine("1,本店,100,ブランドＡ,A-001,ワンピース," & strKey)
        ' intFigure is the index of the first figure, the quantity. Take strKey "1,ホワイト,": it
        ' splits into 3 parts, counting the empty one after the trailing comma. That gives 6+3-1 =
        ' 8, so columns 0-7 are keys. For "M寸," the result is 7, with the size name as the only
        ' key column.
        Dim intFigure As Integer = 6 + strKey.Split(","c).Length - 1
        ' Each row has 18 figures, so there are 17 commas after the quantity.
        Assert.Equal(intFigure + 17, strItem.Length - 1)
        Assert.Equal(CStr(intKosu), strItem(intFigure))
        ' The customer count sits four figures after the quantity. In the first Fact's row,
        ' "3,1.5,50.00,300.00,2" has 3 units and 2 customers.
        Assert.Equal(CStr(intKyaku), strItem(intFigure + 4))
    End Sub

    <Theory>
    <InlineData(True, False)>
    <InlineData(False, True)>
    Public Sub PrintStores_PerStoreAndAllStoreRows(ByVal blnTenpo As Boolean, ByVal blnAll As Boolean)
        subPrepare()
        fncF8(Sub(frm)
                  frm.chk1_1.Checked = blnTenpo
                  frm.chk1_2.Checked = blnAll
              End Sub)
        Dim strRow() As String = fncCSV(strCSV).Skip(3).ToArray
        ' The data rows start after the 3 heading lines. A row that does not start with ",店舗合計,"
        ' counts as a per-store row.
        Assert.Equal(If(blnTenpo, 9, 0), strRow.Count(Function(s) Not s.StartsWith(",店舗合計,")))
        Assert.Equal(If(blnAll, 8, 0), strRow.Count(Function(s) s.StartsWith(",店舗合計,")))
    End Sub

    <Fact>
    Public Sub DoNotShow_HidesRowsWithoutCurrentCustomers()
        subPrepare()
        fncF8(Sub(frm) frm.chk3_1.Checked = True)
        Dim strRow() As String = fncCSV(strCSV)
        Assert.DoesNotContain(strRow, Function(s) s.StartsWith("3,郊外店,200,"))
        Assert.Contains(strRow, Function(s) s.StartsWith("3,郊外店,100,"))
    End Sub

    ''' <summary>The period radio against the sample's quantities of all stores, now and a year earlier.</summary>
    <Theory>
    <InlineData(1, "2026/11/02", 0, 2, 0)>
    <InlineData(2, "2026/11/05", 0, 5, 3)>
    <InlineData(3, "2026/11/15", 0, 11, 5)>
    <InlineData(3, "2026/11/12", 10, 4, 2)>
    <InlineData(4, "2026/11/15", 0, 11, 5)>
    <InlineData(5, "2026/11/15", 0, 12, 6)>
    <InlineData(6, "2026/11/10", 0, 6, 2)>
    Public Sub PeriodRadio_FetchesItsRangeAndTheYearBefore(ByVal intPeriod As Integer, ByVal strBase As String, ByVal intSime As Integer, ByVal intNow As Integer, ByVal intBefore As Integer)
        ' intSime is written to SIME in every SYSTM row before the form runs.
        subPrepare("UPDATE SYSTM SET SIME = " & intSime & ";")
        fncF8(Sub(frm)
                  ' The period is chosen by position, as child intPeriod-1 of the "期間指定" group
                  ' box. The base date then goes into the From box.
                  CType(frm.Controls.OfType(Of GroupBox).Single(Function(g) g.Text = "期間指定").Controls(intPeriod - 1), RadioButton).Checked = True
                  frm.txt日付From.Text = strBase
              End Sub, Nothing)
        ' This sums only the gdtbMain rows whose TENPO is 99999: D_KOSU for the chosen range and
        ' ZD_KOSU for the year before. For example, period 3 from 2026/11/15 with SIME 0 gives 11
        ' and 5. From 2026/11/12 with SIME 10 it gives 4 and 2.
        Dim rowAll = gdtbMain.Rows.Cast(Of DataRow).Where(Function(r) CInt(r("TENPO")) = 99999)
        Assert.Equal(intNow, rowAll.Sum(Function(r) CDec(r("D_KOSU"))))
        Assert.Equal(intBefore, rowAll.Sum(Function(r) CDec(r("ZD_KOSU"))))
    End Sub

    <Fact>
    Public Sub ErrorPaths_Condition17_NoData15_Cancel21()
        subPrepare()
        Dim strMsg As New List(Of String)
        fncRun(Sub(frm)
                   TestCommDB.strSaveAs = strCSV
                   ' An impossible date makes the first F8 report the condition error.
                   frm.txt日付From.Text = "2026/13/45"
                   subKey(frm, 8)
                   strMsg.Add(fncMsg(frm))
                   ' A 2020 range has no sales. The no-data text ends up in lstMessage, checked
                   ' below, and no file is written.
                   frm.txt日付From.Text = "2020/01/01"
                   frm.txt日付To.Text = "2020/01/31"
                   subKey(frm, 8)
                   Assert.False(File.Exists(strCSV))
                   ' With no answer from the save dialog, the third F8 is expected to report that
                   ' the export was stopped.
                   TestCommDB.strSaveAs = Nothing
                   frm.txt日付From.Text = "2026/11/01"
                   frm.txt日付To.Text = "2026/11/30"
                   subKey(frm, 8)
                   strMsg.Add(fncMsg(frm))
                   subKey(frm, 1)
               End Sub)
        Assert.Equal({"入力された条件に誤りがあります。", "ＣＳＶ書出しを中止しました。"}, strMsg)
        Assert.Contains(lstMessage, Function(s) s.Contains("該当するデータがありません。"))
        ' None of the three presses may leave a CSV behind.
        Assert.False(File.Exists(strCSV))
    End Sub

    ''' <summary>Other-name 999/330 VALUE1 = 1: the rows grouped by supplier, with the 品番 names found under the supplier.</summary>
    <Fact>
    Public Sub SupplierSwitch_GroupsBySupplierWithItemNames()
        subPrepare("UPDATE SNAME SET VALUE1 = 1 WHERE MAIN = 999 AND SUB = 330;")
        ' The form is run once and closed with F1 before subDefEdit rewrites the "仕入先*:" line's
        ' 0000 field to 0001.
        fncRun(Sub(frm) subKey(frm, 1))
        subDefEdit(Function(s) s.Replace("仕入先*:     ,0000,", "仕入先*:     ,0001,"))
        fncF8(Nothing)
        Dim strLine() As String = fncCSV(strCSV)
        Assert.Contains(strLine, Function(s) s.StartsWith("1,本店,501,東京商事,A-001,ワンピース,1,ホワイト,2,M,3,"))
        Assert.Contains(strLine, Function(s) s.StartsWith("2,駅前店,502,大阪繊維,B-001,ジャケット,"))
    End Sub

    ''' <summary>Filters: store From/To, brand with ToTxtFlag 0 (From alone), a fixed processing store.</summary>
    <Theory>
    <InlineData("店舗", "2", "2", 1, 99999, 0, "2")>
    <InlineData("ブランド", "100", "200", 0, 99999, 2, "100")>
    <InlineData("ブランド", "100", "200", 1, 99999, 2, "100,200")>
    <InlineData("店舗", "0", "99999", 1, 1, 0, "1")>
    Public Sub Filters_LimitTheRows(ByVal strItem As String, ByVal strFrom As String, ByVal strTo As String, ByVal intToTxt As Integer,
                                    ByVal intStore As Integer, ByVal intColumn As Integer, ByVal strCodes As String)
        subPrepare(subIni:=Sub(ini) ini.Xml処理店舗 = CStr(intStore))
        fncRun(Sub(frm) subKey(frm, 1))
        ' The pattern captures the item's name field and the ten fields after it. The digits that
        ' follow are replaced by eight zeros plus intToTxt, so intToTxt 1 becomes "000000001".
        subDefEdit(Function(s) Text.RegularExpressions.Regex.Replace(s, "(" & strItem & "[^,]*,(?:[^,]*,){10})\d+", "${1}00000000" & intToTxt))
        fncF8(Sub(frm)
                  ' Store filters use the store boxes; any other item uses the brand (メーカー) boxes.
                  Dim txtFrom As TextBox = If(strItem = "店舗", frm.txt店舗From, frm.txtメーカーFrom)
                  Dim txtTo As TextBox = If(strItem = "店舗", frm.txt店舗To, frm.txtメーカーTo)
                  txtFrom.Text = strFrom
                  txtTo.Text = strTo
                  ' All-store rows are turned off, so only per-store rows reach the comparison.
                  frm.chk1_2.Checked = False
              End Sub)
        ' This takes the distinct codes of column intColumn from the data rows, sorted as strings
        ' and joined. Brand 100-200 gives "100" with ToTxtFlag 0 and "100,200" with 1. A fixed
        ' processing store 1 narrows stores 0-99999 to "1".
        Assert.Equal(strCodes, String.Join(",", fncCSV(strCSV).Skip(3).Select(Function(s) s.Split(","c)(intColumn)).Distinct().OrderBy(Function(c) c)))
    End Sub

End Class
