Imports H2242MT
Imports PdfSharp.Pdf.IO

''' <summary>Jobs 2-4 (F5 preview, F6 print, F7 PDF) and the report's rules.</summary>
Public Class ReportTests

    ''' <summary>
    ''' The texts each preview page draws before its first detail row; fncRows skips them.
    ''' </summary>
    Private Const HEAD_ITEMS As Integer = 34
    ''' <summary>
    ''' Today's log under the start-up folder; the report jobs append the lines the tests look for.
    ''' </summary>
    Private ReadOnly strLog As String = Path.Combine(strAppDir, "LOG", "LOG_" & Format(Now, "yyyyMMdd") & ".log")

    Private Sub subPrepareReport(Optional ByVal strSQL As String = "", Optional ByVal subIni As Action(Of CommDB.cls初期設定) = Nothing)
        subPrepare(strSQL, subIni)
        ' Deleted so that each test reads only the log lines its own run wrote.
        If File.Exists(strLog) Then File.Delete(strLog)
    End Sub

    ''' <summary>F5 (and F8 when strCSV is given): the texts of the preview's pages.</summary>
    Private Function fncPreview(ByVal subSet As Action(Of Frmプリント範囲.mFrmプリント範囲), Optional ByVal strCSV As String = Nothing) As List(Of String())
        ' Stays Nothing when the preview has no pages, and fncRows would then fail on it.
        Dim lstPage As List(Of String()) = Nothing
        ' Nothing makes any save dialog cancel, so F8 writes nothing unless a path is given.
        TestCommDB.strSaveAs = strCSV
        fncRun(Sub(frm)
                   frm.txt日付From.Text = "2026/11/01"
                   frm.txt日付To.Text = "2026/11/30"
                   If subSet IsNot Nothing Then subSet(frm)
                   subKey(frm, 5)
                   ' F8 right after F5 writes the CSV for the same conditions, so the test can
                   ' compare it with the preview.
                   If strCSV IsNot Nothing Then subKey(frm, 8)
                   subKey(frm, 1)
               End Sub,
               Function(dlg)
                   Dim frmRpt As mFrmRptPrint = TryCast(dlg, mFrmRptPrint)
                   If frmRpt Is Nothing Then Return False
                   ' An empty preview is still handled (True), but nothing is read from it.
                   If frmRpt.Viewer1.Document Is Nothing OrElse frmRpt.Viewer1.Document.Pages.Count = 0 Then Return True
                   lstPage = frmRpt.Viewer1.Document.Pages.Select(Function(p) p.Texts.ToArray).ToList
                   ' Closing the viewer gives control back to the screen so the remaining keys
                   ' run.
                   frmRpt.Close()
                   Return True
               End Function)
        Return lstPage
    End Function

    ''' <summary>The detail rows of the pages, 25 texts a row.</summary>
    Private Function fncRows(ByVal lstPage As List(Of String())) As List(Of String())
        ' Each page yields (texts − 34) \ 25 rows: a page of 34 + 3 × 25 = 109 texts gives three
        ' rows of 25, and a remainder under 25 is dropped.
        Return lstPage.SelectMany(Function(p) Enumerable.Range(0, (p.Length - HEAD_ITEMS) \ 25).Select(Function(i) p.Skip(HEAD_ITEMS + i * 25).Take(25).ToArray)).ToList
    End Function

    <Fact>
    Public Sub F5_PreviewShowsTheCsvRowsWithAHeader()
        subPrepareReport()
        Dim strCSV As String = Path.Combine(strOutDir, "out.csv")
        Dim lstPage As List(Of String()) = fncPreview(Nothing, strCSV)
        Assert.Single(lstPage)
        Assert.Contains("品番詳細別売上詳細表", lstPage(0))
        Assert.Contains("(期間)  2026/11/01 ～ 2026/11/30", lstPage(0))
        Assert.Contains(lstPage(0), Function(s) s.StartsWith("H2242MT  Ver "))
        Assert.Contains("頁 1", lstPage(0))
        Dim strCsvRow As String()() = fncCSV(strCSV).Skip(3).Select(Function(s) s.Split(","c)).ToArray
        Dim lstRow As List(Of String()) = fncRows(lstPage)
        Assert.Equal(strCsvRow.Length, lstRow.Count)
        For i As Integer = 0 To lstRow.Count - 1
            Dim c() As String = strCsvRow(i)
            ' A printed row is CSV columns 0–5, 7, 9 and 10–26, 25 texts in all; CSV columns 6 and
            ' 8 are not printed.
            Assert.Equal(c.Take(6).Concat({c(7), c(9)}).Concat(c.Skip(10).Take(17)), lstRow(i))
        Next
        ' The preview writes a log line with the document serial and the staff number.
        Assert.Contains("品番詳細別売上詳細表プレビュー ,文書管理連番 :00000001,担当者 : 1", File.ReadAllText(strLog))
    End Sub

    <Fact>
    Public Sub F6_PrintsEveryPageToTheSettingsPrinter()
        ' The settings printer is set to "PDF", and the test expects that print to arrive as a PDF
        ' file in the user's PDF folder.
        subPrepareReport(subIni:=Sub(ini) ini.Xmlプリンター = "PDF")
        Dim strDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' One second earlier, so that a file written in the same second as the start still counts
        ' as new.
        Dim dtmStart As Date = Now.AddSeconds(-1)
        Dim strMsg As String = Nothing
        fncRun(Sub(frm)
                   frm.txt日付From.Text = "2026/11/01"
                   subKey(frm, 6)
                   strMsg = fncMsg(frm)
                   subKey(frm, 1)
               End Sub)
        Assert.Equal("印刷が終了しました。", strMsg)
        Dim strPrinted As String = Nothing
        ' Polls for up to 60 × 0.5 s = 30 s, because the printed file may appear after the end
        ' message.
        For i As Integer = 1 To 60
            If Directory.Exists(strDir) Then strPrinted = Directory.GetFiles(strDir, "*.pdf").FirstOrDefault(Function(f) File.GetLastWriteTime(f) >= dtmStart)
            If strPrinted IsNot Nothing Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.NotNull(strPrinted)
        Assert.Equal(1, PdfReader.Open(strPrinted, PdfDocumentOpenMode.Import).PageCount)
        Assert.Contains("品番詳細別売上詳細表即印字 ,文書管理連番 :00000001", File.ReadAllText(strLog))
    End Sub

    <Fact>
    Public Sub F7_WritesThePdf_CancelWritesNothing()
        subPrepareReport()
        Dim strPDF As String = Path.Combine(strOutDir, "out.pdf")
        Dim strMsg As New List(Of String)
        fncRun(Sub(frm)
                   frm.txt日付From.Text = "2026/11/01"
                   ' The first F7 meets a cancelled save dialog, so it must report cancellation
                   ' and write no file; the second F7 gets a path.
                   TestCommDB.strSaveAs = Nothing
                   subKey(frm, 7)
                   strMsg.Add(fncMsg(frm))
                   Assert.False(File.Exists(strPDF))
                   TestCommDB.strSaveAs = strPDF
                   subKey(frm, 7)
                   strMsg.Add(fncMsg(frm))
                   subKey(frm, 1)
               End Sub)
        Assert.Equal({"ＰＤＦ書出しを中止しました。", "ＰＤＦ書出しが終了しました。"}, strMsg)
        Assert.Equal(1, PdfReader.Open(strPDF, PdfDocumentOpenMode.Import).PageCount)
        Assert.Contains("品番詳細別売上詳細表ＰＤＦ ,文書管理連番 :00000001", File.ReadAllText(strLog))
    End Sub

    <Fact>
    Public Sub Report_SkipsHiddenRowsAndKeepsStoreTotals()
        subPrepareReport()
        ' With chk3_1 ticked, store 3's rows for maker 200 vanish while its maker 100 rows stay.
        Dim lstRow As List(Of String()) = fncRows(fncPreview(Sub(frm) frm.chk3_1.Checked = True))
        Assert.DoesNotContain(lstRow, Function(r) r(0) = "3" And r(2) = "200")
        Assert.Contains(lstRow, Function(r) r(0) = "3" And r(2) = "100")
        ' Seven store-total rows remain, each with a blank column 0 and "店舗合計" in column 1.
        Assert.Equal(7, lstRow.Where(Function(r) r(0) = "" And r(1) = "店舗合計").Count)
    End Sub

    <Fact>
    Public Sub Report_BreaksPagesWithTheHeaderOnEach()
        ' Forty extra sales lines, X-001 to X-040, for store 1 on 2026/11/25, enough to push the
        ' report onto three pages.
        subPrepareReport("WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i < 40) " &
                         "INSERT INTO URIAGE (KAISYA,TENPO,URDATE,DENNO,BUMON,SIIRE,MAKER,HINBAN,COLOR,SIZE,COLORNM,SIZENM,KISETU,KOSU,URKEI,NEBIKI,SORI) " &
                         "SELECT 1, 1, 20261125, 5000 + i, 10, 501, 100, printf('X-%03d', i), 1, 1, 'WH', 'S', 2, 1, 1000, 0, 500 FROM n;")
        Dim lstPage As List(Of String()) = fncPreview(Nothing)
        Assert.Equal(3, lstPage.Count)
        For i As Integer = 0 To lstPage.Count - 1
            ' The title is the first text on every page, which shows that the header repeats after
            ' each break.
            Assert.Equal("品番詳細別売上詳細表", lstPage(i)(0))
            Assert.Contains("頁 " & (i + 1), lstPage(i))
        Next
        Dim lstRow As List(Of String()) = fncRows(lstPage)
        ' Every row of the result table is printed exactly once across the pages.
        Assert.Equal(gdtbMain.Rows.Count, lstRow.Count)
        ' The first eight columns are distinct in every row, so no row repeats across a page
        ' break.
        Assert.Equal(lstRow.Count, lstRow.Select(Function(r) String.Join(",", r.Take(8))).Distinct().Count())
    End Sub

End Class
