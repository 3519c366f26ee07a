''' <summary>
''' F5 表示, F6 即印字, F7 ＰＤＦ: RptMT2802_Out through mFrmRptPrint.
''' </summary>
<Collection("MT2802")>
Public Class ReportTests

    ''' <summary>
    ''' Sets the range over every hold and presses intKey.
    ''' </summary>
    Private Function fncAll(ByVal intKey As Integer) As TestStep
        ' The step ticks 引渡済み and 取消 on top of the 取置中 box the screen opens with, so every status
        ' over all of 2026 is covered.
        Return S("Frmプリント範囲", Sub(f)
                                     subDate(f, "2026/01/01", "2026/12/31")
                                     CType(f, Frmプリント範囲).chk1_2.Checked = True
                                     CType(f, Frmプリント範囲).chk1_3.Checked = True
                                     subKey(f, intKey)
                                 End Sub)
    End Function

    ''' <summary>
    ''' The page header's texts from the print time on: page number, page count, "/" and 頁 as shown.
    ''' </summary>
    Private Function fncPageNo(ByVal lstText As List(Of String)) As String
        ' The function finds the 印字日時 text and joins the four texts after it; page 1 of a 3-page
        ' report gives "1|3|/|頁". If 印字日時 is missing, FindIndex returns -1, so the join starts
        ' from the first text.
        Return String.Join("|", lstText.Skip(lstText.FindIndex(Function(t) t.StartsWith("印字日時")) + 1).Take(4))
    End Function

    ''' <summary>
    ''' Previews every hold with F5, then ends with F1; returns the texts of each page.
    ''' </summary>
    Private Function fncPreview() As List(Of List(Of String))
        Dim lstPage As List(Of List(Of String)) = Nothing

        ' The preview is closed after its pages are read, then F1 ends the program; fncRun must
        ' return 0.
        Assert.Equal(0, fncRun(fncAll(5),
                               S("mFrmRptPrint", Sub(f)
                                                    lstPage = fncPages(f)
                                                    f.Close()
                                                End Sub),
                               S("Frmプリント範囲", Sub(f) subKey(f, 1))))
        Return lstPage
    End Function

    <Fact>
    Public Sub F5_previews_the_report_and_F7_saves_the_same_pages_as_PDF_or_nothing_on_cancel()
        Dim strOut As String = fncPrepare()
        Dim lstPage As List(Of List(Of String)) = Nothing
        Dim strName As String = "", strMsg As String = "", strMsgCancel As String = ""
        Dim frmPrint As Form = Nothing

        Assert.Equal(0, fncRun(fncAll(5),
                               S("mFrmRptPrint", Sub(f)
                                                    frmPrint = f
                                                    lstPage = fncPages(f)
                                                    f.Close()
                                                End Sub),
                               S("Frmプリント範囲", Sub(f) subKey(f, 7)),
                               S("DialogForm", Sub(f)
                                                  ' The save dialog's file-name box is taken as the
                                                  ' ComboBox whose text ends in .PDF.
                                                  strName = f.Controls.OfType(Of ComboBox).First(Function(cbo) cbo.Text.EndsWith(".PDF")).Text
                                                  subOK(f)
                                              End Sub),
                               S("Frmプリント範囲", Sub(f)
                                                   strMsg = fncMsgLine(f)
                                                   ' The first PDF is renamed so that any file the
                                                   ' cancelled second F7 wrote under the default name
                                                   ' would show up in the final folder listing.
                                                   File.Move(Path.Combine(strOut, strName), Path.Combine(strOut, "first.PDF"))
                                                   subKey(f, 7)
                                               End Sub),
                               S("DialogForm", Sub(f) f.Close()),
                               S("Frmプリント範囲", Sub(f)
                                                   strMsgCancel = fncMsgLine(f)
                                                   subKey(f, 1)
                                               End Sub)))

        ' The texts of all pages are flattened and trimmed, so the checks below ignore padding and
        ' page breaks.
        Dim lstAll As List(Of String) = lstPage.SelectMany(Function(p) p).Select(Function(t) t.Trim).ToList
        ' Every page starts with the same seven header texts.
        Assert.All(lstPage, Sub(p) Assert.Equal({"ﾌﾟﾛｸﾞﾗﾑ", "Ver", "SEQ", "MT2802", "Ver 1.00", "7", "取 置 一 覧 表"}, p.Take(7)))
        ' On page 1, the second text after 印字日時 must equal the preview's page count.
        Assert.Equal("1|" & lstPage.Count & "|/|頁", fncPageNo(lstPage(0)))
        ' The range labels and values, the three store names and slip 102 with its bracketed
        ' second date and its payment pairs must all appear. The 取消 slip must appear with
        ' (2026/12/05).
        For Each strText As String In {"店舗コード:", "0", "99999", "日付範囲:", "2026/01/01", "2026/12/31", "顧客:", "1", "9999999999999",
                                       "本店", "駅前店", "郊外店", "取置日付", "伝票番号", "2026/11/15", "引渡済み", "(2026/11/20)", "102", "10002", "高橋美咲", "鈴木花子",
                                       "取消", "(2026/12/05)", "4901234567801", "マグカップ", "3", "1,100", "3,300", "内税", "雑貨", "非課税",
                                       "伝票計", "現金", "1,000", "クレジット", "800", "ギフト券", "400", "その他", "600"}
            Assert.Contains(strText, lstAll)
        Next
        ' Between slip 102 and slip 201 no 電子マネー may appear. Slip 102's fifth pair shows as その他
        ' 600 instead.
        Assert.DoesNotContain("電子マネー", lstAll.Skip(lstAll.IndexOf("102")).TakeWhile(Function(t) t <> "201"))

        Assert.True(frmPrint.IsDisposed)
        Assert.Equal("取置一覧表_MT2802.PDF", strName)
        Assert.Equal("ＰＤＦ作成が終了しました。", strMsg)
        ' The PDF written by F7 has as many pages as the preview.
        Assert.Equal(lstPage.Count, PdfSharp.Pdf.IO.PdfReader.Open(Path.Combine(strOut, "first.PDF"), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount)
        Assert.Equal("ファイルの選択を取り消しました。", strMsgCancel)
        ' Only first.PDF is left, so the cancelled save wrote nothing.
        Assert.Equal({"first.PDF"}, Directory.GetFiles(strOut).Select(Function(s) Path.GetFileName(s)))
    End Sub

    <Fact>
    Public Sub With_XmlTotalPage_1_the_page_header_shows_the_running_page_number_alone()
        ' XmlTotalPage 1 makes the header show only the running page number followed by 頁.
        fncPrepare(Sub(c) c.Xml初期設定.XmlTotalPage = 1)
        Dim lstPage As List(Of List(Of String)) = fncPreview()

        ' A second page must exist for the running number to be checked beyond 1.
        Assert.True(lstPage.Count > 1)
        ' Page 2 gives "2" then "頁", with no "/" on that page.
        Assert.Equal({"2", "頁"}, fncPageNo(lstPage(1)).Split("|"c).Take(2))
        Assert.DoesNotContain("/", lstPage(1))
    End Sub

    <Fact>
    Public Sub A_radio_group_on_in_the_definition_starts_on_its_first_option_and_the_report_names_it()
        Dim strDef As String

        fncPrepare()
        fncRun(S("Frmプリント範囲", Sub(f) subKey(f, 1)))
        ' Changing the 0 after Dummy to 1 turns the 期間指定 radio group on in the definition.
        strDef = File.ReadAllText(gstrDefFile, gencSJIS).Replace("Dummy,0,期間指定", "Dummy,1,期間指定")

        fncPrepare()
        File.WriteAllText(gstrDefFile, strDef, gencSJIS)
        Dim lstPage As List(Of List(Of String)) = fncPreview()

        ' The report then names the group's first option, as a text starting with 期間指定 and ending
        ' in "  日 次".
        Assert.Contains(lstPage(0), Function(t) t.StartsWith("期間指定") AndAlso t.EndsWith("  日 次"))
    End Sub

    ''' <summary>
    ''' The default printer here is the cups-pdf printer, which writes each job as a PDF in ~/PDF.
    ''' </summary>
    <Fact>
    Public Sub F6_prints_the_report_on_the_default_printer()
        ' Files already in ~/PDF are noted first, so only the job this test prints is counted. A
        ' missing folder counts as empty.
        Dim strPdfDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim strBefore() As String = If(Directory.Exists(strPdfDir), Directory.GetFiles(strPdfDir), {})
        Dim strMsg As String = ""
        Dim strNew() As String = {}

        fncPrepare()
        Assert.Equal(0, fncRun(fncAll(6),
                               S("Frmプリント範囲", Sub(f)
                                                   strMsg = fncMsgLine(f)
                                                   subKey(f, 1)
                                               End Sub)))
        Assert.Equal("即印字が終了しました。", strMsg)

        ' The loop checks up to 60 times at 500 ms intervals, about 30 seconds, until a new file
        ' appears in ~/PDF.
        For intI As Integer = 1 To 60
            If Directory.Exists(strPdfDir) Then
                strNew = Directory.GetFiles(strPdfDir).Except(strBefore).ToArray
            End If
            If strNew.Length > 0 Then
                Exit For
            End If
            Threading.Thread.Sleep(500)
        Next
        ' A further second passes before the file is opened, giving the printer time to finish
        ' writing it. Single throws if no new file came, or more than one.
        Threading.Thread.Sleep(1000)
        ' The printed report must have 3 pages.
        Assert.Equal(3, PdfSharp.Pdf.IO.PdfReader.Open(strNew.Single, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount)
    End Sub

End Class
