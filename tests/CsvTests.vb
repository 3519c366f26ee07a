''' <summary>
''' F8 ＣＳＶ: the fetch of the holds, their merge into gdtbMain and the CSV writer.
''' </summary>
<Collection("MT2802")>
Public Class CsvTests

    ''' <summary>
    ''' Ticks the statuses, sets the ranges and presses F8, saves the CSV and presses F1; returns
    ''' the lines written.
    ''' </summary>
    Private Function fncCsv(ByVal strOut As String, ByVal blnKubn() As Boolean, Optional ByVal strTenpo As String = "0-99999", Optional ByVal strKyaku As String = "1-9999999999999") As String()
        ' blnKubn fills the three status boxes in order. The tests below show that the first box
        ' picks 取置中 slips, the second 引渡済み and the third 取消. Each range string is split at its
        ' hyphen, so the default store range "0-99999" puts 0 in From and 99999 in To.
        Assert.Equal(0, fncRun(S("Frmプリント範囲", Sub(f)
                                                   Dim frm As Frmプリント範囲 = CType(f, Frmプリント範囲)
                                                   subDate(f, "2026/01/01", "2026/12/31")
                                                   frm.chk1_1.Checked = blnKubn(0)
                                                   frm.chk1_2.Checked = blnKubn(1)
                                                   frm.chk1_3.Checked = blnKubn(2)
                                                   frm.txt店舗From.Text = strTenpo.Split("-"c)(0)
                                                   frm.txt店舗To.Text = strTenpo.Split("-"c)(1)
                                                   frm.txt得意先From.Text = strKyaku.Split("-"c)(0)
                                                   frm.txt得意先To.Text = strKyaku.Split("-"c)(1)
                                                   subKey(f, 8)
                                               End Sub),
                               S("DialogForm", AddressOf subOK),
                               S("Frmプリント範囲", Sub(f) subKey(f, 1))))
        ' Only the file named gstrCSV in strOut is read back, as Shift JIS. Its first three lines
        ' are the title, a blank line and the column header.
        Return File.ReadAllLines(Path.Combine(strOut, gstrCSV), gencSJIS)
    End Function

    ''' <summary>
    ''' The slip numbers of the totals rows.
    ''' </summary>
    Private Function fncSlips(ByVal strLine() As String) As String
        ' Skip(3) drops the title, blank and header lines. A line that starts with a comma is a
        ' goods line of the slip above it, so only totals rows stay. Field 6 of each totals row is
        ' its 伝票番号: "1,本店,20261110,取置中,,1,101,..." yields 101.
        Return String.Join(",", strLine.Skip(3).Where(Function(l) Not l.StartsWith(",")).Select(Function(l) l.Split(","c)(6)))
    End Function

    <Fact>
    Public Sub F8_writes_each_slip_of_the_range_with_its_lines_and_F1_keeps_the_folder()
        Dim strOut As String = fncPrepare()
        Dim strMsg As String = ""

        ' No status box is touched, yet only 取置中 slips come out. Slips 102 (引渡済み, 20261115) and
        ' 201 (取消, 20261201) fall inside these dates but are left out, so the screen opens with
        ' only the first status ticked.
        Assert.Equal(0, fncRun(S("Frmプリント範囲", Sub(f)
                                                   subDate(f, "2026/11/01", "2026/12/31")
                                                   subKey(f, 8)
                                               End Sub),
                               S("DialogForm", AddressOf subOK),
                               S("Frmプリント範囲", Sub(f)
                                                   ' The message line is read on the screen's return
                                                   ' after the save, before F1 closes it.
                                                   strMsg = fncMsgLine(f)
                                                   subKey(f, 1)
                                               End Sub)))

        ' A totals row carries the slip's header fields, its counts and five payment pairs, and
        ' its goods rows follow with every slip column left empty. For slip 202, 合計数量 5 is 4 + 1
        ' from its two goods rows, and the payments 4000 + 290 make 合計金額 4290. The column after 区分
        ' stays empty for slips still 取置中.
        Assert.Equal({"取置一覧表(MT2802)",
                      "",
                      "店舗,店舗名称,取置日付,区分,　　,レジ,伝票番号,顧客,顧客名称,担当者,担当者名称,合計数量,合計金額,入金１,金額１,入金２,金額２,入金３,金額３,入金４,金額４,入金５,金額５,行,商品,部門,名称,売上個数,単価,金額,税区分,",
                      "1,本店,20261110,取置中,,1,101,10001,田中一郎,1,山田太郎,3,3800,現金,3800,,0,,0,,0,,0,",
                      ",,,,,,,,,,,,,,,,,,,,,,,1,4901234567894,10,Ｔシャツ,2,1500,3000,外税,",
                      ",,,,,,,,,,,,,,,,,,,,,,,2,0,20,雑貨,1,500,500,非課税,",
                      "2,駅前店,20261205,取置中,,1,202,20001,渡辺商事,5,佐藤一郎,5,4290,現金,4000,ポイント,290,,0,,0,,0,",
                      ",,,,,,,,,,,,,,,,,,,,,,,1,4901234567825,10,ハンカチ,4,600,2400,外税,",
                      ",,,,,,,,,,,,,,,,,,,,,,,2,4901234567894,10,Ｔシャツ,1,1500,1500,外税,",
                      "3,郊外店,20261208,取置中,,1,301,10001,田中一郎,2,鈴木花子,1,1100,電子マネー,1100,,0,,0,,0,,0,",
                      ",,,,,,,,,,,,,,,,,,,,,,,1,4901234567801,20,マグカップ,1,1100,1100,内税,"},
                     File.ReadAllLines(Path.Combine(strOut, gstrCSV), gencSJIS))
        ' F1 after a finished save stores the chosen folder in the settings file as
        ' XmlCSV_WRITE_PATHLast.
        Assert.Equal("ＣＳＶ書出しが終了しました。", strMsg)
        Assert.Contains("<XmlCSV_WRITE_PATHLast>" & strOut & "</XmlCSV_WRITE_PATHLast>", File.ReadAllText(gstrIniFile))
    End Sub

    <Fact>
    Public Sub A_slip_paid_seven_times_writes_its_first_four_payments_and_the_rest_under_99999()
        Dim strOut As String = fncPrepare()

        ' Slip 102 is 引渡済み, so only the second box is ticked. Its four named payments add up to
        ' 2700, and the fifth pair carries the other 600, so the five amounts make the 3300 total.
        ' The column after 区分 holds a second date, 20261120, which 取置中 slips leave empty.
        Assert.Contains("1,本店,20261115,引渡済み,20261120,2,102,10002,高橋美咲,2,鈴木花子,3,3300,現金,1000,クレジット,800,商品券,500,ギフト券,400,その他,600,",
                        fncCsv(strOut, {False, True, False}))
    End Sub

    <Fact>
    Public Sub The_ticked_statuses_and_the_store_and_customer_ranges_choose_the_slips()
        ' With all three boxes ticked over the whole year, all six slips come out.
        Assert.Equal("90,101,102,201,202,301", fncSlips(fncCsv(fncPrepare(), {True, True, True})))
        ' With only the third box ticked, the 取消 slip 201 is the only one left.
        Assert.Equal("201", fncSlips(fncCsv(fncPrepare(), {False, False, True})))
        ' Stores 2 to 3 with only 取置中 ticked drop slip 101 of store 1 and keep 202 and 301.
        Assert.Equal("202,301", fncSlips(fncCsv(fncPrepare(), {True, False, False}, "2-3")))
        ' Customer 10001 alone keeps 101 and 301, both of 田中一郎. Slip 102 belongs to 10002 and
        ' drops out.
        Assert.Equal("101,301", fncSlips(fncCsv(fncPrepare(), {True, True, False}, , "10001-10001")))
    End Sub

    <Fact>
    Public Sub Cancel_in_the_save_dialog_writes_nothing_and_a_range_without_holds_opens_no_dialog()
        Dim strOut As String = fncPrepare()
        Dim strMsg As String = "", strMsgBox As String = ""

        ' Closing the save dialog instead of confirming it is the cancel path. The second F8 uses
        ' 2020 dates that hold no slip, so a message box comes up in place of the save dialog.
        Assert.Equal(0, fncRun(S("Frmプリント範囲", Sub(f)
                                                   subDate(f, "2026/01/01", "2026/12/31")
                                                   subKey(f, 8)
                                               End Sub),
                               S("DialogForm", Sub(f) f.Close()),
                               S("Frmプリント範囲", Sub(f)
                                                   strMsg = fncMsgLine(f)
                                                   subDate(f, "2020/01/01", "2020/12/31")
                                                   subKey(f, 8)
                                               End Sub),
                               S("MessageBoxForm", Sub(f)
                                                      strMsgBox = fncMsgBox(f)
                                                      subOK(f)
                                                  End Sub),
                               S("Frmプリント範囲", Sub(f) subKey(f, 1))))

        Assert.Equal("ＣＳＶ書出しを取り消しました。", strMsg)
        Assert.Equal("対象データがありません。", strMsgBox)
        ' Neither the cancel nor the empty range may leave a file in the output folder.
        Assert.Empty(Directory.GetFiles(strOut))
    End Sub

End Class
