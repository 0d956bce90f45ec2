' Stand-in for the ActiveReports renderer: a plain section report (page header and detail
' sections of text items, laid out into pages), its document with a PrintDocument, the preview
' Viewer, printing (PrintExtension.Print) and the PDF export (pages handed to PDFsharp as images).
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Runtime.CompilerServices
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.SectionReportModel

Namespace GrapeCity.ActiveReports.SectionReportModel

    ''' <summary>A text item of a section; position and size in inches.</summary>
    Public Class ReportText
        Public Left, Top, Width As Single
        Public Height As Single = 0.18F
        Public Text As String = ""
        Public Alignment As StringAlignment = StringAlignment.Near
        Public Font As New Font(FontFamily.GenericSansSerif, 6.5F)
    End Class

    Public Class Section
        Public Height As Single
        Public ReadOnly Controls As New List(Of ReportText)
        ''' <summary>Raised before the section is placed on a page, to fill its items.</summary>
        Public Event Format As EventHandler

        Friend Sub subFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace

Namespace GrapeCity.ActiveReports.Document

    ''' <summary>A laid-out page: the texts of the sections placed on it, in inches.</summary>
    Public Class Page
        Private ReadOnly mlstText As New List(Of Tuple(Of String, RectangleF, Font, StringAlignment))

        Friend Sub subAdd(ByVal sec As Section, ByVal sngTop As Single, ByVal sngLeft As Single)
            For Each txt As ReportText In sec.Controls
                mlstText.Add(Tuple.Create(txt.Text, New RectangleF(sngLeft + txt.Left, sngTop + txt.Top, txt.Width, txt.Height), txt.Font, txt.Alignment))
            Next
        End Sub

        ''' <summary>The texts of the page, each as it is printed.</summary>
        Public ReadOnly Property Texts As IEnumerable(Of String)
            Get
                Return mlstText.Select(Function(t) t.Item1)
            End Get
        End Property

        ''' <summary>Draws the page on g at sngDpi units an inch.</summary>
        Public Sub Draw(ByVal g As Graphics, ByVal sngDpi As Single)
            For Each t In mlstText
                Dim rct As RectangleF = t.Item2
                ' Anchored at a point (left, centre or right of the item): Mono clips rectangle layouts on printers.
                Dim sngX As Single = rct.X + If(t.Item4 = StringAlignment.Near, 0, If(t.Item4 = StringAlignment.Center, rct.Width / 2, rct.Width))
                Using fmt As New StringFormat With {.Alignment = t.Item4},
                      fnt As New Font(t.Item3.FontFamily, t.Item3.SizeInPoints * sngDpi / 72, t.Item3.Style, GraphicsUnit.World)
                    g.DrawString(t.Item1, fnt, Brushes.Black, sngX * sngDpi, rct.Y * sngDpi, fmt)
                End Using
            Next
        End Sub
    End Class

    Public Class Printer
        Inherits PrintDocument
        Public Property PrinterName As String
            Get
                Return PrinterSettings.PrinterName
            End Get
            Set(value As String)
                PrinterSettings.PrinterName = value
            End Set
        End Property
    End Class

    Public Class SectionDocument
        Public ReadOnly Pages As New List(Of Page)
        Public ReadOnly Printer As New Printer
        Public PageWidth As Single = 11.69F
        Public PageHeight As Single = 8.27F
        Public Event PagesChanged As EventHandler

        Friend Sub subChanged()
            RaiseEvent PagesChanged(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace

Namespace GrapeCity.ActiveReports

    Public Class FetchEventArgs
        Inherits EventArgs
        ''' <summary>Set to False by the handler while it has a row for the detail.</summary>
        Public EOF As Boolean = True
    End Class

    ''' <summary>A report of a page header and a detail section, repeated while FetchData gives rows.</summary>
    Public Class SectionReport
        Inherits System.ComponentModel.Component

        Public ReadOnly Property Document As New SectionDocument
        Public WithEvents PageHeader As New Section
        Public WithEvents Detail As New Section
        Public Margin As Single = 0.4F
        ''' <summary>The number of the page being laid out, for the page header.</summary>
        Public PageNumber As Integer

        Public Event ReportStart As EventHandler
        Public Event FetchData(ByVal sender As Object, ByVal e As FetchEventArgs)

        Public Sub Run()
            Run(False)
        End Sub

        ''' <summary>
        ''' Only the page header and detail sections take part, and each detail is placed at its
        ''' fixed Height. A real ActiveReports section report also lays out report headers, page and
        ''' report footers, and group sections.
        ''' </summary>
        Public Sub Run(ByVal syncDocument As Boolean)
            Document.Pages.Clear()
            PageNumber = 0
            RaiseEvent ReportStart(Me, EventArgs.Empty)
            Dim sngTop As Single = Single.MaxValue
            Do
                Dim e As New FetchEventArgs
                RaiseEvent FetchData(Me, e)
                If e.EOF Then Exit Do
                Detail.subFormat()
                If sngTop + Detail.Height > Document.PageHeight - Margin Then sngTop = fnc新ページ()
                Document.Pages(Document.Pages.Count - 1).subAdd(Detail, sngTop, Margin)
                sngTop += Detail.Height
            Loop
            If Document.Pages.Count = 0 Then fnc新ページ()
            Document.subChanged()
        End Sub

        Private Function fnc新ページ() As Single
            PageNumber += 1
            PageHeader.subFormat()
            Dim pg As New Page
            pg.subAdd(PageHeader, Margin, Margin)
            Document.Pages.Add(pg)
            Return Margin + PageHeader.Height
        End Function
    End Class

    Public Module PrintExtension
        ''' <summary>Prints the pages through the document's Printer; with showPrintDialog the print dialog chooses printer and pages first.</summary>
        <Extension>
        Public Function Print(ByVal doc As SectionDocument, ByVal showPrintDialog As Boolean, ByVal showPrintProgressDialog As Boolean) As Boolean
            If showPrintDialog Then
                Using dlg As New PrintDialog With {.Document = doc.Printer, .AllowSomePages = doc.Pages.Count > 1}
                    If dlg.ShowDialog() <> DialogResult.OK Then Return False
                End Using
            End If
            Dim intPage As Integer = 0
            Dim intLast As Integer = doc.Pages.Count - 1
            With doc.Printer.PrinterSettings
                If .PrintRange = PrintRange.SomePages Then
                    intPage = Math.Max(.FromPage, 1) - 1
                    intLast = Math.Min(.ToPage, doc.Pages.Count) - 1
                End If
            End With
            Dim subPage As PrintPageEventHandler = Sub(sender, e)
                                                       ' Mono's printer graphics draw in points whatever unit they report.
                                                       e.Graphics.PageUnit = GraphicsUnit.Display
                                                       doc.Pages(intPage).Draw(e.Graphics, If(Type.GetType("Mono.Runtime") Is Nothing, 100, 72))
                                                       intPage += 1
                                                       e.HasMorePages = intPage <= intLast
                                                   End Sub
            ' Every print here is forced to landscape, whatever the report sets. The real print
            ' follows the document's own page orientation.
            doc.Printer.DefaultPageSettings.Landscape = True
            doc.Printer.PrintController = If(showPrintProgressDialog, CType(New PrintControllerWithStatusDialog(New StandardPrintController), PrintController), New StandardPrintController)
            AddHandler doc.Printer.PrintPage, subPage
            Try
                doc.Printer.Print()
            Finally
                RemoveHandler doc.Printer.PrintPage, subPage
            End Try
            Return True
        End Function
    End Module

End Namespace

Namespace GrapeCity.ActiveReports.Export.Pdf.Section

    <Flags>
    Public Enum PdfPermissions
        AllowPrint = 1
        AllowModifyContents = 2
        AllowCopy = 4
        AllowModifyAnnotations = 8
        AllowFillIn = 16
        AllowAccessibleReaders = 32
        AllowAssembly = 64
    End Enum

    Public Class PdfSecurity
        Public Permissions As PdfPermissions
    End Class

    ''' <summary>Writes the document's pages into a PDF file, one page image a PDF page.</summary>
    Public Class PdfExport
        Public ReadOnly Security As New PdfSecurity

        ''' <summary>
        ''' Each page is rasterised to a 150 DPI PNG and placed as one image, so the PDF holds no
        ''' selectable text. The real ActiveReports PDF export writes the report text as PDF text.
        ''' </summary>
        Public Sub Export(ByVal doc As SectionDocument, ByVal strFile As String)
            Const DPI As Integer = 150
            Using pdf As New PdfSharp.Pdf.PdfDocument
                For Each pg As Page In doc.Pages
                    Using bmp As New Bitmap(CInt(doc.PageWidth * DPI), CInt(doc.PageHeight * DPI)), ms As New MemoryStream
                        bmp.SetResolution(DPI, DPI)
                        Using g As Graphics = Graphics.FromImage(bmp)
                            g.Clear(Color.White)
                            pg.Draw(g, DPI)
                        End Using
                        bmp.Save(ms, ImageFormat.Png)
                        ms.Position = 0
                        Dim pdfPage As PdfSharp.Pdf.PdfPage = pdf.AddPage()
                        pdfPage.Width = PdfSharp.Drawing.XUnit.FromInch(doc.PageWidth)
                        pdfPage.Height = PdfSharp.Drawing.XUnit.FromInch(doc.PageHeight)
                        Using xg As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(pdfPage),
                              img As PdfSharp.Drawing.XImage = PdfSharp.Drawing.XImage.FromStream(ms)
                            xg.DrawImage(img, 0, 0, pdfPage.Width.Point, pdfPage.Height.Point)
                        End Using
                    End Using
                Next
                pdf.Save(strFile)
            End Using
        End Sub
    End Class

End Namespace

Namespace GrapeCity.Viewer.Common.Model
    Public Enum ViewType
        Normal
    End Enum
End Namespace

Namespace GrapeCity.ActiveReports.Viewer.Win

    Public Class SidebarPanel
        Inherits Panel
    End Class

    Public Class ViewerToolbar
        Public ReadOnly ToolStrip As New ToolStrip With {.Dock = DockStyle.Top}
    End Class

    Public Class ReportViewerSettings
        Friend mviewer As Viewer
        ''' <summary>
        ''' MultiplePageCols, MultiplePageRows and ViewType are stored but never read, so this stub
        ''' always shows a single page. The real viewer uses them to lay out several pages at once.
        ''' </summary>
        Public MultiplePageCols As Integer
        Public MultiplePageRows As Integer
        Public ViewType As GrapeCity.Viewer.Common.Model.ViewType
        Private mintCurrentPage As Integer
        Private msngZoom As Single = 1.0F

        ''' <summary>The page shown, from 0.</summary>
        Public Property CurrentPage As Integer
            Get
                Return mintCurrentPage
            End Get
            Set(value As Integer)
                mintCurrentPage = value
                mviewer.subShow()
            End Set
        End Property

        Public Property Zoom As Single
            Get
                Return msngZoom
            End Get
            Set(value As Single)
                If value = msngZoom Then Exit Property
                msngZoom = value
                mviewer.subShow()
            End Set
        End Property
    End Class

    ''' <summary>Shows one page of the document at a time; the toolbar and PageUp/PageDown page through it.</summary>
    Public Class Viewer
        Inherits UserControl

        Public ReadOnly ReportViewer As New ReportViewerSettings
        ''' <summary>
        ''' An empty, hidden panel in this stub. The real viewer's table of contents lists the
        ''' document map.
        ''' </summary>
        Public ReadOnly TableOfContents As New SidebarPanel With {.Visible = False}
        Public ReadOnly Toolbar As New ViewerToolbar
        Private mdoc As SectionDocument
        Private mpnlScroll As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Gray}
        Private WithEvents mpnlPage As New PagePanel With {.Location = New Point(10, 10), .BackColor = Color.White}
        Private mlblPage As New ToolStripLabel

        Public Sub New()
            ReportViewer.mviewer = Me
            mpnlScroll.Controls.Add(mpnlPage)
            Controls.Add(mpnlScroll)
            Controls.Add(TableOfContents)
            Controls.Add(Toolbar.ToolStrip)
            Toolbar.ToolStrip.Items.Add("◀ 前頁", Nothing, Sub() subPage(-1))
            Toolbar.ToolStrip.Items.Add("次頁 ▶", Nothing, Sub() subPage(1))
            Toolbar.ToolStrip.Items.Add(mlblPage)
        End Sub

        Public Property Document As SectionDocument
            Get
                Return mdoc
            End Get
            Set(value As SectionDocument)
                If mdoc IsNot Nothing Then RemoveHandler mdoc.PagesChanged, AddressOf subPagesChanged
                mdoc = value
                AddHandler mdoc.PagesChanged, AddressOf subPagesChanged
                subPagesChanged(Nothing, EventArgs.Empty)
            End Set
        End Property

        Private Sub subPagesChanged(sender As Object, e As EventArgs)
            ReportViewer.CurrentPage = 0
        End Sub

        Private Sub subPage(ByVal intMove As Integer)
            If mdoc Is Nothing Then Exit Sub
            ReportViewer.CurrentPage = Math.Max(0, Math.Min(mdoc.Pages.Count - 1, ReportViewer.CurrentPage + intMove))
        End Sub

        Friend Sub subShow()
            If mdoc Is Nothing Then Exit Sub
            Dim sngScale As Single = 96 * ReportViewer.Zoom
            mpnlPage.Size = New Size(CInt(mdoc.PageWidth * sngScale), CInt(mdoc.PageHeight * sngScale))
            mpnlPage.mpg = If(ReportViewer.CurrentPage < mdoc.Pages.Count, mdoc.Pages(ReportViewer.CurrentPage), Nothing)
            mpnlPage.msngZoom = ReportViewer.Zoom
            mlblPage.Text = (ReportViewer.CurrentPage + 1) & " / " & mdoc.Pages.Count
            mpnlPage.Invalidate()
        End Sub

        Protected Overrides Sub OnEnter(e As EventArgs)
            MyBase.OnEnter(e)
            mpnlPage.Focus()
        End Sub

        Private Sub mpnlPage_KeyDown(sender As Object, e As KeyEventArgs) Handles mpnlPage.KeyDown
            If e.KeyCode = Keys.PageDown Then subPage(1)
            If e.KeyCode = Keys.PageUp Then subPage(-1)
            OnKeyDown(e)
        End Sub

        Private Class PagePanel
            Inherits Control
            Friend mpg As Page
            Friend msngZoom As Single = 1.0F

            Public Sub New()
                SetStyle(ControlStyles.Selectable Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
                TabStop = True
            End Sub

            Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
                Return True
            End Function

            Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
                Focus()
                MyBase.OnMouseDown(e)
            End Sub

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                If mpg Is Nothing Then Exit Sub
                mpg.Draw(e.Graphics, msngZoom * 96)
            End Sub
        End Class

    End Class

End Namespace
