Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel

'************************************************************************************************
'* 品番詳細売上詳細表 帳票
'*   ページヘッダー : タイトル、期間、ＰＧＭＩＤ、バージョン、作成日、頁、見出し
'*   明細           : gdtbMain の印字行 1 行ずつ（ＣＳＶと同じキーと数値）
'************************************************************************************************
Public Class RptH2242MT_Out
    Inherits SectionReport

    '明細の列位置（インチ）：キー 8 列、数値 17 列
    Private Shared msngWidth() As Single = {0.35F, 0.8F, 0.45F, 0.8F, 0.55F, 0.85F, 0.55F, 0.55F,
        0.35F, 0.35F, 0.35F, 0.35F, 0.35F, 0.35F, 0.35F, 0.35F, 0.35F, 0.35F, 0.35F, 0.35F, 0.35F, 0.35F, 0.35F, 0.35F, 0.35F}
    ''' <summary>
    ''' These 17 headings fill columns 8 to 24 in order, so they must stay in the same order as the
    ''' figures that subMain_To_CSVﾃﾞｰﾀ設定 appends.
    ''' </summary>
    Private Shared mstr数値見出し() As String = {"売上数量", "客点数", "構成比", "前年対比", "客数", "構成比", "前年対比",
        "売上金額", "客単価", "点単価", "構成比", "値引金額", "前年対比", "粗利額", "粗利率", "構成比", "前年対比"}

    Private mtxtTitle, mtxtPeriod, mtxtPGM, mtxtDate, mtxtPage As ReportText
    ''' <summary>
    ''' Four group headings sit above the figure columns at indexes 8, 12, 15 and 21.
    ''' </summary>
    Private mtxtGroup(3) As ReportText
    ''' <summary>
    ''' mtxtHead and mtxtDetail share indexes 0 to 24, so each header and detail box has the same
    ''' left edge, width and alignment.
    ''' </summary>
    Private mtxtHead(24) As ReportText
    Private mtxtDetail(24) As ReportText
    ''' <summary>
    ''' Index of the next gdtbMain row to examine. ReportStart resets it to 0, and FetchData moves
    ''' it past skipped rows as well.
    ''' </summary>
    Private mintRow As Integer
    Private mfrmMain As mFrmH2242MT

    Public Sub New()
        PageHeader.Height = 1.05F
        Detail.Height = 0.17F
        mtxtTitle = fnc項目(PageHeader, 3.0F, 0, 4.9F, 0.3F, StringAlignment.Center)
        mtxtTitle.Font = New Font(FontFamily.GenericSansSerif, 14, FontStyle.Bold)
        mtxtPeriod = fnc項目(PageHeader, 0, 0.35F, 5.0F, 0.3F, StringAlignment.Near)
        mtxtPGM = fnc項目(PageHeader, 8.4F, 0, 2.45F, 0.3F, StringAlignment.Far)
        mtxtDate = fnc項目(PageHeader, 8.4F, 0.18F, 2.45F, 0.3F, StringAlignment.Far)
        mtxtPage = fnc項目(PageHeader, 8.4F, 0.36F, 2.45F, 0.3F, StringAlignment.Far)
        ' Each column starts where the previous ones end. For example, column 2 starts at 0.35 +
        ' 0.8 = 1.15 inches.
        Dim sngLeft As Single = 0
        For i As Integer = 0 To 24
            ' A height of 0 leaves the default height. Key columns 0 to 7 align left and figure
            ' columns align right.
            mtxtHead(i) = fnc項目(PageHeader, sngLeft, 0.85F, msngWidth(i), 0, If(i < 8, StringAlignment.Near, StringAlignment.Far))
            mtxtDetail(i) = fnc項目(Detail, sngLeft, 0, msngWidth(i), 0, mtxtHead(i).Alignment)
            ' Array.IndexOf maps columns 8, 12, 15 and 21 to group slots 0 to 3. For example,
            ' column 15 fills mtxtGroup(2), set 0.67 inches down and 1.4 inches wide.
            If i = 8 Or i = 12 Or i = 15 Or i = 21 Then mtxtGroup(Array.IndexOf({8, 12, 15, 21}, i)) = fnc項目(PageHeader, sngLeft, 0.67F, 1.4F, 0, StringAlignment.Near)
            sngLeft += msngWidth(i)
        Next
    End Sub

    Private Shared Function fnc項目(ByVal sec As Section, ByVal sngLeft As Single, ByVal sngTop As Single, ByVal sngWidth As Single,
                                   ByVal sngHeight As Single, ByVal algn As StringAlignment) As ReportText
        Dim txt As New ReportText With {.Left = sngLeft, .Top = sngTop, .Width = sngWidth, .Alignment = algn}
        If sngHeight > 0 Then txt.Height = sngHeight
        sec.Controls.Add(txt)
        Return txt
    End Function

    Private Sub RptH2242MT_Out_ReportStart(sender As Object, e As EventArgs) Handles Me.ReportStart
        ' First throws if no mFrmH2242MT form is open, so the report needs that form open while it
        ' runs.
        mfrmMain = Application.OpenForms.OfType(Of mFrmH2242MT)().First()
        mintRow = 0

        ' Strips both full-width and half-width spaces from the title.
        Dim strTitle As String = Replace(Replace(gHeaderTitle, "　", ""), " ", "")
        Dim strBase As String = gFrmプリント範囲.txt日付From.Text
        mtxtTitle.Text = strTitle
        ' Values 1 to 5 show only the base date, and 6 shows From ～ To. Any other value leaves the
        ' period text as it was.
        Select Case gintRbnFlag2
            Case 1 : mtxtPeriod.Text = "(日次)  基準日付 " & strBase
            Case 2 : mtxtPeriod.Text = "(週)  基準日付 " & strBase
            Case 3 : mtxtPeriod.Text = "(月次)  基準日付 " & strBase
            Case 4 : mtxtPeriod.Text = "(4半期)  基準日付 " & strBase
            Case 5 : mtxtPeriod.Text = "(年次)  基準日付 " & strBase
            Case 6 : mtxtPeriod.Text = "(期間)  " & strBase & " ～ " & gFrmプリント範囲.txt日付To.Text
        End Select
        mtxtPGM.Text = gstrPGMID & "  " & gstrVER
        mtxtDate.Text = "作成日 " & Format(Now, "yyyy/MM/dd HH:mm")

        With gudt帳票ヘッダー項目Data(3)
            Dim strSub() As String = {"", ""}
            ' The headings follow the same layout as SUB1 and SUB2. Modes 1 and 2 fill only the
            ' last slot, and mode 4 puts heading 16 before 15. Any other value leaves both slots
            ' blank.
            Select Case gintRbnFlag1
                Case 1 : strSub = {"", .mstrHeaderNm15}
                Case 2 : strSub = {"", .mstrHeaderNm16}
                Case 3 : strSub = {.mstrHeaderNm15, .mstrHeaderNm16}
                Case 4 : strSub = {.mstrHeaderNm16, .mstrHeaderNm15}
            End Select
            Dim strKey() As String = {.mstrHeaderNm12, "名称", .mstrHeaderNm13, "名称", .mstrHeaderNm14, "名称", strSub(0), strSub(1)}
            For i As Integer = 0 To 7
                mtxtHead(i).Text = Trim(strKey(i))
            Next
        End With
        For i As Integer = 0 To 16
            mtxtHead(8 + i).Text = mstr数値見出し(i)
        Next
        With gudt帳票ヘッダー項目Data(1)
            mtxtGroup(0).Text = Trim(.mstrHeaderNm1)
            mtxtGroup(1).Text = Trim(.mstrHeaderNm2)
            mtxtGroup(2).Text = Trim(.mstrHeaderNm3)
            mtxtGroup(3).Text = Trim(.mstrHeaderNm4)
        End With
    End Sub

    Private Sub PageHeader_Format(sender As Object, e As EventArgs) Handles PageHeader.Format
        mtxtPage.Text = "頁 " & PageNumber
    End Sub

    ''' <summary>The next printed row of gdtbMain (rows that the CSV skips are skipped) into the detail.</summary>
    Private Sub RptH2242MT_Out_FetchData(sender As Object, e As FetchEventArgs) Handles Me.FetchData
        Do While mintRow < gdtbMain.Rows.Count
            Dim row As DataRow = gdtbMain.Rows(mintRow)
            ' The counter moves on before the skip test, so a skipped row is not read again. When
            ' the rows run out, e.EOF is left unchanged and the detail rows end.
            mintRow += 1
            If gblnChk3_Flag1 = True And CBool(row("NOPRINT")) = True Then Continue Do

            Dim intTenpo As Integer = CInt(row("TENPO"))
            ' 99999 is the all-store total key. It prints an empty code and the total label, as
            ' the CSV does.
            mtxtDetail(0).Text = If(intTenpo = 99999, "", Format(intTenpo, "#0"))
            mtxtDetail(1).Text = If(intTenpo = 99999, "店舗合計", fncTenpo_Nm_Get(intTenpo))
            mtxtDetail(2).Text = Format(CInt(row("MAKER")), "#0")
            mtxtDetail(3).Text = FncMAKER_Nm_Get(CInt(row("MAKER")))
            mtxtDetail(4).Text = CStr(row("HINBAN"))
            mtxtDetail(5).Text = gFnc品番名称取得(CInt(row("MAKER")), CStr(row("HINBAN")))
            ' The filler that single-axis modes store in SUB1 prints as blank.
            mtxtDetail(6).Text = If(CStr(row("SUB1")) = "zzzzzzzzzz", "", CStr(row("SUB1")))
            mtxtDetail(7).Text = CStr(row("SUB2"))
            Dim strFigure() As String = mfrmMain.fnc帳票数値(row)
            For i As Integer = 0 To 16
                mtxtDetail(8 + i).Text = strFigure(i)
            Next
            e.EOF = False
            Exit Sub
        Loop
    End Sub

End Class

Partial Public Class mFrmH2242MT

    ''' <summary>The 17 figures of a gdtbMain row as the CSV writes them.</summary>
    Friend Function fnc帳票数値(ByVal row As DataRow) As String()
        ' This overwrites the shared mRow and mstrData, so it must not run in the middle of the
        ' CSV loop that uses them.
        mRow = row
        mstrData = ""
        subMain_To_CSVﾃﾞｰﾀ設定()
        ' Every figure ends with a comma, so Split returns 18 items and the last one is empty. The
        ' report reads only the first 17.
        Return Split(mstrData, ",")
    End Function

End Class
