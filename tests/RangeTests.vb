''' <summary>
''' The range screen: input checks, Shift+F1 担当者, store selection and Shift+F5 設定.
''' </summary>
<Collection("MT2802")>
Public Class RangeTests

    <Fact>
    Public Sub A_bad_date_or_From_after_To_shows_its_guidance_and_F5_to_F8_give_message_17_until_corrected_while_F1_still_ends()
        Dim lstMsg As New List(Of String)
        Dim blnFocus As Boolean

        fncPrepare()
        ' An impossible date is typed and focus then moved to the To box. This puts the date
        ' guidance on the message line and sends focus back to the From box, which blnFocus
        ' records.
        Assert.Equal(0, fncRun(S("Frmプリント範囲", Sub(f)
                                                   Dim frm As Frmプリント範囲 = CType(f, Frmプリント範囲)
                                                   frm.txt日付From.Focus()
                                                   frm.txt日付From.Text = "2026/13/45"
                                                   frm.txt日付To.Focus()
                                                   lstMsg.Add(fncMsgLine(f))
                                                   blnFocus = frm.txt日付From.Focused
                                                   ' While the bad date stays, F5 to F8 are each
                                                   ' refused with the same input error, adding four
                                                   ' entries.
                                                   For intKey As Integer = 5 To 8
                                                       subKey(f, intKey)
                                                       lstMsg.Add(fncMsgLine(f))
                                                   Next
                                                   ' A From later than To is refused by F8 the same
                                                   ' way, even though both dates are valid on their
                                                   ' own.
                                                   frm.txt日付From.Text = "2026/12/31"
                                                   frm.txt日付To.Text = "2026/01/01"
                                                   subKey(f, 8)
                                                   lstMsg.Add(fncMsgLine(f))
                                                   frm.txt日付From.Text = "2026/01/01"
                                                   frm.txt日付To.Text = "2026/12/31"
                                                   ' Once the dates are corrected, F8 gets as far as
                                                   ' the save dialog, which the next step closes to
                                                   ' cancel.
                                                   subKey(f, 8)
                                               End Sub),
                               S("DialogForm", Sub(f) f.Close()),
                               S("Frmプリント範囲", Sub(f)
                                                   lstMsg.Add(fncMsgLine(f))
                                                   ' The bad date is typed again before F1 to show that
                                                   ' ending does not wait for valid input; fncRun must
                                                   ' still return 0.
                                                   CType(f, Frmプリント範囲).txt日付From.Focus()
                                                   CType(f, Frmプリント範囲).txt日付From.Text = "2026/13/45"
                                                   subKey(f, 1)
                                               End Sub)))

        Assert.True(blnFocus)
        ' There are seven entries: the guidance, four refusals for F5 to F8, the From-after-To
        ' refusal and the cancel message.
        Assert.Equal({"範囲日付を設定してください。", "入力エラーがあります。入力内容を確認してください。", "入力エラーがあります。入力内容を確認してください。",
                      "入力エラーがあります。入力内容を確認してください。", "入力エラーがあります。入力内容を確認してください。",
                      "入力エラーがあります。入力内容を確認してください。", "ＣＳＶ書出しを取り消しました。"}, lstMsg)
    End Sub

    <Fact>
    Public Sub Shift_F1_takes_a_staff_code_of_the_master_into_the_header_and_the_settings_and_refuses_another()
        Dim strRefused As String = "", strHeader As String = ""
        ' actCode builds a step that fills the only TextBox of the code prompt and confirms it.
        ' Single throws if the prompt holds no TextBox or more than one.
        Dim actCode = Function(strCd As String) S("Form", Sub(f)
                                                                f.Controls.OfType(Of TextBox).Single.Text = strCd
                                                                subOK(f)
                                                            End Sub)

        fncPrepare()
        Assert.Equal(0, fncRun(S("Frmプリント範囲", Sub(f) subKey(f, 13)),
                               actCode("9"),
                               S("Frmプリント範囲", Sub(f)
                                                   ' A refused code puts the refusal on the message
                                                   ' line and leaves the header's staff field, slot 8,
                                                   ' at its previous 00001.
                                                   strRefused = fncMsgLine(f) & CType(f, Frmプリント範囲).CntHP.mcntHP_NAME(8)
                                                   subKey(f, 13)
                                               End Sub),
                               actCode("2"),
                               S("Frmプリント範囲", Sub(f)
                                                   strHeader = CType(f, Frmプリント範囲).CntHP.mcntHP_NAME(8)
                                                   subKey(f, 1)
                                               End Sub)))

        ' The accepted code 2 shows zero-padded to five digits, as 00002, both in the header and
        ' in the settings file.
        Assert.Equal("担当者コード 9 は登録されていません。00001", strRefused)
        Assert.Equal("00002", strHeader)
        Assert.Contains("<Xml担当者>00002</Xml担当者>", File.ReadAllText(gstrIniFile))
    End Sub

    <Fact>
    Public Sub With_store_flag_10_the_store_list_opens_at_start_and_only_the_ticked_stores_are_listed()
        Dim strOut As String
        Dim lstPage As List(Of List(Of String)) = Nothing
        Dim strDef As String

        fncPrepare()
        ' The first run ends at once. The definition file it leaves is read, and its store line is
        ' edited from 0001 to 0010.
        fncRun(S("Frmプリント範囲", Sub(f) subKey(f, 1)))
        strDef = File.ReadAllText(gstrDefFile, gencSJIS).Replace("店舗コード*:   ,0001,", "店舗コード*:   ,0010,")

        ' The edited text is written after preparing again, so this run starts from flag 10 rather
        ' than from the fresh definition.
        strOut = fncPrepare()
        File.WriteAllText(gstrDefFile, strDef, gencSJIS)
        ' With that flag, the store selection opens before the range screen and lists the three
        ' stores of the master. Ticking items 0 and 2 picks 本店 and 郊外店.
        Assert.Equal(0, fncRun(S("Frm店舗選択", Sub(f)
                                                 Dim clb As CheckedListBox = CType(f, Frm店舗選択).mclbTenpo
                                                 Assert.Equal({"00001 本店", "00002 駅前店", "00003 郊外店"}, clb.Items.Cast(Of String))
                                                 clb.SetItemChecked(0, True)
                                                 clb.SetItemChecked(2, True)
                                                 subOK(f)
                                             End Sub),
                               S("Frmプリント範囲", Sub(f)
                                                   subDate(f, "2026/01/01", "2026/12/31")
                                                   subKey(f, 8)
                                               End Sub),
                               S("DialogForm", AddressOf subOK),
                               S("Frmプリント範囲", Sub(f) subKey(f, 5)),
                               S("mFrmRptPrint", Sub(f)
                                                    lstPage = fncPages(f)
                                                    f.Close()
                                                End Sub),
                               S("Frmプリント範囲", Sub(f) subKey(f, 1))))

        ' Field 0 of each totals row is the store, so only stores 1 and 3 reach the CSV. The
        ' preview's first page shows 自由選択 for the ticked list.
        Assert.Equal({"1", "3"}, File.ReadAllLines(Path.Combine(strOut, gstrCSV), gencSJIS).Skip(3).Where(Function(l) Not l.StartsWith(",")).Select(Function(l) l.Split(","c)(0)))
        Assert.Contains("自由選択", lstPage(0))
    End Sub

    <Fact>
    Public Sub A_fixed_store_in_the_settings_lists_only_that_store_whatever_the_store_boxes_hold()
        ' The settings fix the processing store at 2 before the program starts.
        Dim strOut As String = fncPrepare(Sub(c) c.Xml初期設定.Xml処理店舗 = 2)

        Assert.Equal(0, fncRun(S("Frmプリント範囲", Sub(f)
                                                   subDate(f, "2026/01/01", "2026/12/31")
                                                   ' The store To box is set to 1 and 取消 is ticked. The
                                                   ' store box has no effect, while the ticked 取消
                                                   ' brings slip 201 in beside the 取置中 slip 202.
                                                   CType(f, Frmプリント範囲).chk1_3.Checked = True
                                                   CType(f, Frmプリント範囲).txt店舗To.Text = "1"
                                                   subKey(f, 8)
                                               End Sub),
                               S("DialogForm", AddressOf subOK),
                               S("Frmプリント範囲", Sub(f) subKey(f, 1))))

        ' Both totals rows are store 2 even though the To box held 1.
        Assert.Equal({"2,駅前店,20261201,取消,20261205,1,201,10003,伊藤健,1,山田太郎,1,880,クレジット,880,,0,,0,,0,,0,",
                      "2,駅前店,20261205,取置中,,1,202,20001,渡辺商事,5,佐藤一郎,5,4290,現金,4000,ポイント,290,,0,,0,,0,"},
                     File.ReadAllLines(Path.Combine(strOut, gstrCSV), gencSJIS).Skip(3).Where(Function(l) Not l.StartsWith(",")))
    End Sub

    ''' <summary>
    ''' The cups-pdf printer is installed here as PDF.
    ''' </summary>
    <Fact>
    Public Sub Shift_F5_saves_the_chosen_printer_in_the_definition_and_the_next_start_shows_it()
        Dim strPrinter As String = ""
        Dim frmSet As Form = Nothing

        fncPrepare()
        ' The settings form lists printers in its only ListBox. Choosing PDF and confirming must
        ' set gstrPrinterNm at once, dispose the form and write Xmlプリンター into the definition file.
        Assert.Equal(0, fncRun(S("Frmプリント範囲", Sub(f) subKey(f, 17)),
                               S("FrmMT2802_設定", Sub(f)
                                                    frmSet = f
                                                    f.Controls.OfType(Of ListBox).Single.SelectedItem = "PDF"
                                                    subOK(f)
                                                End Sub),
                               S("Frmプリント範囲", Sub(f)
                                                   strPrinter = gstrPrinterNm
                                                   subKey(f, 1)
                                               End Sub)))
        Assert.Equal("PDF", strPrinter)
        Assert.True(frmSet.IsDisposed)
        Assert.Contains("<Xmlプリンター>PDF</Xmlプリンター>", File.ReadAllText(gstrDefFile, gencSJIS))

        ' The saved definition is carried into a fresh preparation to check that the next start
        ' reads the printer back, shown in header slot 11.
        Dim strDef As String = File.ReadAllText(gstrDefFile, gencSJIS)
        fncPrepare()
        File.WriteAllText(gstrDefFile, strDef, gencSJIS)
        Assert.Equal(0, fncRun(S("Frmプリント範囲", Sub(f)
                                                   strPrinter = CType(f, Frmプリント範囲).CntHP.mcntHP_NAME(11)
                                                   subKey(f, 1)
                                               End Sub)))
        Assert.Equal("PDF", strPrinter)
    End Sub

End Class
