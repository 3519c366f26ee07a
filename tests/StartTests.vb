''' <summary>
''' Start, screen definition, initial settings and F1.
''' </summary>
<Collection("MT2802")>
Public Class StartTests

    ''' <summary>
    ''' The screen's texts are copied into locals inside the step, because the form is gone by the
    ''' time fncRun returns and the assertions run.
    ''' </summary>
    <Fact>
    Public Sub Start_opens_the_range_screen_from_the_default_definition_and_F1_writes_the_settings_back()
        Dim strCaption As String = "", strHeader As String = "", strKeys As String = "", strBoxes As String = ""

        fncPrepare()
        ' fncRun returns the number of steps left unanswered, so 0 means the range form appeared
        ' and received its F1.
        Assert.Equal(0, fncRun(S("Frmプリント範囲", Sub(f)
                                                   Dim frm As Frmプリント範囲 = CType(f, Frmプリント範囲)
                                                   strCaption = frm.Text
                                                   strHeader = String.Join("|", frm.CntHP.mcntHP_NAME)
                                                   ' Only enabled keys are listed, in index order from
                                                   ' 1 to 24, so a key's position in the expected text
                                                   ' follows its index.
                                                   strKeys = String.Join("|", Enumerable.Range(1, 24).Where(Function(i) frm.CntFP.mbtnF(i).Enabled).Select(Function(i) frm.CntFP.mbtnF(i).Text))
                                                   strBoxes = String.Join("|", frm.txt店舗From.Visible, frm.txt店舗From.Text, frm.txt店舗To.Text, frm.txt日付From.Text, frm.txt日付To.Text,
                                                                          frm.txt得意先From.Text, frm.txt得意先To.Text, frm.txt年月From.Visible, frm.chk1_1.Text, frm.chk1_1.Checked, frm.chk1_2.Checked, frm.chk1_3.Checked)
                                                   ' F1 closes the program, which ends Application.Run;
                                                   ' the definition and settings files asserted below
                                                   ' are written by then.
                                                   subKey(f, 1)
                                               End Sub)))

        Assert.Equal("MT2802取置一覧表", strCaption)
        Assert.Equal("取 置 一 覧 表|テスト商店|Ver 1.00|店舗番号:|1|端末番号:|2|担当者:|00001|||", strHeader)
        Assert.Equal("F1 終了|F3 中止|F5 表示|F6 即印字|F7 ＰＤＦ|F8 ＣＳＶ|F1  担当者|F5  設定", strKeys)
        ' The default date range runs from one year before today to today, and both dates are
        ' formatted when the assertion runs.
        Assert.Equal(String.Join("|", True, "0", "99999", Format(Now.AddYears(-1), "yyyy/MM/dd"), Format(Now, "yyyy/MM/dd"), "1", "9999999999999", False, "取置中", True, False, False), strBoxes)

        Assert.True(File.Exists(gstrDefFile))
        Assert.Equal("取 置 一 覧 表", gudt項目Data(0).mstrMemo1.TrimEnd)
        Assert.Equal({1, 1, 1}, {gudt項目Data(1).mintFlag, gudt項目Data(3).mintFlag, gudt項目Data(10).mintFlag})

        ' The settings file rewritten on F1 must still hold the values fncPrepare wrote.
        Dim strIni As String = File.ReadAllText(gstrIniFile)
        Assert.Contains("<Xml担当者>00001</Xml担当者>", strIni)
        Assert.Contains("<Xml担当Level>3</Xml担当Level>", strIni)
        Assert.Contains("<XmlCSV_WRITE_PATHLast>/</XmlCSV_WRITE_PATHLast>", strIni)
    End Sub

    <Fact>
    Public Sub An_edited_definition_shows_on_the_next_start_and_a_broken_one_ends_with_message_90()
        Dim strDef As String, strCaption As String = "", strName As String = "", strMsg As String = ""

        fncPrepare()
        ' This first run only produces the default definition, so that the next start can read an
        ' edited copy.
        fncRun(S("Frmプリント範囲", Sub(f) subKey(f, 1)))
        strDef = File.ReadAllText(gstrDefFile, gencSJIS).Replace("取 置 一 覧 表", "取 置 台 帳").Replace("顧客*:", "お客様*:")

        ' fncPrepare deletes the definition, so the edited text must be written after this call.
        fncPrepare()
        File.WriteAllText(gstrDefFile, strDef, gencSJIS)
        fncRun(S("Frmプリント範囲", Sub(f)
                                     strCaption = f.Text
                                     strName = f.Controls.OfType(Of Label).First(Function(lbl) lbl.Visible AndAlso lbl.Text.StartsWith("お客様")).Text
                                     subKey(f, 1)
                                 End Sub))
        ' The caption is the program name followed by the edited title without its spaces, as in 取
        ' 置 台 帳 becoming 取置台帳.
        Assert.Equal("MT2802取置台帳", strCaption)
        Assert.Equal("お客様*:       ", strName)

        fncPrepare()
        ' Letters in place of the number 012 make the definition invalid.
        File.WriteAllText(gstrDefFile, strDef.Replace("0001,012,0220", "0001,abc,0220"), gencSJIS)
        Assert.Equal(0, fncRun(S("MessageBoxForm", Sub(f)
                                                      strMsg = fncMsgBox(f)
                                                      subOK(f)
                                                  End Sub)))
        Assert.Equal("画面定義ファイルに誤りがあります。", strMsg)
    End Sub

    ''' <summary>
    ''' Load ends the process with End here, so the program runs as a process of its own; xdotool
    ''' presses OK on its message.
    ''' </summary>
    <Fact>
    Public Sub A_missing_settings_file_or_a_database_that_cannot_open_ends_the_program_after_its_message()
        fncPrepare()
        File.Delete(gstrIniFile)
        subRun_Process()

        ' The database path points into a folder that doesn't exist, so opening it fails.
        fncPrepare(Sub(c) c.Xml初期設定.Xmlオラクル = "nodir/MT2802.db")
        subRun_Process()
    End Sub

    Private Sub subRun_Process()
        ' xdotool waits for a visible window named MT2802 and presses Return on it, which answers
        ' the message.
        Using prc As Process = Process.Start(New ProcessStartInfo("mono", "MT2802.exe") With {.WorkingDirectory = gstrDir, .UseShellExecute = False}),
              xdo As Process = Process.Start("xdotool", "search --sync --onlyvisible --name MT2802 windowfocus --sync %1 key Return")
            Assert.True(prc.WaitForExit(30000))
            Assert.Equal(0, prc.ExitCode)
            xdo.WaitForExit()
        End Using
        ' The program ends before it writes any screen definition.
        Assert.False(File.Exists(gstrDefFile))
    End Sub

End Class
