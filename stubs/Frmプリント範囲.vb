'*************************************************************************************************
'*  Stand-in for the maker's range form (プリント範囲) of its common library: the dialog where the
'*  user types the ranges, ticks the options and presses the function keys, with its header and
'*  function key panels, its selection forms and the definition structures it shares with the
'*  program. Only the members that MT2802 calls.
'*************************************************************************************************

''' <summary>
''' One input item of the screen definition (items 1 to 23, see mFrmMT2802.sub各項目定義変換処理).
''' </summary>
Public Structure Udt項目Data
    Public mstrName As String
    Public mintFlag As Integer
    Public mintKey As Integer
    Public mintPosX As Integer
    Public mintPosY As Integer
    Public mintIndex As Integer
    Public mintTabStop As Integer
    Public mintHome As Integer
    Public mintOrder As Integer
    ''' <summary>2: a date item (yyyy/MM/dd).</summary>
    Public mintNoteFlag As Integer
    Public mstrNoteContents As String
    Public mintToTxtFlag As Integer
    Public mstrInitFrom As String
    Public mstrInitTo As String
    Public mlngInitFrom As Long
    Public mlngInitTo As Long
    Public mintNnsMaxByte As Integer
    Public mintCopyFlag As Integer
    Public mstrMemo1 As String
    Public mstrMemo2 As String
End Structure

''' <summary>
''' A checkbox or radio group of the screen definition: the group, then eight boxes.
''' </summary>
Public Structure Udt選択項目Data
    Public mintFlag As Integer
    Public mstrGbxNm As String
    Public mintLocationX, mintLocationY, mintSizeWidth, mintSizeHeight As Integer
    Public mblnchkNm1Flag, mblnchkNm2Flag, mblnchkNm3Flag, mblnchkNm4Flag, mblnchkNm5Flag, mblnchkNm6Flag, mblnchkNm7Flag, mblnchkNm8Flag As Boolean
    Public mintchkNm1_X, mintchkNm2_X, mintchkNm3_X, mintchkNm4_X, mintchkNm5_X, mintchkNm6_X, mintchkNm7_X, mintchkNm8_X As Integer
    Public mintchkNm1_Y, mintchkNm2_Y, mintchkNm3_Y, mintchkNm4_Y, mintchkNm5_Y, mintchkNm6_Y, mintchkNm7_Y, mintchkNm8_Y As Integer
    Public mstrchkNm1, mstrchkNm2, mstrchkNm3, mstrchkNm4, mstrchkNm5, mstrchkNm6, mstrchkNm7, mstrchkNm8 As String
    ''' <summary>The initial ticks.</summary>
    Public mblnchkNm1_Chk, mblnchkNm2_Chk, mblnchkNm3_Chk, mblnchkNm4_Chk, mblnchkNm5_Chk, mblnchkNm6_Chk, mblnchkNm7_Chk, mblnchkNm8_Chk As Boolean
End Structure

Public Structure UdtCommandData
    Public mstrConnand As String
End Structure

Public Class Frmプリント範囲
    Inherits Form

    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Disp_New_Go()
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
    Public Event Frmプリント範囲_Got(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

    Public mcnnMate As SqliteConnection
    Public gobjCommDB As ClsCommDB
    Public mstr画面定義_File As String

    Public gudtCommandData() As UdtCommandData
    Public gudt項目Data() As Udt項目Data
    Public gudtチェックボックス項目Data() As Udt選択項目Data
    Public gudtラジオボックス項目Data() As Udt選択項目Data

    Public WithEvents CntHP As New CntHeader
    Public WithEvents CntFP As New CntFunction
    ''' <summary>Which function keys 1 to 24 may raise Frmプリント範囲_Out.</summary>
    Public Fkey(24) As Boolean

    Public mblnChk_Cancel As Boolean
    Public mblnERR_On As Boolean
    Public gblnSNAME_Home_get As Boolean
    Public glngIni担当者 As Long
    ''' <summary>The chosen option of radio groups 1 to 3.</summary>
    Public gintRbn_Type(3) As Integer

    Public gFrm店舗選択 As New Frm店舗選択
    Public gFrm部門選択 As New Frm部門選択
    Public gFrm仕入選択 As New Frm仕入選択
    Public gFrmメーカー選択 As New Frmメーカー選択
    Public gFrm季節選択 As New Frm季節選択

    Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To, txt大分類From, txt大分類To As New TextBox
    Public txt分類From, txt分類To, txt部門From, txt部門To, txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo As New TextBox
    Public txt商品From, txt商品To, txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo As New TextBox
    Public txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo, txt品番From, txt品番to As New TextBox
    Public txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo, txt季節From, txt季節To, txt年月日From, txt年月日To As New TextBox
    Public txt年月日２From, txt年月日２To, txt年月日３From, txt年月日３To, txt年月日４From, txt年月日４To As New TextBox
    ''' <summary>The name label of item 2.</summary>
    Public lbl年月 As Label
    Public chk1_1, chk1_2, chk1_3 As CheckBox

    ''' <summary>The item names of the boxes, items 1 to 23 in order.</summary>
    Private Shared ReadOnly mstr項目() As String = {"", "店舗", "年月", "日付", "大分類", "分類", "部門", "仕入先", "メーカー", "商品", "得意先", "担当者", "クラス", "委託", "レポート", "レジ", "品番", "カラー", "サイズ", "季節", "年月日", "年月日２", "年月日３", "年月日４"}
    Private mtxtFrom(23), mtxtTo(23) As TextBox
    Private mlbl項目(23) As Label

    Public Sub New()
        Dim objFlag As Reflection.BindingFlags = Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase

        Me.ClientSize = New Size(1024, 700)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MaximizeBox = False
        Me.KeyPreview = True
        Me.Controls.Add(CntHP)
        Me.Controls.Add(CntFP)

        For intI As Integer = 1 To 23
            mtxtFrom(intI) = CType(Me.GetType.GetField("txt" & mstr項目(intI) & "From", objFlag).GetValue(Me), TextBox)
            mtxtTo(intI) = CType(Me.GetType.GetField("txt" & mstr項目(intI) & "To", objFlag).GetValue(Me), TextBox)
            mlbl項目(intI) = New Label
            Me.Controls.AddRange({mlbl項目(intI), mtxtFrom(intI), mtxtTo(intI)})

            For Each txt As TextBox In {mtxtFrom(intI), mtxtTo(intI)}
                txt.Tag = intI
                txt.Visible = False
                AddHandler txt.Enter, AddressOf txt_Enter
                AddHandler txt.Validating, AddressOf txt_Validating
                AddHandler txt.TextChanged, AddressOf txt_TextChanged
                AddHandler txt.KeyDown, AddressOf txt_KeyDown
            Next
        Next
        lbl年月 = mlbl項目(2)
    End Sub

    '************************************************************************************************
    '*  画面項目を定義から作る
    '************************************************************************************************
    Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim btn() As ButtonBase

        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)

        For intI As Integer = 1 To 23
            With gudt項目Data(intI)
                mlbl項目(intI).Text = .mstrName
                mlbl項目(intI).SetBounds(.mintPosX, .mintPosY + 3, 150, 20)
                mtxtFrom(intI).SetBounds(.mintPosX + 150, .mintPosY, 12 + 9 * .mintNnsMaxByte, 20)
                mtxtTo(intI).SetBounds(mtxtFrom(intI).Right + 30, .mintPosY, mtxtFrom(intI).Width, 20)
                mlbl項目(intI).Visible = (.mintFlag = 1)
                mtxtFrom(intI).Visible = (.mintFlag = 1)
                mtxtTo(intI).Visible = (.mintFlag = 1 And .mintToTxtFlag = 1)
                mtxtFrom(intI).TabIndex = .mintIndex * 2
                mtxtTo(intI).TabIndex = .mintIndex * 2 + 1
                mtxtFrom(intI).MaxLength = .mintNnsMaxByte
                mtxtTo(intI).MaxLength = .mintNnsMaxByte
                If intI = 16 Then
                    mtxtFrom(intI).Text = .mstrInitFrom
                    mtxtTo(intI).Text = .mstrInitTo
                Else
                    mtxtFrom(intI).Text = CStr(.mlngInitFrom)
                    mtxtTo(intI).Text = CStr(.mlngInitTo)
                End If
            End With
        Next

        btn = fnc選択_Set(gudtチェックボックス項目Data(1), 1, False)
        chk1_1 = CType(btn(1), CheckBox)
        chk1_2 = CType(btn(2), CheckBox)
        chk1_3 = CType(btn(3), CheckBox)
        fnc選択_Set(gudtチェックボックス項目Data(2), 2, False)
        For intI As Integer = 1 To 3
            fnc選択_Set(gudtラジオボックス項目Data(intI), intI, True)
        Next
    End Sub

    ''' <summary>
    ''' Builds one checkbox or radio group with its eight boxes; a group or box whose flag is off
    ''' stays hidden. The first shown option of a radio group starts chosen.
    ''' </summary>
    Private Function fnc選択_Set(ByVal udt As Udt選択項目Data, ByVal intGroup As Integer, ByVal blnRadio As Boolean) As ButtonBase()
        Dim grp As New GroupBox
        Dim btn(8) As ButtonBase

        grp.Text = udt.mstrGbxNm
        grp.SetBounds(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)
        grp.Visible = (udt.mintFlag = 1)
        Me.Controls.Add(grp)

        For intJ As Integer = 1 To 8
            If blnRadio Then
                btn(intJ) = New RadioButton
            Else
                btn(intJ) = New CheckBox
                CType(btn(intJ), CheckBox).Checked = CallByName(udt, "mblnchkNm" & intJ & "_Chk", CallType.Get)
            End If
            btn(intJ).Text = CallByName(udt, "mstrchkNm" & intJ, CallType.Get)
            btn(intJ).SetBounds(CallByName(udt, "mintchkNm" & intJ & "_X", CallType.Get), CallByName(udt, "mintchkNm" & intJ & "_Y", CallType.Get), 140, 24)
            Dim blnShow As Boolean = CallByName(udt, "mblnchkNm" & intJ & "Flag", CallType.Get)
            btn(intJ).Visible = blnShow
            btn(intJ).Tag = intJ
            grp.Controls.Add(btn(intJ))

            If blnRadio Then
                AddHandler CType(btn(intJ), RadioButton).CheckedChanged, Sub(sender As Object, e As EventArgs) subRbn_Chg(intGroup, CType(sender, RadioButton))
                If udt.mintFlag = 1 And gintRbn_Type(intGroup) = 0 And blnShow Then
                    CType(btn(intJ), RadioButton).Checked = True
                End If
            Else
                AddHandler CType(btn(intJ), CheckBox).CheckedChanged, Sub(sender As Object, e As EventArgs) subChk_Chg(intGroup, CInt(CType(sender, Control).Tag))
            End If
        Next

        Return btn
    End Function

    Private Sub subRbn_Chg(ByVal intGroup As Integer, ByVal rbn As RadioButton)
        If Not rbn.Checked Then
            Exit Sub
        End If

        gintRbn_Type(intGroup) = CInt(rbn.Tag)
        Select Case intGroup
            Case 1
                RaiseEvent Frmプリント範囲_Rbn1Chg(gintRbn_Type(intGroup))
            Case 2
                RaiseEvent Frmプリント範囲_Rbn2Chg(gintRbn_Type(intGroup))
            Case 3
                RaiseEvent Frmプリント範囲_Rbn3Chg(gintRbn_Type(intGroup))
        End Select
    End Sub

    Private Sub subChk_Chg(ByVal intGroup As Integer, ByVal intBox As Integer)
        If intGroup = 1 Then
            RaiseEvent Frmプリント範囲_Chk1Chg(intBox)
        Else
            RaiseEvent Frmプリント範囲_Chk2chg(intBox)
        End If
    End Sub

    ''' <summary>
    ''' A box that fails its check doesn't keep the form from closing.
    ''' </summary>
    Private Sub Frmプリント範囲_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = False
    End Sub

    Private Sub Frmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        RaiseEvent Frmプリント範囲_Disp_New_Go()
        RaiseEvent Frmプリント範囲_ShownGo()
    End Sub

    '************************************************************************************************
    '*  入力チェック
    '************************************************************************************************
    ''' <summary>
    ''' Checks the boxes of a shown item: a date item as a real yyyy/MM/dd date, any other number
    ''' within InitFrom to InitTo (品番 is text), and From not after To.
    ''' </summary>
    Private Function fnc項目Chk(ByVal intI As Integer) As Boolean
        Dim decValue(1) As Decimal
        Dim dtmWork As Date

        If gudt項目Data(intI).mintFlag <> 1 Or intI = 16 Then
            Return True
        End If

        With gudt項目Data(intI)
            For intJ As Integer = 0 To .mintToTxtFlag
                Dim strText As String = If(intJ = 0, mtxtFrom(intI), mtxtTo(intI)).Text

                If .mintNoteFlag = 2 Then
                    If Not Date.TryParseExact(strText, "yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtmWork) Then
                        Return False
                    End If
                    decValue(intJ) = dtmWork.Ticks
                ElseIf Not Decimal.TryParse(strText, decValue(intJ)) OrElse decValue(intJ) < .mlngInitFrom OrElse decValue(intJ) > .mlngInitTo Then
                    Return False
                End If
            Next

            Return .mintToTxtFlag <> 1 OrElse decValue(0) <= decValue(1)
        End With
    End Function

    ''' <summary>
    ''' Unless mblnChk_Cancel is set, a failing box shows its item's Memo1 and keeps the focus;
    ''' mblnERR_On stays on until every box passes.
    ''' </summary>
    Private Sub txt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim intI As Integer = CInt(CType(sender, Control).Tag)

        If Not mblnChk_Cancel Then
            If fnc項目Chk(intI) Then
                mblnERR_On = Not Enumerable.Range(1, 23).All(AddressOf fnc項目Chk)
            Else
                mblnERR_On = True
                CntFP.mcntFPstrMsg = gudt項目Data(intI).mstrMemo1.Trim
                CntFP.cntsubFP_Disp(5)
                e.Cancel = True
            End If
        End If

        RaiseEvent Frmプリント範囲_Lost(intI)
    End Sub

    Private Sub txt_Enter(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Frmプリント範囲_Got(CInt(CType(sender, Control).Tag))
    End Sub

    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Frmプリント範囲_Txtchg(CInt(CType(sender, Control).Tag))
    End Sub

    Private Sub txt_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            RaiseEvent Frmプリント範囲_TxtIn(CInt(CType(sender, Control).Tag))
            Me.SelectNextControl(CType(sender, Control), True, True, False, True)
        End If
    End Sub

    '************************************************************************************************
    '*  ファンクションキー  F1-F12, Shift+F1-F12 = 13-24
    '************************************************************************************************
    Private Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            e.Handled = True
            subFkey(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
        End If
    End Sub

    Private Sub CntFP_FP_Click(ByVal intKey As Integer) Handles CntFP.FP_Click
        subFkey(intKey)
    End Sub

    ''' <summary>
    ''' The box being typed in is checked first. F13 changes the staff here; every other key goes
    ''' to the program.
    ''' </summary>
    Private Sub subFkey(ByVal intKey As Integer)
        If Not Fkey(intKey) Then
            Exit Sub
        End If

        If TypeOf Me.ActiveControl Is TextBox Then
            txt_Validating(Me.ActiveControl, New System.ComponentModel.CancelEventArgs)
        End If

        If intKey = 13 Then
            sub担当者変更()
        Else
            RaiseEvent Frmプリント範囲_Out(intKey)
        End If
    End Sub

    Public Sub subFkey_Function()
        For intI As Integer = 1 To 24
            CntFP.mbtnF(intI).Enabled = Fkey(intI)
        Next
    End Sub

    ''' <summary>
    ''' Asks for a staff code; a code of the staff master becomes glngIni担当者 and header slot 8.
    ''' </summary>
    Private Sub sub担当者変更()
        Dim strCd As String = InputBox("担当者コードを入力してください。", Me.Text, Format(glngIni担当者, "00000"))
        Dim lngCd As Long
        Dim objTanto As New ClsMaster("TANTO")

        If strCd = "" Then
            Exit Sub
        End If

        objTanto.mcnnMate = mcnnMate
        If Long.TryParse(strCd, lngCd) AndAlso objTanto.fncName_Get(gobjCommDB.Xml初期設定.Xml会社, lngCd) <> "" Then
            glngIni担当者 = lngCd
            CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            CntHP.mcntHP_Disp()
            CntFP.mcntFPstrMsg = ""
        Else
            CntFP.mcntFPstrMsg = "担当者コード " & strCd & " は登録されていません。"
        End If
        CntFP.cntsubFP_Disp(5)
    End Sub

    ''' <summary>
    ''' Opens the store list of the company for free selection.
    ''' </summary>
    Public Sub Sub店舗自由選択()
        Dim objTenpo As New ClsMaster("TENPO")

        objTenpo.mcnnMate = mcnnMate
        gFrm店舗選択.sub店舗_Set(objTenpo.fncList_Get(gobjCommDB.Xml初期設定.Xml会社))
        gFrm店舗選択.ShowDialog()
    End Sub

End Class

''' <summary>
''' Header panel: title, name, version, store, terminal, staff and printer in slots 0 to 11.
''' </summary>
Public Class CntHeader
    Inherits FlowLayoutPanel

    Public mcntHP_NAME(11) As String
    Private mlblName(11) As Label

    Public Sub New()
        Me.Dock = DockStyle.Top
        Me.Height = 40
        Me.BackColor = Color.LightSteelBlue
        For intI As Integer = 0 To 11
            mlblName(intI) = New Label With {.AutoSize = True, .Margin = New Padding(6, 12, 6, 0)}
            Me.Controls.Add(mlblName(intI))
        Next
        mlblName(0).Font = New Font(Me.Font.FontFamily, 14, FontStyle.Bold)
        mlblName(0).Margin = New Padding(6, 6, 30, 0)
    End Sub

    Public Sub mcntHP_Init()
        For intI As Integer = 0 To 11
            mcntHP_NAME(intI) = ""
        Next
    End Sub

    Public Sub mcntHP_Disp()
        For intI As Integer = 0 To 11
            mlblName(intI).Text = mcntHP_NAME(intI)
        Next
    End Sub
End Class

''' <summary>
''' Function key panel: F1 to F12 and Shift+F1 to F12 (13 to 24), a message line and a progress bar.
''' </summary>
Public Class CntFunction
    Inherits Panel

    Public Event FP_Click(ByVal intKey As Integer)

    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String
    ''' <summary>0: maximum, 1: value.</summary>
    Public mcntFPintPbar(1) As Integer
    Public mbtnF(24) As Button

    Private mlblMsg As New Label
    Private mpgbBar As New ProgressBar

    Public Sub New()
        Me.Dock = DockStyle.Bottom
        Me.Height = 120
        For intI As Integer = 1 To 24
            mbtnF(intI) = New FkeyButton With {.Tag = intI}
            mbtnF(intI).SetBounds(8 + ((intI - 1) Mod 12) * 84, 4 + ((intI - 1) \ 12) * 42, 80, 38)
            AddHandler mbtnF(intI).Click, Sub(sender As Object, e As EventArgs) RaiseEvent FP_Click(CInt(CType(sender, Control).Tag))
            Me.Controls.Add(mbtnF(intI))
        Next
        mlblMsg.SetBounds(8, 94, 700, 20)
        mlblMsg.ForeColor = Color.Red
        mpgbBar.SetBounds(720, 92, 296, 20)
        Me.Controls.AddRange({mlblMsg, mpgbBar})
    End Sub

    ''' <summary>
    ''' A key that takes no focus, so that a click reaches it while a box fails its check.
    ''' </summary>
    Private Class FkeyButton
        Inherits Button

        Public Sub New()
            Me.SetStyle(ControlStyles.Selectable, False)
        End Sub
    End Class

    Public Sub mcntFP_Init()
        For intI As Integer = 0 To 24
            mcntFPintF_FUNC(intI) = False
            mcntFPstrL_NAME(intI) = ""
            mcntFPstrB_NAME(intI) = ""
            mcntFPcolBColor(intI) = SystemColors.Control
            mcntFPcolFColor(intI) = SystemColors.ControlText
        Next
        mcntFPstrMsg = ""
    End Sub

    ''' <summary>
    ''' 1: the keys, 5: the message line, 6: the progress bar.
    ''' </summary>
    Public Sub cntsubFP_Disp(ByVal intType As Integer)
        Select Case intType
            Case 1
                For intI As Integer = 1 To 24
                    mbtnF(intI).Text = mcntFPstrL_NAME(intI) & " " & mcntFPstrB_NAME(intI)
                    mbtnF(intI).BackColor = mcntFPcolBColor(intI)
                    mbtnF(intI).ForeColor = mcntFPcolFColor(intI)
                    mbtnF(intI).Enabled = mcntFPintF_FUNC(intI)
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
                mlblMsg.Refresh()
            Case 6
                mpgbBar.Maximum = mcntFPintPbar(0)
                mpgbBar.Value = mcntFPintPbar(1)
                mpgbBar.Refresh()
        End Select
    End Sub
End Class

''' <summary>
''' Store list of the company for free selection: mudtTENPO_SET(0 to mintTenpo_Max - 1).
''' </summary>
Public Class Frm店舗選択
    Inherits Form

    Public Structure UdtTENPO_SET
        Public blnTSEL As Boolean
        Public intCd As Integer
    End Structure

    Public mintTenpo_Max As Integer
    Public mudtTENPO_SET() As UdtTENPO_SET
    Public mclbTenpo As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
    Private mintCd() As Integer

    Public Sub New()
        Dim btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom}

        Me.Text = "店舗選択"
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Controls.AddRange({mclbTenpo, btnOK})
        Me.AcceptButton = btnOK
        AddHandler btnOK.Click, Sub() Me.Close()
    End Sub

    ''' <summary>
    ''' Lists the stores (columns CD, NM) with no tick.
    ''' </summary>
    Public Sub sub店舗_Set(ByVal dtbTenpo As DataTable)
        mclbTenpo.Items.Clear()
        ReDim mintCd(dtbTenpo.Rows.Count - 1)
        For intI As Integer = 0 To dtbTenpo.Rows.Count - 1
            mintCd(intI) = CInt(dtbTenpo.Rows(intI)("CD"))
            mclbTenpo.Items.Add(Format(mintCd(intI), "00000") & " " & CStr(dtbTenpo.Rows(intI)("NM")))
        Next
    End Sub

    Private Sub Frm店舗選択_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        mintTenpo_Max = mintCd.Length
        ReDim mudtTENPO_SET(mintTenpo_Max - 1)
        For intI As Integer = 0 To mintTenpo_Max - 1
            mudtTENPO_SET(intI).intCd = mintCd(intI)
            mudtTENPO_SET(intI).blnTSEL = mclbTenpo.GetItemChecked(intI)
        Next
    End Sub
End Class

''' <summary>
''' The other selection lists: MT2802 names them only in code that nothing calls.
''' </summary>
Public Structure Udt選択SET
    Public blnSEL As Boolean
    Public blnBSEL As Boolean
    Public intCd As Integer
End Structure

Public Class Frm部門選択
    Public mintBumon_Max As Integer
    Public mudtBUMON_SET() As Udt選択SET
End Class

Public Class Frm仕入選択
    Public mintSiire_Max As Integer
    Public mudtSiire_SET() As Udt選択SET
End Class

Public Class Frmメーカー選択
    Public mintmaker_Max As Integer
    Public mudtmaker_SET() As Udt選択SET
End Class

Public Class Frm季節選択
    Public mintKisetu_Max As Integer
    Public mudtKISETU_SET() As Udt選択SET
End Class

Namespace NnsTextBox
    ''' <summary>
    ''' The maker's text box; MT2802 only declares a field of it.
    ''' </summary>
    Public Class NnsTextBox
        Inherits TextBox
    End Class
End Namespace
