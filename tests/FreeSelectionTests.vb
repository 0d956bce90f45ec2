Imports H2242MT

''' <summary>Job 8: items whose definition flag is 10 are chosen from lists of ticks.</summary>
Public Class FreeSelectionTests

    Private ReadOnly strCSV As String = Path.Combine(strOutDir, "out.csv")

    ''' <summary>Store, department, supplier, brand and season switched to flag 10; the lists ticked by fncTick.</summary>
    Private Function fncRunFree(ByVal fncTick As Func(Of Form, Integer())) As Integer()()
        ' Stays Nothing if F8 is never reached, and the caller then gets Nothing back.
        Dim intSet As Integer()() = Nothing
        subPrepare()
        ' A first run that only presses F1, so the program writes its default screen definition
        ' for subDefEdit to rewrite.
        fncRun(Sub(frm) subKey(frm, 1))
        subDefEdit(Function(s)
                       For Each strItem As String In {"店舗コード*:   ", "部門*:      　 ", "仕入先*:     ", "ブランド*: ", "シーズン*: 　　"}
                           ' For each label followed by a comma, the four digits after it become
                           ' 0010, e.g. "ブランド*: ,0001," turns into "ブランド*: ,0010,"; the labels
                           ' must match the file's spacing exactly, and Escape keeps their "*"
                           ' from acting as a regex quantifier.
                           s = Text.RegularExpressions.Regex.Replace(s, "(" & Text.RegularExpressions.Regex.Escape(strItem) & ",)\d{4}", "${1}0010")
                       Next
                       Return s
                   End Function)
        ' The F8 save dialog answers with this path, so the query's CSV lands where the test reads
        ' it.
        TestCommDB.strSaveAs = strCSV
        fncRun(Sub(frm)
                   ' Any selection list the screen opens during these calls or during F8 goes to
                   ' the dialog function below, which ticks the rows fncTick chooses.
                   frm.txt季節From.Focus()
                   frm.gFrm部門選択.sub表示(frm)
                   frm.gFrm仕入選択.sub表示(frm)
                   frm.gFrmメーカー選択.sub表示(frm)
                   frm.txt日付From.Text = "2026/11/01"
                   frm.txt日付To.Text = "2026/11/30"
                   subKey(frm, 8)
                   With gFrm集計明細
                       ' Read right after F8, in the order store, department, supplier, maker,
                       ' season; the tests compare this array as a whole.
                       intSet = {.mudtTENPO_SET, .mudtBUMON_SET, .mudtSIIRE_SET, .mudtMAKER_SET, .mudtKISETU_SET}
                   End With
                   ' F1 ends the program, which lets fncRun return.
                   subKey(frm, 1)
               End Sub,
               Function(dlg)
                   Dim frmList As Frmプリント範囲.Frm自由選択 = TryCast(dlg, Frmプリント範囲.Frm自由選択)
                   ' A False result leaves the window to fncRun's own handling, which closes
                   ' message boxes and records their text.
                   If frmList Is Nothing Then Return False
                   For Each i As Integer In fncTick(frmList)
                       ' fncTick returns list positions, not codes: {0, 1} ticks the first two
                       ' rows.
                       frmList.mclbList.SetItemChecked(i, True)
                   Next
                   ' Setting DialogResult closes the modal list as if OK had been pressed.
                   frmList.DialogResult = DialogResult.OK
                   Return True
               End Function)
        Return intSet
    End Function

    <Fact>
    Public Sub TickedCodes_ReachTheQuery()
        Dim intSet As Integer()() = fncRunFree(Function(frm)
                       Select Case True
                           ' Store rows 0 and 1 give codes {1, 2}; the season row 1 gives {2};
                           ' department rows 0 and 1 give {10, 20}; the first supplier and maker
                           ' rows give 501 and 100.
                           Case TypeOf frm Is Frmプリント範囲.Frm店舗選択 : Return {0, 1}
                           Case TypeOf frm Is Frmプリント範囲.Frm季節選択 : Return {1}
                           Case TypeOf frm Is Frmプリント範囲.Frm部門選択 : Return {0, 1}
                           Case Else : Return {0}
                       End Select
                   End Function)
        Assert.Equal(New Integer()() {New Integer() {1, 2}, New Integer() {10, 20}, New Integer() {501}, New Integer() {100}, New Integer() {2}}, intSet)
        ' The first three CSV lines are skipped before the rest is split into fields.
        Dim strRow As String()() = fncCSV(strCSV).Skip(3).Select(Function(s) s.Split(","c)).ToArray
        Assert.Equal(5 + 4, strRow.Length)
        ' Column 0 holds only ticked store codes or a blank.
        Assert.All(strRow, Sub(r) Assert.Contains(r(0), {"1", "2", ""}))
        ' Every row carries maker 100, the only maker ticked.
        Assert.All(strRow, Sub(r) Assert.Equal("100", r(2)))
    End Sub

    <Fact>
    Public Sub NothingTicked_GivesNoData()
        ' The store list is left unticked while the other lists tick two rows, so set 0 (stores)
        ' is empty.
        Assert.Empty(fncRunFree(Function(frm) If(TypeOf frm Is Frmプリント範囲.Frm店舗選択, New Integer() {}, {0, 1}))(0))
        Assert.Contains(lstMessage, Function(s) s.Contains("該当するデータがありません。"))
        ' With no data, the F8 save never writes the CSV.
        Assert.False(File.Exists(strCSV))
    End Sub

End Class
