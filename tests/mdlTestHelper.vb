Imports System.Text

''' <summary>
''' Runs MT2802 in this process as its Main does (Application.Run of the host form), with the
''' test's own initial settings, and answers each window that opens with the next step.
''' </summary>
Public Module mdlTestHelper

    Public ReadOnly gstrDir As String = Application.StartupPath
    Public ReadOnly gstrIniFile As String = Path.Combine(gstrDir, "INI", "初期設定.xml")
    Public ReadOnly gstrDefFile As String = Path.Combine(gstrDir, "INI", "MT2802_取置一覧表.xml")
    Public ReadOnly gencSJIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    Public Const gstrCSV As String = "取置一覧表_MT2802.csv"

    ''' <summary>
    ''' A window to wait for, by its type name, and what to do with it.
    ''' </summary>
    Public Class TestStep
        Public strType As String
        Public act As Action(Of Form)
    End Class

    Public Function S(ByVal strType As String, ByVal act As Action(Of Form)) As TestStep
        Return New TestStep With {.strType = strType, .act = act}
    End Function

    ''' <summary>
    ''' Writes the sample initial settings with CSV and PDF going to a new folder (returned), lets
    ''' actSet change them, removes the screen definition and makes the shared objects anew, as a
    ''' new start of the program has them.
    ''' </summary>
    Public Function fncPrepare(Optional ByVal actSet As Action(Of ClsCommDB) = Nothing) As String
        Dim strOut As String = Path.Combine(Path.GetTempPath, "MT2802_" & Guid.NewGuid.ToString("N"))
        Dim objComm As New ClsCommDB With {.mstrPATH = gstrDir}

        Directory.CreateDirectory(strOut)
        objComm.Xml初期設定 = New ClsCommDB.Xml初期設定Data With {.Xml会社 = 1, .Xml店舗 = 1, .Xml名称 = "テスト商店", .Xml端末 = 2,
            .Xml担当者 = "00001", .Xml担当Level = "3", .Xmlオラクル = "MT2802.db", .XmlCSV_WRITE_PATH = strOut, .XmlCSV_WRITE_PATHLast = "/",
            .XmlPDF_PATH = strOut, .XmlPrintNo = 7, .Xml処理店舗 = 99999}
        If actSet IsNot Nothing Then
            actSet(objComm)
        End If
        objComm.psb共通終了()
        File.Delete(gstrDefFile)

        gobjCommDB = New ClsCommDB
        gobjTenpo = New ClsMaster("TENPO")
        gobjBumon = New ClsMaster("BUMON")
        gobjTanto = New ClsMaster("TANTO")
        gobjSNAME = New ClsMaster("SNAME")
        gobjSystm = New ClsSystm
        gobjSyohn = New ClsSyohn
        gobjKyaku = New ClsKyaku
        gFrmMs_Get = New FrmMs_Get
        gFrmモニター明細 = New Frmモニター明細
        gFrmプリント範囲 = New Frmプリント範囲
        gobj日付管理 = New Cls日付管理
        gdtbMain = New DataTable
        gdtbSyohn_H = New DataTable
        gdtbKyaku_H = New DataTable
        Return strOut
    End Function

    ''' <summary>
    ''' Runs the program until it ends, answering the windows in turn, each once it has stayed on
    ''' top for three ticks (a closing dialog's loop can show the window below it for a moment);
    ''' returns the steps left unanswered. After a minute the windows are closed, top first.
    ''' </summary>
    Public Function fncRun(ByVal ParamArray udtStep() As TestStep) As Integer
        Dim queStep As New Queue(Of TestStep)(udtStep)
        Dim swtTime As Stopwatch = Stopwatch.StartNew
        Dim frmLast As Form = Nothing
        Dim intTicks As Integer

        Using tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub()
                                     Dim frm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso Not TypeOf f Is mFrmMT2802)

                                     If swtTime.Elapsed.TotalSeconds > 60 Then
                                         frm?.Close()
                                     ElseIf queStep.Count > 0 AndAlso frm IsNot Nothing AndAlso frm.GetType.Name = queStep.Peek.strType Then
                                         intTicks = If(frm Is frmLast, intTicks + 1, 1)
                                         If intTicks >= 3 Then
                                             Dim udt As TestStep = queStep.Dequeue
                                             frm.BeginInvoke(New Action(Sub() udt.act(frm)))
                                             intTicks = 0
                                         End If
                                     End If
                                     frmLast = frm
                                 End Sub
            tmr.Start()
            Application.Run(New mFrmMT2802)
        End Using
        Return queStep.Count
    End Function

    ''' <summary>
    ''' Clicks function key intKey (13 to 24: Shift+F1 to F12) on the range form's key panel; the
    ''' keys take no focus, so PerformClick doesn't reach them.
    ''' </summary>
    Public Sub subKey(ByVal frm As Form, ByVal intKey As Integer)
        Dim btn As Button = CType(frm, Frmプリント範囲).CntFP.mbtnF(intKey)

        If btn.Enabled Then
            GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(btn, {EventArgs.Empty})
        End If
    End Sub

    Public Sub subDate(ByVal frm As Form, ByVal strFrom As String, ByVal strTo As String)
        CType(frm, Frmプリント範囲).txt日付From.Text = strFrom
        CType(frm, Frmプリント範囲).txt日付To.Text = strTo
    End Sub

    Public Function fncMsgLine(ByVal frm As Form) As String
        Return CType(frm, Frmプリント範囲).CntFP.mcntFPstrMsg
    End Function

    ''' <summary>
    ''' The OK, Save or Yes of a dialog.
    ''' </summary>
    Public Sub subOK(ByVal frm As Form)
        CType(frm.AcceptButton, Button).PerformClick()
    End Sub

    ''' <summary>
    ''' The text of a message box.
    ''' </summary>
    Public Function fncMsgBox(ByVal frm As Form) As String
        Return CStr(frm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm))
    End Function

    ''' <summary>
    ''' The texts of each page of the report the print form shows.
    ''' </summary>
    Public Function fncPages(ByVal frm As Form) As List(Of List(Of String))
        Dim doc = frm.Controls.OfType(Of DataDynamics.ActiveReports.Viewer).Single.Document

        Return doc.Pages.Select(Function(pg, intI) pg.fncTexts(intI + 1, doc.Pages.Count)).ToList
    End Function

End Module
