'*************************************************************************************************
'*  Stand-in for the report engine (ActiveReports for .NET), which can't be had here: a plain
'*  engine that loads a report's layout from its embedded XML resource, runs the report's events,
'*  lays its sections out on pages and draws them with System.Drawing. The pages are shown in a
'*  viewer, printed through System.Drawing.Printing or saved as PDF with PDFsharp.
'*  Positions and sizes are in inches, as in the real engine.
'*************************************************************************************************
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.Xml
Imports PdfSharp.Drawing

Namespace DataDynamics.ActiveReports

    Public Enum SummaryRunning
        None
        All
    End Enum

    ''' <summary>
    ''' ActiveReports' SummaryType also has totals such as GrandTotal, SubTotal and PageTotal, and
    ''' its SummaryRunning also has Group; this stub handles only the page count and the page
    ''' number.
    ''' </summary>
    Public Enum SummaryType
        None
        PageCount
    End Enum

    Public MustInherit Class ARControl
        Public Name As String
        Public Left, Top, Width, Height As Single
        Public Visible As Boolean = True
    End Class

    ''' <summary>
    ''' A text; with DataField it shows that field of the record being printed.
    ''' </summary>
    Public Class Label
        Inherits ARControl
        Public Text As String = ""
        Public DataField As String = ""
        Public Alignment As StringAlignment = StringAlignment.Near
        Public FontSize As Single = 9
        Public FontBold As Boolean
    End Class

    ''' <summary>
    ''' A text that may instead show a page summary: with SummaryType PageCount, the page number
    ''' (SummaryRunning All) or the number of pages (None).
    ''' </summary>
    Public Class TextBox
        Inherits Label
        Public SummaryType As SummaryType
        Public SummaryRunning As SummaryRunning
    End Class

    ''' <summary>
    ''' A line from (Left, Top) to (Left + Width, Top + Height).
    ''' </summary>
    Public Class Line
        Inherits ARControl
    End Class

    Public MustInherit Class Section
        Public Name As String
        Public Height As Single
        Public Visible As Boolean = True
        Public BackColor As Color = Color.Empty
        ''' <summary>A group header's group field: the group starts again where its value changes.</summary>
        Public DataField As String = ""
        Public Controls As New List(Of ARControl)
        Friend mlstBookmark As New List(Of String)

        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)

        Public Sub AddBookmark(ByVal strText As String)
            mlstBookmark.Add(strText)
        End Sub

        Friend Sub subFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class GroupHeader
        Inherits Section
    End Class

    Public Class Detail
        Inherits Section
    End Class

    Public Class GroupFooter
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    Public Class SectionCollection
        Inherits List(Of Section)

        Default Public Overloads ReadOnly Property Item(ByVal strName As String) As Section
            Get
                Return Me.Find(Function(sec) sec.Name = strName)
            End Get
        End Property
    End Class

    Public Class Field
        Public Value As Object
    End Class

    Public Class FieldCollection
        Inherits Dictionary(Of String, Field)

        Public Overloads Sub Add(ByVal strName As String)
            MyBase.Add(strName, New Field)
        End Sub
    End Class

    Public Class ActiveReport

        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean
        End Class

        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public Sections As New SectionCollection
        Public Fields As New FieldCollection
        Public Document As Global.DataDynamics.ActiveReports.Document.Document

        Private mpage As Global.DataDynamics.ActiveReports.Document.Page
        Private msngY As Single

        '********************************************************************************************
        '*  レイアウト読込み: <Layout PageWidth PageHeight Margin> の下に Section、その下に Control
        '*  (要素名が型名、属性がフィールド)
        '********************************************************************************************
        Public Sub LoadLayout(ByVal objType As Type, ByVal strResource As String)
            ' ActiveReports' LoadLayout reads its own RPX layout from a stream or a file; this one
            ' takes a resource name and a simple format whose element names are this namespace's
            ' type names and whose attributes are the names of their public fields.
            Dim xmlDoc As New XmlDocument

            Using objStream As Stream = objType.Assembly.GetManifestResourceStream(strResource)
                xmlDoc.Load(objStream)
            End Using

            Document = New Global.DataDynamics.ActiveReports.Document.Document
            subSet(Document, xmlDoc.DocumentElement)
            For Each xmlSection As XmlElement In xmlDoc.DocumentElement.ChildNodes.OfType(Of XmlElement)
                Dim sec As Section = CType(fncNew(xmlSection), Section)

                For Each xmlControl As XmlElement In xmlSection.ChildNodes.OfType(Of XmlElement)
                    sec.Controls.Add(CType(fncNew(xmlControl), ARControl))
                Next
                Sections.Add(sec)
            Next
        End Sub

        Private Shared Function fncNew(ByVal xmlElement As XmlElement) As Object
            Dim obj As Object = Activator.CreateInstance(GetType(ActiveReport).Assembly.GetType("DataDynamics.ActiveReports." & xmlElement.Name))

            subSet(obj, xmlElement)
            Return obj
        End Function

        Private Shared Sub subSet(ByVal obj As Object, ByVal xmlElement As XmlElement)
            For Each xmlAttr As XmlAttribute In xmlElement.Attributes
                Dim fld As Reflection.FieldInfo = obj.GetType.GetField(xmlAttr.Name)

                If fld.FieldType.IsEnum Then
                    fld.SetValue(obj, [Enum].Parse(fld.FieldType, xmlAttr.Value))
                Else
                    fld.SetValue(obj, Convert.ChangeType(xmlAttr.Value, fld.FieldType, CultureInfo.InvariantCulture))
                End If
            Next
        End Sub

        '********************************************************************************************
        '*  レポート実行: FetchData を EOF まで。グループ項目が変わると前のレコードの値でフッター、
        '*  今のレコードの値でヘッダーを印字し、次に明細を印字する
        '********************************************************************************************
        Public Sub Run()
            Dim e As New FetchEventArgs
            Dim lstHead As List(Of GroupHeader) = Sections.OfType(Of GroupHeader).ToList
            Dim lstFoot As List(Of GroupFooter) = Sections.OfType(Of GroupFooter).ToList
            Dim dicValue As Dictionary(Of String, Object)
            Dim dicLast As Dictionary(Of String, Object) = Nothing
            Dim intChg As Integer

            mpage = Nothing
            Document.Pages.Clear()
            RaiseEvent DataInitialize(Me, EventArgs.Empty)

            Do
                e.EOF = True
                RaiseEvent FetchData(Me, e)
                If e.EOF Then
                    Exit Do
                End If

                dicValue = Fields.ToDictionary(Function(fld) fld.Key, Function(fld) fld.Value.Value)
                intChg = 0
                If dicLast IsNot Nothing Then
                    intChg = lstHead.FindIndex(Function(sec) Not Equals(dicValue(sec.DataField), dicLast(sec.DataField)))
                    If intChg < 0 Then
                        intChg = lstHead.Count
                    End If
                    For intI As Integer = 0 To lstHead.Count - 1 - intChg
                        subPrint(lstFoot(intI), dicLast)
                    Next
                End If
                For intI As Integer = intChg To lstHead.Count - 1
                    subPrint(lstHead(intI), dicValue)
                Next
                subPrint(Sections.OfType(Of Detail).First, dicValue)
                dicLast = dicValue
            Loop

            If dicLast IsNot Nothing Then
                For Each sec As GroupFooter In lstFoot
                    subPrint(sec, dicLast)
                Next
                subEndPage(dicLast)
            End If
        End Sub

        ''' <summary>
        ''' Fills the section's bound controls and, when it is visible, runs its Format event and
        ''' places it on the page, starting a new page where it doesn't fit.
        ''' </summary>
        Private Sub subPrint(ByVal sec As Section, ByVal dicValue As Dictionary(Of String, Object))
            subBind(sec, dicValue)
            If Not sec.Visible Then
                sec.mlstBookmark.Clear()
                Exit Sub
            End If

            ' Every section here takes exactly its Height; ActiveReports sections can also grow or
            ' shrink to fit their content (CanGrow, CanShrink), which this stub never does.
            If mpage Is Nothing OrElse msngY + sec.Height > Document.fncBodyHeight - Sections.OfType(Of PageFooter).Sum(Function(secFoot) secFoot.Height) Then
                If mpage IsNot Nothing Then
                    subEndPage(dicValue)
                End If
                mpage = Document.fncAddPage()
                msngY = 0
                For Each secHead As PageHeader In Sections.OfType(Of PageHeader)
                    subBind(secHead, dicValue)
                    mpage.subAdd(secHead, msngY)
                    msngY += secHead.Height
                Next
            End If

            mpage.subAdd(sec, msngY)
            msngY += sec.Height
            mpage.Bookmarks.AddRange(sec.mlstBookmark)
            sec.mlstBookmark.Clear()
        End Sub

        Private Sub subEndPage(ByVal dicValue As Dictionary(Of String, Object))
            For Each sec As PageFooter In Sections.OfType(Of PageFooter)
                subBind(sec, dicValue)
                mpage.subAdd(sec, Document.fncBodyHeight - sec.Height)
            Next
        End Sub

        Private Sub subBind(ByVal sec As Section, ByVal dicValue As Dictionary(Of String, Object))
            For Each lbl As Label In sec.Controls.OfType(Of Label)
                If lbl.DataField <> "" Then
                    lbl.Text = CStr(dicValue(lbl.DataField))
                End If
            Next
            If sec.Visible Then
                sec.subFormat()
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Preview window: one page at a time, scrolling, with next and previous page.
    ''' </summary>
    Public Class Viewer
        Inherits UserControl

        Private mdoc As Global.DataDynamics.ActiveReports.Document.Document
        Private mintPage As Integer
        Private mpicPage As New PictureBox With {.SizeMode = PictureBoxSizeMode.AutoSize}
        Private mlblPage As New System.Windows.Forms.Label With {.AutoSize = True, .Margin = New Padding(10, 8, 0, 0)}

        ''' <summary>
        ''' This viewer only pages and scrolls at a fixed 96 dpi, unlike the ActiveReports viewer,
        ''' whose toolbar also zooms and prints.
        ''' </summary>
        Public Sub New()
            Dim pnlTool As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 34}
            Dim pnlPage As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Gray}
            Dim btnPrev As New Button With {.Text = "◀ 前頁", .AutoSize = True}
            Dim btnNext As New Button With {.Text = "次頁 ▶", .AutoSize = True}

            AddHandler btnPrev.Click, Sub() subPage(mintPage - 1)
            AddHandler btnNext.Click, Sub() subPage(mintPage + 1)
            pnlTool.Controls.AddRange({btnPrev, btnNext, mlblPage})
            pnlPage.Controls.Add(mpicPage)
            Me.Controls.AddRange({pnlPage, pnlTool})
        End Sub

        Public Property Document As Global.DataDynamics.ActiveReports.Document.Document
            Get
                Return mdoc
            End Get
            Set(ByVal value As Global.DataDynamics.ActiveReports.Document.Document)
                mdoc = value
                subPage(0)
            End Set
        End Property

        Private Sub subPage(ByVal intPage As Integer)
            If intPage < 0 Or intPage >= mdoc.Pages.Count Then
                Exit Sub
            End If

            mintPage = intPage
            If mpicPage.Image IsNot Nothing Then
                mpicPage.Image.Dispose()
            End If
            mpicPage.Image = mdoc.fncImage(mintPage, 96)
            mlblPage.Text = (mintPage + 1) & " / " & mdoc.Pages.Count
        End Sub
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Document

    ''' <summary>
    ''' The pages of a report run.
    ''' </summary>
    Public Class Document
        Public PageWidth As Single = 11.69
        Public PageHeight As Single = 8.27
        Public Margin As Single = 0.4
        Public Pages As New List(Of Page)

        Friend Function fncBodyHeight() As Single
            Return PageHeight - 2 * Margin
        End Function

        Friend Function fncAddPage() As Page
            Pages.Add(New Page With {.msngWidth = PageWidth - 2 * Margin})
            Return Pages(Pages.Count - 1)
        End Function

        ''' <summary>
        ''' Draws a page (from 0) at the given resolution.
        ''' </summary>
        Public Function fncImage(ByVal intPage As Integer, ByVal intDpi As Integer) As Bitmap
            Dim bmp As New Bitmap(CInt(PageWidth * intDpi), CInt(PageHeight * intDpi))

            bmp.SetResolution(intDpi, intDpi)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                Pages(intPage).subDraw(g, intDpi, Margin, intPage + 1, Pages.Count)
            End Using
            Return bmp
        End Function

        ''' <summary>
        ''' Prints every page on the named printer, or on the default printer when the name is "",
        ''' as the same page images that the viewer and the PDF show.
        ''' </summary>
        Public Sub Print(ByVal strPrinterNm As String)
            ' Unlike ActiveReports, which sends text and lines to the printer as drawn content,
            ' this stub sends each page as a 200 dpi bitmap and shows no print or progress dialog.
            Dim intPage As Integer = 0

            Using pd As New PrintDocument
                If strPrinterNm <> "" Then
                    pd.PrinterSettings.PrinterName = strPrinterNm
                End If
                pd.DefaultPageSettings.Landscape = (PageWidth > PageHeight)
                pd.PrintController = New StandardPrintController
                AddHandler pd.PrintPage, Sub(sender As Object, e As PrintPageEventArgs)
                                             Using bmp As Bitmap = fncImage(intPage, 200)
                                                 e.Graphics.DrawImage(bmp, New RectangleF(0, 0, PageWidth * 100, PageHeight * 100))
                                             End Using
                                             intPage += 1
                                             e.HasMorePages = (intPage < Pages.Count)
                                         End Sub
                pd.Print()
            End Using
        End Sub
    End Class

    Public Class Page
        Public Bookmarks As New List(Of String)
        Friend msngWidth As Single
        Private mlstItem As New List(Of PageItem)

        Private Class PageItem
            Public rct As RectangleF
            Public ctl As ARControl
            Public strText As String
            Public colBack As Color
            Public enmSummary As SummaryRunning?
        End Class

        ''' <summary>
        ''' Keeps what the section shows now: its background and each visible control.
        ''' </summary>
        Friend Sub subAdd(ByVal sec As Section, ByVal sngTop As Single)
            If Not sec.BackColor.IsEmpty Then
                mlstItem.Add(New PageItem With {.rct = New RectangleF(0, sngTop, msngWidth, sec.Height), .colBack = sec.BackColor})
            End If

            For Each ctl As ARControl In sec.Controls.Where(Function(c) c.Visible)
                Dim item As New PageItem With {.rct = New RectangleF(ctl.Left, sngTop + ctl.Top, ctl.Width, ctl.Height), .ctl = ctl}

                If TypeOf ctl Is Label Then
                    item.strText = CType(ctl, Label).Text
                End If
                If TypeOf ctl Is TextBox AndAlso CType(ctl, TextBox).SummaryType = SummaryType.PageCount Then
                    item.enmSummary = CType(ctl, TextBox).SummaryRunning
                End If
                mlstItem.Add(item)
            Next
        End Sub

        ''' <summary>
        ''' Draws the page on a bitmap of sngScale pixels an inch, inside the margin.
        ''' </summary>
        Friend Sub subDraw(ByVal g As Graphics, ByVal sngScale As Single, ByVal sngMargin As Single, ByVal intPageNo As Integer, ByVal intPageCount As Integer)
            For Each item As PageItem In mlstItem
                Dim rct As New RectangleF((item.rct.X + sngMargin) * sngScale, (item.rct.Y + sngMargin) * sngScale, item.rct.Width * sngScale, item.rct.Height * sngScale)

                If item.ctl Is Nothing Then
                    Using brs As New SolidBrush(item.colBack)
                        g.FillRectangle(brs, rct)
                    End Using
                ElseIf TypeOf item.ctl Is Line Then
                    g.DrawLine(Pens.Black, rct.Left, rct.Top, rct.Right, rct.Bottom)
                Else
                    Dim lbl As Label = CType(item.ctl, Label)

                    ' ActiveReports controls carry their own Font; here every text uses the system
                    ' default font family, and only the size and bold are taken from the control.
                    Using fnt As New Font(SystemFonts.DefaultFont.FontFamily, lbl.FontSize * sngScale / 72, If(lbl.FontBold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel),
                          sf As New StringFormat With {.Alignment = lbl.Alignment, .LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.NoWrap}
                        g.DrawString(fncText(item, intPageNo, intPageCount), fnt, Brushes.Black, rct, sf)
                    End Using
                End If
            Next
        End Sub

        ''' <summary>
        ''' The texts on the page, page summaries included, in the order they were laid out.
        ''' </summary>
        Public Function fncTexts(ByVal intPageNo As Integer, ByVal intPageCount As Integer) As List(Of String)
            Return mlstItem.Where(Function(item) item.strText IsNot Nothing).Select(Function(item) fncText(item, intPageNo, intPageCount)).ToList
        End Function

        Private Function fncText(ByVal item As PageItem, ByVal intPageNo As Integer, ByVal intPageCount As Integer) As String
            If Not item.enmSummary.HasValue Then
                Return item.strText
            End If
            Return CStr(If(item.enmSummary = SummaryRunning.All, intPageNo, intPageCount))
        End Function
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Export.Pdf

    ''' <summary>
    ''' Saves a document as PDF, one page image a page.
    ''' </summary>
    Public Class PdfExport
        ''' <summary>
        ''' Each page is embedded as a 150 dpi PNG image, so the PDF has no selectable or searchable
        ''' text, unlike ActiveReports' PDF export, which writes text and lines as PDF content.
        ''' </summary>
        Public Sub Export(ByVal objDocument As Global.DataDynamics.ActiveReports.Document.Document, ByVal strFile As String)
            Using pdf As New PdfSharp.Pdf.PdfDocument
                For intI As Integer = 0 To objDocument.Pages.Count - 1
                    Dim pg As PdfSharp.Pdf.PdfPage = pdf.AddPage()

                    pg.Width = XUnit.FromInch(objDocument.PageWidth)
                    pg.Height = XUnit.FromInch(objDocument.PageHeight)
                    Using bmp As Bitmap = objDocument.fncImage(intI, 150), objStream As New MemoryStream
                        bmp.Save(objStream, ImageFormat.Png)
                        objStream.Position = 0
                        Using gfx As XGraphics = XGraphics.FromPdfPage(pg), img As XImage = XImage.FromStream(objStream)
                            gfx.DrawImage(img, 0, 0, pg.Width.Point, pg.Height.Point)
                        End Using
                    End Using
                Next
                pdf.Save(strFile)
            End Using
        End Sub
    End Class

End Namespace
