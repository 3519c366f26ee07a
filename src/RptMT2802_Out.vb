' Prints a slip listing with ActiveReports from the shared table gdtbMain, headed by the search
' conditions chosen on the print-range form. DataInitialize runs first: it adjusts the page
' header, fills the condition and caption labels through sub検索条件設定処理, registers the unbound fields
' and sets the progress maximum. FetchData then reads one row per call; a row with SUB = 0 fills
' the slip fields and hides the detail band, and any other row fills the line-item fields and
' shows it. Detail_Format bookmarks and shades each printed line, while mintI and mintBackColorCnt
' carry the position and colour parity between events.
Option Explicit On

Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document

''' <summary>
''' The report is driven by ActiveReports events rather than by a bound data source: the engine
''' raises DataInitialize once, then FetchData repeatedly until EOF, and Format for each detail band
''' it lays out, so all state the handlers share lives in the class-level fields below.
''' </summary>
Public Class RptMT2802_Out

    Inherits ActiveReport

    ''' <summary>
    ''' Zero-based index of the next gdtbMain row FetchData will read. It only grows, by exactly one
    ''' per fetched row, and also serves as the current count shown on the progress bar.
    ''' </summary>
    Dim mintI As Integer = 0 '//ADO用
    ''' <summary>
    ''' Parity counter for the detail band colour. The initial 1 is overwritten with 0 in
    ''' DataInitialize before any band is formatted, so the first printed line comes out white.
    ''' </summary>
    Dim mintBackColorCnt As Integer = 1 '//背景色変更用

    Dim mintGyo As Integer
    Dim mintDataMax As Integer    ' データ数（数字） 
    ''' <summary>
    ''' Evaluated as a field initializer, so it runs inside New after MyBase.New and before
    ''' InitializeReport. gdtbMain must already hold all its rows when the report object is created:
    ''' rows added afterwards are never fetched, and a gdtbMain of Nothing at that moment makes
    ''' construction fail with a NullReferenceException.
    ''' </summary>
    Dim mintDetailMax As Integer = gdtbMain.Rows.Count   ' 明細数

    Dim mintMaxPage As Integer    ' 最大ページ数
    Dim mintPage As Integer     ' ページカウント用
    Dim mbln1LinePrint As Boolean       ' １行印字フラグ

    Dim mintSeq As Integer        ' シーケンス番号
    Dim mintTenpo As Integer      ' 店舗

    Dim mintInitFlag As Integer

    ''' <summary>
    ''' The gdtbMain row most recently read by FetchData, kept at class level for the length of one
    ''' FetchData call while its columns are copied into the fields.
    ''' </summary>
    Dim Row_M As DataRow

    ''' <summary>
    ''' Order inside construction: the base constructor, then the field initializers (which capture
    ''' mintDetailMax), then InitializeReport. InitializeReport has to finish before the engine
    ''' raises any event, because every handler reaches its sections and controls through the fields
    ''' it assigns.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '//ADO
        InitializeReport()

        mintGyo = 0

    End Sub

    ''' <summary>
    ''' The sections are declared WithEvents so the Handles clause on Detail_Format can attach to
    ''' Detail; the handler is hooked up when InitializeReport assigns the field, so the Format
    ''' event is only caught after that assignment.
    ''' </summary>
    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents GrpHead As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents GrpHDENP As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents GrpFDENP As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Label19 As DataDynamics.ActiveReports.Label
    Private lblTENPOCD As DataDynamics.ActiveReports.Label
    Private lblTENPONM As DataDynamics.ActiveReports.Label
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private lbl13 As DataDynamics.ActiveReports.Label
    Private lblH1 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH2 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH8 As DataDynamics.ActiveReports.Label
    Private lblH7 As DataDynamics.ActiveReports.Label
    Private lblH9 As DataDynamics.ActiveReports.Label
    Private lblH3 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    Private lblH17 As DataDynamics.ActiveReports.Label
    Private lblS_DATE As DataDynamics.ActiveReports.Label
    Private lblREGNO As DataDynamics.ActiveReports.Label
    Private lblDENP As DataDynamics.ActiveReports.Label
    Private lblKUBNNM As DataDynamics.ActiveReports.Label
    Private lblKYAKU As DataDynamics.ActiveReports.Label
    Private lblTANTO As DataDynamics.ActiveReports.Label
    Private lblKyakuNM As DataDynamics.ActiveReports.Label
    Private Label2 As DataDynamics.ActiveReports.Label
    Private Label8 As DataDynamics.ActiveReports.Label
    Private lblGYO As DataDynamics.ActiveReports.Label
    Private lblJAN As DataDynamics.ActiveReports.Label
    Private lblBUMON As DataDynamics.ActiveReports.Label
    Private lblNM As DataDynamics.ActiveReports.Label
    Private lblKOSU As DataDynamics.ActiveReports.Label
    Private lblTENPO As DataDynamics.ActiveReports.Label
    Private lblDKINS As DataDynamics.ActiveReports.Label
    Private lblUKINS As DataDynamics.ActiveReports.Label
    Private Label7 As DataDynamics.ActiveReports.Label
    Private lblSUM_D_URKEIS As DataDynamics.ActiveReports.TextBox
    Private lblSUM_D_KOSU As DataDynamics.ActiveReports.TextBox
    Private Label33 As DataDynamics.ActiveReports.Label
    Private Line As DataDynamics.ActiveReports.Line
    Private Label As DataDynamics.ActiveReports.Label
    Private Line3 As DataDynamics.ActiveReports.Line
    Private TextBox As DataDynamics.ActiveReports.TextBox
    Private TextBox1 As DataDynamics.ActiveReports.TextBox
    Private TextBox2 As DataDynamics.ActiveReports.TextBox
    Private TextBox3 As DataDynamics.ActiveReports.TextBox
    Private TextBox4 As DataDynamics.ActiveReports.TextBox
    Private TextBox5 As DataDynamics.ActiveReports.TextBox
    Private TextBox6 As DataDynamics.ActiveReports.TextBox
    Private TextBox7 As DataDynamics.ActiveReports.TextBox
    Private TextBox8 As DataDynamics.ActiveReports.TextBox
    Private TextBox9 As DataDynamics.ActiveReports.TextBox

#Region " ActiveReport デザイナで生成されたコード "

    'ActiveReport はコンポーネントをサポートしません。ユーザーのレポート設計を手動で変更する場合、
    '通常は修正の中で行います (データの変更、追加、または削除など)。

    Public Sub InitializeReport()
        ' The sections and controls looked up below all come from this embedded layout, so the
        ' resource name given here must match the layout resource in the assembly for any of the
        ' following lookups to find something.
        Me.LoadLayout(Me.GetType, "MT2802.RptMT2802_Out.rpx")    ' ソース ファイル名
        ' Sections are found by the names given in the layout file; renaming a section in the
        ' designer without changing the string here leaves the lookup without a matching section.
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHead = CType(Me.Sections("GrpHead"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpHDENP = CType(Me.Sections("GrpHDENP"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GrpFDENP = CType(Me.Sections("GrpFDENP"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        ' Controls are taken by their position inside each section, so the index order in these
        ' casts mirrors the order of controls in the layout file. Adding, deleting or reordering a
        ' control in the designer shifts the indexes and either makes a CType cast fail or binds a
        ' field to the wrong control.
        Me.Label1 = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.PageHeader.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtHead = CType(Me.PageHeader.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(Me.PageHeader.Controls(7), DataDynamics.ActiveReports.Label)
        Me.txtPage = CType(Me.PageHeader.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.PageHeader.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.PageHeader.Controls(10), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.PageHeader.Controls(11), DataDynamics.ActiveReports.Label)
        ' GrpHead holds 65 controls, indexes 0 to 64: the ten condition label sets lbl1 to lbl10
        ' with their From, To and Kara labels, the notes lbl11 to lbl13 and the captions lblH1 to
        ' lblH17, all filled by sub検索条件設定処理 rather than by data binding.
        Me.Line1 = CType(Me.GrpHead.Controls(0), DataDynamics.ActiveReports.Line)
        Me.Label19 = CType(Me.GrpHead.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblTENPOCD = CType(Me.GrpHead.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblTENPONM = CType(Me.GrpHead.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lbl1 = CType(Me.GrpHead.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(Me.GrpHead.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(Me.GrpHead.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(Me.GrpHead.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(Me.GrpHead.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(Me.GrpHead.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lbl1Kara = CType(Me.GrpHead.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = CType(Me.GrpHead.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lbl4Kara = CType(Me.GrpHead.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = CType(Me.GrpHead.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lbl1From = CType(Me.GrpHead.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(Me.GrpHead.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(Me.GrpHead.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(Me.GrpHead.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(Me.GrpHead.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(Me.GrpHead.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(Me.GrpHead.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(Me.GrpHead.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = CType(Me.GrpHead.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = CType(Me.GrpHead.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(Me.GrpHead.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(Me.GrpHead.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(Me.GrpHead.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(Me.GrpHead.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(Me.GrpHead.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(Me.GrpHead.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = CType(Me.GrpHead.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = CType(Me.GrpHead.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(Me.GrpHead.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(Me.GrpHead.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(Me.GrpHead.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(Me.GrpHead.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(Me.GrpHead.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(Me.GrpHead.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = CType(Me.GrpHead.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(Me.GrpHead.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(Me.GrpHead.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(Me.GrpHead.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(Me.GrpHead.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = CType(Me.GrpHead.Controls(43), DataDynamics.ActiveReports.Label)
        Me.LineHead = CType(Me.GrpHead.Controls(44), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(Me.GrpHead.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(Me.GrpHead.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl13 = CType(Me.GrpHead.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lblH1 = CType(Me.GrpHead.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lblH4 = CType(Me.GrpHead.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lblH5 = CType(Me.GrpHead.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lblH2 = CType(Me.GrpHead.Controls(51), DataDynamics.ActiveReports.Label)
        Me.lblH6 = CType(Me.GrpHead.Controls(52), DataDynamics.ActiveReports.Label)
        Me.lblH8 = CType(Me.GrpHead.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lblH7 = CType(Me.GrpHead.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lblH9 = CType(Me.GrpHead.Controls(55), DataDynamics.ActiveReports.Label)
        Me.lblH3 = CType(Me.GrpHead.Controls(56), DataDynamics.ActiveReports.Label)
        Me.lblH10 = CType(Me.GrpHead.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lblH11 = CType(Me.GrpHead.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lblH12 = CType(Me.GrpHead.Controls(59), DataDynamics.ActiveReports.Label)
        Me.lblH13 = CType(Me.GrpHead.Controls(60), DataDynamics.ActiveReports.Label)
        Me.lblH14 = CType(Me.GrpHead.Controls(61), DataDynamics.ActiveReports.Label)
        Me.lblH15 = CType(Me.GrpHead.Controls(62), DataDynamics.ActiveReports.Label)
        Me.lblH16 = CType(Me.GrpHead.Controls(63), DataDynamics.ActiveReports.Label)
        Me.lblH17 = CType(Me.GrpHead.Controls(64), DataDynamics.ActiveReports.Label)
        ' Detail_Format reads the text of lblS_DATE, lblREGNO, lblDENP and lblKUBNNM from this
        ' section, together with lblTENPONM from GrpHead, to build each detail line's bookmark.
        Me.lblS_DATE = CType(Me.GrpHDENP.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblREGNO = CType(Me.GrpHDENP.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblDENP = CType(Me.GrpHDENP.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblKUBNNM = CType(Me.GrpHDENP.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblKYAKU = CType(Me.GrpHDENP.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblTANTO = CType(Me.GrpHDENP.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblKyakuNM = CType(Me.GrpHDENP.Controls(6), DataDynamics.ActiveReports.Label)
        Me.Label2 = CType(Me.GrpHDENP.Controls(7), DataDynamics.ActiveReports.Label)
        Me.Label8 = CType(Me.GrpHDENP.Controls(8), DataDynamics.ActiveReports.Label)
        ' lblTENPO sits in the detail band and supplies the store part of each bookmark built in
        ' Detail_Format.
        Me.lblGYO = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblJAN = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblBUMON = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblNM = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblKOSU = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblTENPO = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblDKINS = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblUKINS = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.Label)
        Me.Label7 = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.Label)
        ' Slip footer controls, indexes 0 to 15; nothing in this class assigns their text or
        ' visibility directly.
        Me.lblSUM_D_URKEIS = CType(Me.GrpFDENP.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.lblSUM_D_KOSU = CType(Me.GrpFDENP.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.Label33 = CType(Me.GrpFDENP.Controls(2), DataDynamics.ActiveReports.Label)
        Me.Line = CType(Me.GrpFDENP.Controls(3), DataDynamics.ActiveReports.Line)
        Me.Label = CType(Me.GrpFDENP.Controls(4), DataDynamics.ActiveReports.Label)
        Me.Line3 = CType(Me.GrpFDENP.Controls(5), DataDynamics.ActiveReports.Line)
        Me.TextBox = CType(Me.GrpFDENP.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.TextBox1 = CType(Me.GrpFDENP.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.TextBox2 = CType(Me.GrpFDENP.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.TextBox3 = CType(Me.GrpFDENP.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.TextBox4 = CType(Me.GrpFDENP.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.TextBox5 = CType(Me.GrpFDENP.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.TextBox6 = CType(Me.GrpFDENP.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.TextBox7 = CType(Me.GrpFDENP.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.TextBox8 = CType(Me.GrpFDENP.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.TextBox9 = CType(Me.GrpFDENP.Controls(15), DataDynamics.ActiveReports.TextBox)

    End Sub

#End Region

    ''' <summary>
    ''' Runs once before the first FetchData. Its order matters: the layout tweaks and condition
    ''' labels first, then the unbound fields are registered, and only after Fields.Add can values
    ''' be assigned to them here or in FetchData.
    ''' </summary>
    Private Sub RptMT2802_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize

        ' With gintIniTotalPage = 1 the page header changes: Label6 moves to Left 9.66,
        ' txtTotalPage gets SummaryRunning.All, and the page number box txtPage and Label5 are
        ' hidden. Any other value leaves the header exactly as designed in the layout.
        If gintIniTotalPage = 1 Then
            Me.Label6.Left = 9.66
            Me.txtTotalPage.SummaryRunning = SummaryRunning.All
            Me.txtPage.Visible = False
            Me.Label5.Visible = False
        End If

        ' Fills the condition, note and caption labels in GrpHead. It touches only controls and
        ' global data, never Me.Fields, so it can run before the fields are registered.
        sub検索条件設定処理()

        ' Registers one unbound field for each value the code assigns; all 38 names used with
        ' Me.Fields(...) in this class appear in this list, and a name used in FetchData must be
        ' added here so the lookup has a field to set.
        Me.Fields.Add("PGMID")
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("TITLE")
        Me.Fields.Add("DENP_KEY")
        Me.Fields.Add("TENPO")
        Me.Fields.Add("TENPOCD")
        Me.Fields.Add("TENPONM")
        Me.Fields.Add("S_DATE")
        Me.Fields.Add("KUBNNM")
        Me.Fields.Add("DDATE")
        Me.Fields.Add("REGNO")
        Me.Fields.Add("DENP")
        Me.Fields.Add("KYAKU")
        Me.Fields.Add("KYAKUNM")
        Me.Fields.Add("TANTO")
        Me.Fields.Add("TANTONM")
        Me.Fields.Add("GYO")
        Me.Fields.Add("JAN")
        Me.Fields.Add("BUMON")
        Me.Fields.Add("NM")
        Me.Fields.Add("KOSU")
        Me.Fields.Add("URKIN")
        Me.Fields.Add("URKEI")
        Me.Fields.Add("TAXNM")
        Me.Fields.Add("SUM_KOSU")
        Me.Fields.Add("SUM_URKEI")
        Me.Fields.Add("NAME1")
        Me.Fields.Add("AMT1")
        Me.Fields.Add("NAME2")
        Me.Fields.Add("AMT2")
        Me.Fields.Add("NAME3")
        Me.Fields.Add("AMT3")
        Me.Fields.Add("NAME4")
        Me.Fields.Add("AMT4")
        Me.Fields.Add("NAME5")
        Me.Fields.Add("AMT5")

        ' Resets the colour parity and the page and line counters before any row is fetched;
        ' mintBackColorCnt = 0 is what makes the first detail line white.
        mintBackColorCnt = 0
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True

        ' Run-wide header values are set once here; FetchData never assigns PGMID, VER, SEQ, DATE
        ' or TITLE, so the same text stays on every page.
        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER
        ' The "#######0" mask prints the sequence as a plain integer with at least one digit and
        ' no thousands separator, so 42 prints as "42" and 0 as "0".
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")

        ' Characters in the mask that are not date codes are copied through unchanged, so the text
        ' is the label followed by the current date and a 24-hour time. Now is read once, when
        ' DataInitialize runs, not per page.
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")
        Me.Fields("TITLE").Value = gHeaderTitle

        '//プログレスバー最大値設定
        gcntFP.mcntFPintPbar(0) = mintDetailMax

    End Sub

    ''' <summary>
    ''' Called by the engine for each record until EOF is set True. Each call consumes exactly one
    ''' gdtbMain row, fills the fields for that row's kind, advances mintI, updates the progress
    ''' display and reports EOF = False so the engine prints the record. Fields not assigned on a
    ''' call keep the value from an earlier call, which is how a line-item row still carries the
    ''' slip values set by the slip-level row before it.
    ''' </summary>
    Private Sub RptMT2802_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData

        ' mintI runs from 0 to mintDetailMax - 1. It is compared against the count taken at
        ' construction, not against the current gdtbMain.Rows.Count.
        If mintI > (mintDetailMax - 1) Then
            ' Setting EOF and leaving before any assignment ends the data without producing an
            ' extra record. With an empty gdtbMain (mintDetailMax = 0) the very first call stops
            ' here, so no record is printed and the progress display is never updated.
            eArgs.EOF = True
            Exit Sub
        End If

        ' Rows are read strictly in table order. The slip values printed alongside a line item are
        ' whatever the most recent SUB = 0 row assigned, so each slip's SUB = 0 row has to come
        ' before its line items in gdtbMain.
        Row_M = gdtbMain.Rows(mintI)

        ' The store fields are set on every row, whether slip-level or line item. TENPO and
        ' TENPOCD get the same text; the "####0" mask drops leading zeros, so a store value of 12
        ' prints as "12".
        Me.Fields("TENPO").Value = Format(CInt(Row_M.Item("TENPO")), "####0")
        Me.Fields("TENPOCD").Value = Format(CInt(Row_M.Item("TENPO")), "####0")
        ' The store name is looked up through FncTenpo_Nm_Get on every fetched row, even when the
        ' store has not changed from the previous row.
        Me.Fields("TENPONM").Value = FncTenpo_Nm_Get(CInt(Row_M.Item("TENPO")))

        ' Joins store, sale date, register and slip number at fixed widths 5, 8, 4 and 8, giving a
        ' 25-character key that changes whenever any part changes, as long as each part fits its
        ' width. Example: TENPO 12, SDATE 1234567, REGNO 3, DENP 456 give "00012" & "01234567" &
        ' "0003" & "00000456" = "0001201234567000300000456". A value wider than its mask prints in
        ' full and lengthens the key.
        Me.Fields("DENP_KEY").Value = Format(CInt(Row_M.Item("TENPO")), "00000") & Format(CInt(Row_M.Item("SDATE")), "00000000") & Format(CInt(Row_M.Item("REGNO")), "0000") & Format(CInt(Row_M.Item("DENP")), "00000000")
        ' SUB = 0 marks a slip-level row; every other value is handled as a line item. CInt throws
        ' on DBNull, so SUB must hold a value on every row, and so must TENPO, SDATE, REGNO and
        ' DENP used for the key above.
        If CInt(Row_M.Item("SUB")) = 0 Then

            ' Hiding Detail keeps the slip-level row from printing as a line item; its values
            ' reach the page only through the fields assigned below.
            Me.Detail.Visible = False

            ' SDATE holds the date as an integer; the "0000/00/00" mask splits an eight-digit
            ' value into groups of four, two and two separated by slashes.
            Me.Fields("S_DATE").Value = Format(CInt(Row_M.Item("SDATE")), "0000/00/00")
            ' KUBN picks the status text: 1 prints no second date, while 2 and 3 print DDATE in
            ' parentheses. A KUBN outside 1 to 3 assigns neither field, so KUBNNM and DDATE keep
            ' the text from the previous slip-level row.
            Select Case CInt(Row_M.Item("KUBN"))
                Case 1
                    Me.Fields("KUBNNM").Value = "取置中"
                    Me.Fields("DDATE").Value = ""

                Case 2
                    Me.Fields("KUBNNM").Value = "引渡済み"
                    ' DDATE is read only for statuses 2 and 3, so for status 1 the column is never
                    ' converted and may be empty without stopping the report.
                    Me.Fields("DDATE").Value = "(" & Format(CInt(Row_M.Item("DDATE")), "0000/00/00") & ")"

                Case 3
                    Me.Fields("KUBNNM").Value = "取消"
                    Me.Fields("DDATE").Value = "(" & Format(CInt(Row_M.Item("DDATE")), "0000/00/00") & ")"

            End Select

            ' REGNO goes through CInt first, while DENP and KYAKU are handed to Format as they
            ' come from the row, so their column types decide how the "#0" mask is applied.
            Me.Fields("REGNO").Value = Format(CInt(Row_M.Item("REGNO")), "#0")
            Me.Fields("DENP").Value = Format(Row_M.Item("DENP"), "#0")
            Me.Fields("KYAKU").Value = Format(Row_M.Item("KYAKU"), "#0")
            ' CStr throws on DBNull, so KNAME must hold a value on every slip-level row.
            Me.Fields("KYAKUNM").Value = CStr(Row_M.Item("KNAME"))
            Me.Fields("TANTO").Value = Format(CLng(Row_M.Item("TANTO")), "#0")
            ' Staff code and staff name come from the same CLng value; the name is looked up
            ' through fncTANTO_Nm_Get.
            Me.Fields("TANTONM").Value = fncTANTO_Nm_Get(CLng(Row_M.Item("TANTO")))
            ' The slip totals are taken from the slip-level row itself, SUM_KOSU from its KOSU
            ' column and SUM_URKEI from its URKEIS column; this code does not add up the line
            ' items. "#,##0" inserts separators and rounds to whole units, so 1234 prints "1,234".
            Me.Fields("SUM_KOSU").Value = Format(CDec(Row_M.Item("KOSU")), "#,##0")
            Me.Fields("SUM_URKEI").Value = Format(CDec(Row_M.Item("URKEIS")), "#,##0")

            ' All five tender slots follow the same rule: an amount of exactly 0 blanks both name
            ' and amount, otherwise the name is looked up from the matching DKUBN code and the
            ' amount printed with separators, rounded to a whole unit, so 12345.6 prints "12,346".
            ' The DKUBN column is read only when its amount is not zero.
            If CDec(Row_M.Item("DATA1")) = 0 Then
                Me.Fields("NAME1").Value = ""
                Me.Fields("AMT1").Value = ""
            Else
                Me.Fields("NAME1").Value = fncTENDER_Nm_Get(CLng(Row_M.Item("DKUBN1")))
                Me.Fields("AMT1").Value = Format(CDec(Row_M.Item("DATA1")), "#,##0")
            End If
            ' Slot 2 repeats the slot 1 rule with DATA2 and DKUBN2; assigning "" in the zero
            ' branch also clears any text left from the previous slip.
            If CDec(Row_M.Item("DATA2")) = 0 Then
                Me.Fields("NAME2").Value = ""
                Me.Fields("AMT2").Value = ""
            Else
                Me.Fields("NAME2").Value = fncTENDER_Nm_Get(CLng(Row_M.Item("DKUBN2")))
                Me.Fields("AMT2").Value = Format(CDec(Row_M.Item("DATA2")), "#,##0")
            End If
            If CDec(Row_M.Item("DATA3")) = 0 Then
                Me.Fields("NAME3").Value = ""
                Me.Fields("AMT3").Value = ""
            Else
                Me.Fields("NAME3").Value = fncTENDER_Nm_Get(CLng(Row_M.Item("DKUBN3")))
                Me.Fields("AMT3").Value = Format(CDec(Row_M.Item("DATA3")), "#,##0")
            End If
            If CDec(Row_M.Item("DATA4")) = 0 Then
                Me.Fields("NAME4").Value = ""
                Me.Fields("AMT4").Value = ""
            Else
                Me.Fields("NAME4").Value = fncTENDER_Nm_Get(CLng(Row_M.Item("DKUBN4")))
                Me.Fields("AMT4").Value = Format(CDec(Row_M.Item("DATA4")), "#,##0")
            End If
            ' Slot 5 is the last one; the slots are written out one by one, so another slot would
            ' need its own block here and its NAME and AMT fields registered in DataInitialize.
            If CDec(Row_M.Item("DATA5")) = 0 Then
                Me.Fields("NAME5").Value = ""
                Me.Fields("AMT5").Value = ""
            Else
                Me.Fields("NAME5").Value = fncTENDER_Nm_Get(CLng(Row_M.Item("DKUBN5")))
                Me.Fields("AMT5").Value = Format(CDec(Row_M.Item("DATA5")), "#,##0")
            End If

        Else
            ' The detail band is shown again for every line item, because the previous call may
            ' have hidden it for a slip-level row.
            Me.Detail.Visible = True

            ' Only line-item fields are set in this branch. JAN is converted with CLng rather than
            ' CInt, so it accepts values beyond Integer's range; BUMON uses "###0", which also
            ' prints 0 as "0".
            Me.Fields("GYO").Value = Format(CInt(Row_M.Item("GYO")), "#0")
            Me.Fields("JAN").Value = Format(CLng(Row_M.Item("JAN")), "#0")
            Me.Fields("BUMON").Value = Format(CInt(Row_M.Item("BUMON")), "###0")
            ' CStr throws on DBNull, so JNAME must hold a value on every line-item row.
            Me.Fields("NM").Value = CStr(Row_M.Item("JNAME"))
            ' The quantity uses the same separator and rounding mask as the slip totals.
            Me.Fields("KOSU").Value = Format(CDec(Row_M.Item("KOSU")), "#,##0")

            ' TAX chooses both the label and which amount columns are printed: 0 and 2 read URKIN
            ' and URKEI, while 1 reads URKINS and URKEIS. A TAX outside 0 to 2 assigns none of the
            ' three fields, so they keep the previous line item's text.
            Select Case CInt(Row_M.Item("TAX"))
                Case 0 '//外税の場合
                    Me.Fields("TAXNM").Value = "外税"
                    Me.Fields("URKIN").Value = Format(CDec(Row_M.Item("URKIN")), "#,##0")
                    Me.Fields("URKEI").Value = Format(CDec(Row_M.Item("URKEI")), "#,##0")

                Case 1 '//内税の場合
                    Me.Fields("TAXNM").Value = "内税"
                    ' For TAX = 1 the amounts come from the columns ending in S, the same column
                    ' family the slip total SUM_URKEI is taken from.
                    Me.Fields("URKIN").Value = Format(CDec(Row_M.Item("URKINS")), "#,##0")
                    Me.Fields("URKEI").Value = Format(CDec(Row_M.Item("URKEIS")), "#,##0")

                Case 2 '//非課税の場合
                    Me.Fields("TAXNM").Value = "非課税"
                    Me.Fields("URKIN").Value = Format(CDec(Row_M.Item("URKIN")), "#,##0")
                    Me.Fields("URKEI").Value = Format(CDec(Row_M.Item("URKEI")), "#,##0")

            End Select

        End If

        ' mintI is counted after the row is read, so on the last row the progress value equals
        ' mintDetailMax.
        mintI += 1

        '//プログレスバー現在件数設定
        gcntFP.mcntFPintPbar(1) = mintI
        ' Progress is reported after every row, as mintI out of the maximum set in DataInitialize;
        ' with 200 rows, the tenth call reports 10 of 200 and the last reports 200 of 200.
        gcntFP.cntsubFP_Disp(6) 'プログレスバー表示

        ' EOF = False tells the engine a record was produced; EOF is set True only by the bound
        ' check at the top of this method.
        eArgs.EOF = False

    End Sub

    ''' <summary>
    ''' Runs when a detail band is laid out for printing. It reads label text rather than fields, so
    ''' the bookmark uses the text currently held by those labels. The backslash in the bookmark
    ''' text splits it into two levels, store above and the date, register, slip and status part
    ''' below, so lines of one slip collect under the same entries.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format

        '//ポップアップ用のタイトル設定
        Me.Detail.AddBookmark("(店舗：" & Me.lblTENPO.Text & ")" & Me.lblTENPONM.Text & "\" & "(売上日付：" & Me.lblS_DATE.Text & ")" & "(Reg：" & Me.lblREGNO.Text & ")" & "(伝票番号：" & Me.lblDENP.Text & ")" & "(区分：" & Me.lblKUBNNM.Text & ")")

        ' The band colour depends only on the running counter mintBackColorCnt, not on the slip or
        ' store, so a new slip does not restart at white.
        If mintBackColorCnt Mod 2 = 0 Then '//偶数の場合背景色を白に
            Me.Detail.BackColor = System.Drawing.Color.White
        Else '//奇数の場合背景色をグレイに
            Me.Detail.BackColor = System.Drawing.Color.WhiteSmoke
        End If
        ' Incremented after the colour is chosen, so counts 0, 1, 2 give white, WhiteSmoke, white
        ' in turn.
        mintBackColorCnt = mintBackColorCnt + 1
    End Sub

    ''' <summary>
    ''' Builds the condition block and captions in GrpHead. Conditions are collected into a scratch
    ''' DataTable, read back in POSY order, copied into a fresh table in that order and handed to
    ''' Sub検索条件設定, which shows at most the first ten. After that the three radio-button notes and
    ''' the two sets of column captions are copied from global arrays.
    ''' </summary>
    Private Sub sub検索条件設定処理()    '2005/04/28
        Dim dtbwork As New DataTable
        Dim dtbtitletmp As DataTable
        Dim dvw As DataView
        Dim strSort As String = " POSY " ' ソート文字作成
        Dim i As Integer                ' バインド制御用

        ' The scratch table is new here, so adding its five columns cannot clash with existing
        ' ones.
        Call subdtbTitle_New_Set(dtbwork) ' 検索条件を登録するテーブルのフォーマット

        ' i starts at -1 because Sub検索条件格納 adds one before each row it creates; on return it
        ' equals the row count minus one, the last index Sub検索条件設定 reads. With no rows it stays
        ' -1, the later loop runs zero times and no condition label is shown.
        i = -1
        Call Sub検索条件格納(dtbwork, i)   ' 帳票設定画面からの条件をテーブルに格納

        ' The DefaultView is used only to read the rows in POSY order; dtbwork itself stays in
        ' insertion order.
        dvw = dtbwork.DefaultView                       ' ビュー作成
        ' Clone copies the columns, including their defaults, but no rows, giving an empty table
        ' of the same shape to receive the sorted rows.
        dtbtitletmp = dtbwork.Clone                     '該当条件検索結果の空テーブル作成

        ' With no direction given the view sorts ascending, so the smallest POSY fills lbl1.
        dvw.Sort = strSort

        ' 行作成
        Dim drv As DataRowView
        ' ImportRow copies each row into dtbtitletmp, so the copies remain after the original
        ' table is cleared below.
        For Each drv In dvw
            dtbtitletmp.ImportRow(drv.Row)
        Next
        dtbwork.Clear() '検索条件バッファテーブルを削除

        ' From here dtbwork refers to the sorted copy; the row count has not changed, so i still
        ' matches its last index.
        dtbwork = dtbtitletmp           '該当条件検索結果の空テーブル

        ' intmax is passed by value, so this call cannot change i.
        Call Sub検索条件設定(dtbwork, i)  '検索条件をテーブルからレポートに設定

        dtbwork = Nothing

        Dim intRbnNo As Integer
        '***************************************
        'ヘッダー備考欄ラジオボタン設定
        '***************************************
        'ラジオボタン選択状態のヘッダーインデックス
        intRbnNo = 2       'インデックス設定

        ' Each of the three notes is shown only when its entry's mintFlag is 1. The text is the
        ' group name, two spaces, then the caption picked by the matching gintRbn type 1 to 8; a
        ' type outside 1 to 8 leaves the label visible with its designer text. Entry 2 feeds
        ' lbl11, entry 1 feeds lbl12 and entry 3 feeds lbl13.
        If gudtラジオボックス項目Data(intRbnNo).mintFlag = 1 Then
            Me.lbl11.Visible = True

            Select Case gintRbn2_Type
                Case 1
                    ' Example: with gintRbn2_Type = 3 the label reads the group name, two spaces,
                    ' then mstrchkNm3 of entry 2.
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm1
                Case 2
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm2
                Case 3
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm3
                Case 4
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm4
                Case 5
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm5
                Case 6
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm6
                Case 7
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm7
                Case 8
                    Me.lbl11.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm8
            End Select
        End If

        ' Entry 1 and gintRbn1_Type drive lbl12, with the same 1-to-8 caption selection as above.
        intRbnNo = 1       'インデックス設定

        If gudtラジオボックス項目Data(intRbnNo).mintFlag = 1 Then
            Me.lbl12.Visible = True

            Select Case gintRbn1_Type
                Case 1
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm1
                Case 2
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm2
                Case 3
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm3
                Case 4
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm4
                Case 5
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm5
                Case 6
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm6
                Case 7
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm7
                Case 8
                    Me.lbl12.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm8
            End Select
        End If

        ' Entry 3 and gintRbn3_Type drive lbl13, with the same 1-to-8 caption selection.
        intRbnNo = 3         'インデックス設定

        If gudtラジオボックス項目Data(intRbnNo).mintFlag = 1 Then

            Me.lbl13.Visible = True

            Select Case gintRbn3_Type
                Case 1
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm1
                Case 2
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm2
                Case 3
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm3
                Case 4
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm4
                Case 5
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm5
                Case 6
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm6
                Case 7
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm7
                Case 8
                    Me.lbl13.Text = gudtラジオボックス項目Data(intRbnNo).mstrGbxNm & Microsoft.VisualBasic.Space(2) & gudtラジオボックス項目Data(intRbnNo).mstrchkNm8
            End Select
        End If

        '帳票ヘッダー設定処理 **************************************************************************************
        Dim intLHNo As Integer
        '店舗計項目
        intLHNo = 1
        ' Entry 1 is offset by two: its captions 3 to 11 go to lblH1 to lblH9, and its captions 1
        ' and 2 are not used here.
        lblH1.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm3
        lblH2.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm4
        lblH3.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm5
        lblH4.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm6
        lblH5.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm7
        lblH6.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm8
        lblH7.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm9
        lblH8.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm10
        lblH9.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm11

        '伝票項目
        intLHNo += 1
        ' Entry 2 maps one to one: its captions 1 to 8 go to lblH10 to lblH17.
        lblH10.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm1
        lblH11.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm2
        lblH12.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm3
        lblH13.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm4
        lblH14.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm5
        lblH15.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm6
        lblH16.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm7
        lblH17.Text = gudt帳票ヘッダー項目Data(intLHNo).mstrHeaderNm8
        '帳票ヘッダー設定処理　おわり *******************************************************************************

    End Sub

    ''' <summary>
    ''' Defines the five columns of the condition table and their defaults. A row whose TO or TOFLAG
    ''' is never set keeps "" and 0, which Sub検索条件設定 treats as having no upper bound. It must be
    ''' given a table without these columns, since adding a column name that already exists throws
    ''' DuplicateNameException.
    ''' </summary>
    Private Sub subdtbTitle_New_Set(ByRef dtbtitle As DataTable)
        dtbtitle.Clear()
        dtbtitle.Columns.Add("NAME", GetType(String))       ' 見出し名
        dtbtitle.Columns.Add("POSY", GetType(Int32))        ' 表示位置
        dtbtitle.Columns.Add("FROM", GetType(String))       ' 開始
        ' The column is named "To" while the other methods write "TO"; DataTable column lookup
        ' ignores case when only one column matches, so both names reach this column.
        dtbtitle.Columns.Add("To", GetType(String))         ' 終了
        dtbtitle.Columns.Add("TOFLAG", GetType(Int32))      ' 終了有フラグ
        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0
    End Sub

    ''' <summary>
    ''' Appends one row per condition to show, reading gFrmプリント範囲 and its gudt項目Data entries 1 to 23
    ''' in number order. Most items add a row only when mintFlag is 1, with From and To text from
    ''' the item's pair of text boxes and TOFLAG copied from mintToTxtFlag. Items 1, 6, 7, 8 and 19
    ''' add a "自由選択" row with no upper bound when mintFlag is 10 or 11. intJ rises by one per row
    ''' added, so on return it is the last row's index.
    ''' </summary>
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)

        Dim drrTitle As DataRow

        ' The index selects gudt項目Data(i). Items are visited in number order; display order
        ' comes only from POSY.
        For i As Integer = 1 To 23
            ' The With block supplies the .gudt項目Data lookups; the text boxes are still reached
            ' through the full gFrmプリント範囲 name.
            With gFrmプリント範囲
                Select Case i
                    Case 1
                        ' The store row is added when the item is flagged or when gintIni処理店舗 is
                        ' anything other than 99999. Only with 99999 are the To text and TOFLAG
                        ' filled; otherwise the row keeps TOFLAG 0 and shows a single store in
                        ' From. Example: gintIni処理店舗 = 5 with mintFlag = 0 still yields a store
                        ' row with From only.
                        If .gudt項目Data(i).mintFlag = 1 Or gintIni処理店舗 <> 99999 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            ' Asterisks in the item name are removed before it is printed.
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txt店舗From.Text
                            If gintIni処理店舗 = 99999 Then
                                drrTitle.Item("TO") = gFrmプリント範囲.txt店舗To.Text
                                drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                        ' This check is separate from the one above, so with mintFlag 10 or 11 and
                        ' gintIni処理店舗 not 99999 the store item adds two rows.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = "自由選択"
                            drrTitle.Item("TO") = ""
                            drrTitle.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 2
                        ' The year-month row depends on whether lbl年月 is visible on the form, not
                        ' on mintFlag.
                        If gFrmプリント範囲.lbl年月.Visible Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            '2006/02/22******ーーーーーーーーーーーーーーーーーーー
                            drrTitle.Item("FROM") = gFrmプリント範囲.txt年月From.Text

                            ' Both ends of the year-month range are always stored; whether the To
                            ' side prints depends only on mintToTxtFlag.
                            drrTitle.Item("TO") = gFrmプリント範囲.txt年月To.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 3
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            '2006/02/22******ーーーーーーーーーーーーーーーーーーー
                            'シングル日付のみの場合fromに表示する
                            drrTitle.Item("FROM") = gFrmプリント範囲.txt日付From.Text

                            ' When the date To box is hidden only FROM is set and TOFLAG keeps its
                            ' default 0, so a single date prints without a range.
                            If gFrmプリント範囲.txt日付To.Visible Then
                                drrTitle.Item("TO") = gFrmプリント範囲.txt日付To.Text
                                drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 4
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txt大分類From.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txt大分類To.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 5
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txt分類From.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txt分類To.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 6
                        '部門の場合は自由選択かどうかも条件格納する
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")

                            drrTitle.Item("FROM") = gFrmプリント範囲.txt部門From.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txt部門To.Text

                            '2006/06/09---------------------------
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            '----------------------------------
                            dtbTitle.Rows.Add(drrTitle)
                        End If

                        ' As with the store item, a free-selection flag adds a row with the fixed
                        ' FROM text, an empty TO and TOFLAG 0. Because mintFlag holds one value,
                        ' only one of the two blocks for this item can add a row.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")

                            drrTitle.Item("FROM") = "自由選択"
                            drrTitle.Item("TO") = ""

                            '2006/06/09---------------------------
                            drrTitle.Item("TOFLAG") = 0

                            '----------------------------------
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 7
                        '仕入先の場合は自由選択か固定かで表示名変更
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")

                            drrTitle.Item("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txt仕入先To.Text

                            '2006/06/09---------------------------
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            '----------------------------------
                            dtbTitle.Rows.Add(drrTitle)
                        End If

                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")

                            drrTitle.Item("FROM") = "自由選択"
                            drrTitle.Item("TO") = ""

                            '2006/06/09---------------------------
                            drrTitle.Item("TOFLAG") = 0
                            '----------------------------------
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 8
                        'メーカーの場合は自由選択か固定かで表示名変更
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")

                            drrTitle.Item("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txtメーカーTo.Text

                            '2006/06/09---------------------------
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            '----------------------------------
                            dtbTitle.Rows.Add(drrTitle)
                        End If

                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")

                            drrTitle.Item("FROM") = "自由選択"
                            drrTitle.Item("TO") = ""

                            '2006/06/09---------------------------
                            drrTitle.Item("TOFLAG") = 0
                            '----------------------------------
                            dtbTitle.Rows.Add(drrTitle)
                        End If

                    ' Items 9 to 18 and 20 to 23 all follow the flag-1 pattern, each reading its
                    ' own pair of From and To text boxes.
                    Case 9
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txt商品From.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txt商品To.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 10
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txt得意先From.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txt得意先To.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 11
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txt担当者From.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txt担当者To.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 12
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txtクラスTo.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 13
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txt委託From.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txt委託To.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 14
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txtレポートTo.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 15
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txtレジTo.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 16
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txt品番From.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txt品番to.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 17
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txtカラーTo.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 18
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txtサイズTo.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 19
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txt季節From.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txt季節To.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                        ' Item 19 also accepts the free-selection flags, like items 1, 6, 7 and 8.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = "自由選択"
                            drrTitle.Item("TO") = ""
                            drrTitle.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 20 '2006/08/22
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txt年月日From.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txt年月日To.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 21
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txt年月日２From.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txt年月日２To.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 22
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txt年月日３From.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txt年月日３To.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                    Case 23
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drrTitle = dtbTitle.NewRow
                            drrTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drrTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drrTitle.Item("FROM") = gFrmプリント範囲.txt年月日４From.Text
                            drrTitle.Item("TO") = gFrmプリント範囲.txt年月日４To.Text
                            drrTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drrTitle)
                        End If
                End Select
            End With
        Next i

    End Sub

    ''' <summary>
    ''' Copies condition rows 0 to intmax onto the label sets lbl1 to lbl10 in order, so the POSY
    ''' sort decides which set each condition lands in. Each row shows its name and FROM; its Kara
    ''' and To labels become visible only when TOFLAG is 1. Rows past index 9 match no Case and are
    ''' not shown. Labels are only ever made visible here, never hidden. intmax must not exceed the
    ''' row count minus one, or Rows(i) throws.
    ''' </summary>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)
        Dim rowArrayT As DataRow
        For i As Integer = 0 To intmax
            rowArrayT = dtbTitle.Rows(i)
            Select Case i

                Case 0
                    ' Example: a row with NAME "X", FROM "10", TO "20" and TOFLAG 1 fills lbl1,
                    ' lbl1From and lbl1To and shows lbl1Kara between them; with TOFLAG 0 only lbl1
                    ' and lbl1From appear.
                    If CInt(rowArrayT.Item("TOFLAG")) = 1 Then
                        Me.lbl1Kara.Visible = True
                        Me.lbl1To.Visible = True
                        ' For rows built by Sub検索条件格納, TO is either text from the form or the
                        ' column default "", so CStr never meets DBNull here.
                        lbl1To.Text = CStr(rowArrayT.Item("TO"))
                    End If

                    Me.lbl1.Visible = True
                    Me.lbl1From.Visible = True
                    lbl1.Text = CStr(rowArrayT.Item("NAME"))
                    lbl1From.Text = CStr(rowArrayT.Item("FROM"))

                Case 1
                    If CInt(rowArrayT.Item("TOFLAG")) = 1 Then
                        Me.lbl2Kara.Visible = True
                        Me.lbl2To.Visible = True
                        lbl2To.Text = CStr(rowArrayT.Item("TO"))
                    End If
                    Me.lbl2.Visible = True
                    Me.lbl2From.Visible = True
                    lbl2.Text = CStr(rowArrayT.Item("NAME"))
                    lbl2From.Text = CStr(rowArrayT.Item("FROM"))

                Case 2
                    If CInt(rowArrayT.Item("TOFLAG")) = 1 Then
                        Me.lbl3Kara.Visible = True
                        Me.lbl3To.Visible = True
                        lbl3To.Text = CStr(rowArrayT.Item("TO"))
                    End If
                    Me.lbl3.Visible = True
                    Me.lbl3From.Visible = True
                    lbl3.Text = CStr(rowArrayT.Item("NAME"))
                    lbl3From.Text = CStr(rowArrayT.Item("FROM"))

                Case 3
                    If CInt(rowArrayT.Item("TOFLAG")) = 1 Then
                        Me.lbl4Kara.Visible = True
                        Me.lbl4To.Visible = True
                        lbl4To.Text = CStr(rowArrayT.Item("TO"))
                    End If

                    Me.lbl4.Visible = True
                    Me.lbl4From.Visible = True
                    lbl4.Text = CStr(rowArrayT.Item("NAME"))
                    lbl4From.Text = CStr(rowArrayT.Item("FROM"))

                Case 4
                    If CInt(rowArrayT.Item("TOFLAG")) = 1 Then
                        Me.lbl5Kara.Visible = True
                        Me.lbl5To.Visible = True
                        lbl5To.Text = CStr(rowArrayT.Item("TO"))
                    End If

                    Me.lbl5.Visible = True
                    Me.lbl5From.Visible = True
                    lbl5.Text = CStr(rowArrayT.Item("NAME"))
                    lbl5From.Text = CStr(rowArrayT.Item("FROM"))

                Case 5
                    If CInt(rowArrayT.Item("TOFLAG")) = 1 Then
                        Me.lbl6Kara.Visible = True
                        Me.lbl6To.Visible = True
                        lbl6To.Text = CStr(rowArrayT.Item("TO"))
                    End If

                    Me.lbl6.Visible = True
                    Me.lbl6From.Visible = True
                    lbl6.Text = CStr(rowArrayT.Item("NAME"))
                    lbl6From.Text = CStr(rowArrayT.Item("FROM"))

                Case 6
                    If CInt(rowArrayT.Item("TOFLAG")) = 1 Then
                        Me.lbl7Kara.Visible = True
                        Me.lbl7To.Visible = True
                        lbl7To.Text = CStr(rowArrayT.Item("TO"))
                    End If

                    Me.lbl7.Visible = True
                    Me.lbl7From.Visible = True
                    lbl7.Text = CStr(rowArrayT.Item("NAME"))
                    lbl7From.Text = CStr(rowArrayT.Item("FROM"))
                Case 7
                    If CInt(rowArrayT.Item("TOFLAG")) = 1 Then
                        Me.lbl8Kara.Visible = True
                        Me.lbl8To.Visible = True
                        lbl8To.Text = CStr(rowArrayT.Item("TO"))
                    End If

                    Me.lbl8.Visible = True
                    Me.lbl8From.Visible = True
                    lbl8.Text = CStr(rowArrayT.Item("NAME"))
                    lbl8From.Text = CStr(rowArrayT.Item("FROM"))
                    '*****2005/02/23
                Case 8
                    If CInt(rowArrayT.Item("TOFLAG")) = 1 Then
                        Me.lbl9Kara.Visible = True
                        Me.lbl9To.Visible = True
                        lbl9To.Text = CStr(rowArrayT.Item("TO"))
                    End If

                    Me.lbl9.Visible = True
                    Me.lbl9From.Visible = True
                    lbl9.Text = CStr(rowArrayT.Item("NAME"))
                    lbl9From.Text = CStr(rowArrayT.Item("FROM"))
                ' Index 9 is the last label set. A further condition would need another label set
                ' in the layout, new GrpHead indexes in InitializeReport and another Case here.
                Case 9
                    If CInt(rowArrayT.Item("TOFLAG")) = 1 Then
                        Me.lbl10Kara.Visible = True
                        Me.lbl10To.Visible = True
                        lbl10To.Text = CStr(rowArrayT.Item("TO"))
                    End If

                    Me.lbl10.Visible = True
                    Me.lbl10From.Visible = True
                    lbl10.Text = CStr(rowArrayT.Item("NAME"))
                    lbl10From.Text = CStr(rowArrayT.Item("FROM"))
            End Select

        Next i

    End Sub


End Class
