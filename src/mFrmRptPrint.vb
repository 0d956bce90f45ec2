' Shows, prints or exports the report as a PDF, chosen by gintPrintType when the form loads. Type
' 1 starts a background thread that Invokes back onto Viewer1, so the report is built and run in
' the viewer on the UI thread. Type 2 prints directly to the configured printer if it is
' installed, and otherwise opens a print dialog. Type 3 writes a PDF file. In types 2 and 3 the
' form closes right away. Each type writes a log line with the print sequence number and the staff
' number. While previewing, F9 or the added toolbar button reprints through a PrintDialog, and F1
' closes the form.
Imports GrapeCity.ActiveReports


Public Class mFrmRptPrint

    Private Const mstrPGMID As String = "mFrmRptPrint"


    ''' <summary>
    ''' Matches the signature of subCreateRun so that Thread1 can pass it to Control.Invoke.
    ''' </summary>
    Public Delegate Sub CreatereportDelegate()

    ''' <summary>
    ''' Both buttons are added to the viewer's toolbar in the Shown handler, and their labels match
    ''' the keys handled in Viewer1_KeyDown.
    ''' </summary>
    Private WithEvents btn1 As New ToolStripButton("F1 終了")
    Private WithEvents btn2 As New ToolStripButton("F9 印刷")

    ''' <summary>
    ''' Invalidated fires on every repaint request, so the handler removes itself after the first: the
    ''' position, size and zoom are applied once, and a later Refresh keeps what the user changed.
    ''' </summary>
    Private Sub mFrmRptPrint_Invalidated(sender As Object, e As System.Windows.Forms.InvalidateEventArgs) Handles Me.Invalidated
        With gobj画面
            .Pint画面解像度 = gobjCommDB.Xml初期設定.Xml画面解像度
            .sub画面Check()        'ユーザー設定を設定項目に設定

            '--- フォームの初期位置
            Select Case .PintStartPosition
                ' A value of 0 centres the form, 1 places it at the top-left corner, and any other
                ' value leaves the StartPosition unchanged.
                Case 0
                    Me.StartPosition = FormStartPosition.CenterScreen
                Case 1
                    Me.StartPosition = FormStartPosition.Manual
                    Me.Location = New Point(0, 0)
            End Select
            '--- フォームの大きさ
            Me.Size = New Size(.PintFrmWidth, .PintFrmHeight)
            Viewer1.Height = .PintVewHeight
            Viewer1.Width = .PintVewWidth
            Viewer1.ReportViewer.Zoom = Convert.ToSingle(gobj画面.PdecZoom)

        End With
        RemoveHandler Me.Invalidated, AddressOf mFrmRptPrint_Invalidated
    End Sub

    Private Sub mFrmRptPrint_get_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both calls run first because every case's log line formats mintPrintSEQ_999 as eight
        ' digits; for example, 42 becomes "00000042".
        gobjCommDB.pfcGetSysdate()
        gobjCommDB.pfcGetRrinrSEQ_999()

        'デリゲートの作成
        Select Case gintPrintType
            Case 1
                Dim t1 As Threading.Thread
                ' Thread1 only calls Invoke, so the report work itself runs on the UI thread, and
                ' the log line below is written without waiting for it to finish.
                t1 = New Threading.Thread(AddressOf Me.Thread1)
                t1.IsBackground = True
                t1.SetApartmentState(Threading.ApartmentState.STA)
                t1.Start()
                ' Both full-width and half-width spaces are removed from the title; "####0" prints
                ' a staff number of 7 as "7".
                gobjCommDB.psbログ出力("mFrmRptPrint," & Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "プレビュー ,文書管理連番 :" & Format(gobjCommDB.mintPrintSEQ_999, "00000000") & ",担当者 : " & Format(gFrmプリント範囲.glngIni担当者, "####0"))
            Case 2
                Dim objRptOut As New RptH2242MT_Out
                Dim blnPrinterExist As Boolean = False
                Viewer1.Document = objRptOut.Document

                ' A blank gstrPrinterNm keeps the stored gstrIniプリンター, and a non-blank one
                ' replaces it.
                If Trim(gstrPrinterNm) = "" Then
                Else
                    gstrIniプリンター = gstrPrinterNm
                End If

                If gstrIniプリンター = "" Or gstrIniプリンター = "NON" Then
                    'ｲﾝｽﾄールされたプリンタでないときは、ダイアログ表示(選択しなさい)  
                    objRptOut.Run(False)
                    PrintExtension.Print(objRptOut.Document, True, True)
                Else
                    '指定したプリンタが存在するかのチェック
                    For Each prnFor As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                        If prnFor = gstrIniプリンター Then
                            objRptOut.Document.Printer.PrinterName = gstrIniプリンター
                            objRptOut.Run(False)
                            PrintExtension.Print(objRptOut.Document, False, False)
                            blnPrinterExist = True
                            Exit For
                        End If
                    Next
                    '指定したプリンタがないとき
                    If blnPrinterExist = False Then
                        objRptOut.Run(False)
                        PrintExtension.Print(objRptOut.Document, True, True)
                    End If
                End If
                Me.Close()
                gobjCommDB.psbログ出力("mFrmRptPrint," & Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "即印字 ,文書管理連番 :" & Format(gobjCommDB.mintPrintSEQ_999, "00000000") & ",担当者 : " & Format(gFrmプリント範囲.glngIni担当者, "####0"))
            Case 3
                Dim objRptOut As New RptH2242MT_Out
                Viewer1.Document = objRptOut.Document
                objRptOut.Run()
                ' Run() completes the report before Export writes it to the file path held in
                ' mstrCSV_Write_File_Name.
                PdfExport1.Export(objRptOut.Document, gobjCommDB.mstrCSV_Write_File_Name)
                Me.Close()
                gobjCommDB.psbログ出力("mFrmRptPrint," & Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ ,文書管理連番 :" & Format(gobjCommDB.mintPrintSEQ_999, "00000000") & ",担当者 : " & Format(gFrmプリント範囲.glngIni担当者, "####0"))
        End Select
    End Sub
    Private Sub Thread1()
        ' Invoke blocks this thread until subCreateRun has finished on the thread that owns
        ' Viewer1.
        Me.Viewer1.Invoke(New CreatereportDelegate(AddressOf subCreateRun))
    End Sub

    Private Sub subCreateRun()
        Dim objRptOut As New RptH2242MT_Out
        Viewer1.Document = objRptOut.Document

        ' A setting of 1 passes True to Run, and any other value uses the parameterless overload.
        If gintIniTotalPage = 1 Then
            objRptOut.Run(True)
        Else
            objRptOut.Run()
        End If
    End Sub

    Private Sub rptmFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        With Me
            .StartPosition = FormStartPosition.CenterScreen
            .MaximizeBox = False
            .MinimizeBox = False
            .FormBorderStyle = FormBorderStyle.Fixed3D
            .BringToFront()
        End With

        ' The buttons are added after the viewer's own toolbar items, with the print button placed
        ' before the close button.
        Dim tl As ToolStrip = Viewer1.Toolbar.ToolStrip
        tl.Items.Add(btn2)
        tl.Items.Add(btn1)
    End Sub


    ''' <summary>
    ''' These keys are only seen while Viewer1 has focus, and they repeat the actions of btn1 and
    ''' btn2.
    ''' </summary>
    Private Sub Viewer1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Viewer1.KeyDown
        If e.KeyCode = Keys.F1 Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F9 Then
            '再度プリント
            subPRINT_Go()
        End If
    End Sub

    Private Sub btn2_Click(sender As Object, e As EventArgs) Handles btn2.Click
        '再度プリント
        subPRINT_Go()
    End Sub
    Private Sub btn1_Click(sender As Object, e As EventArgs) Handles btn1.Click
        Me.Close()
    End Sub
    Private Sub subPRINT_Go()
        Me.Refresh()

        Dim prtForm As New PrintDialog
        ' Binding the viewer document's printer lets the printer and page range chosen in the
        ' dialog apply to the Print call that follows.
        prtForm.Document = Viewer1.Document.Printer
        prtForm.AllowPrintToFile = False
        ' For more than one page, the range is preset to cover all pages; for example, 5 pages
        ' gives 1–5, and the user can narrow it.
        If 1 < Viewer1.Document.Pages.Count Then
            prtForm.AllowSomePages = True
            prtForm.PrinterSettings.PrintRange = Printing.PrintRange.SomePages
            prtForm.PrinterSettings.FromPage = 1
            prtForm.PrinterSettings.ToPage = Viewer1.Document.Pages.Count
        End If
        ' After OK, the document prints without another dialog and the form closes; after Cancel,
        ' the form stays open for another attempt.
        If prtForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            Me.Refresh()
            PrintExtension.Print(Viewer1.Document, False, False)
            Me.Cursor = Cursors.Default
            prtForm = Nothing
            Me.Close()
        End If
        prtForm = Nothing
    End Sub

    Private Sub onEndPrint(sender As Object, e As Printing.PrintEventArgs)
        Me.Close()
    End Sub

End Class
