'*************************************************************************************************
'*  Stand-in for the maker's data fetch dialog (モニター明細): a small window that fetches the
'*  rows the program asked for from the replacement database. Only the holds (gintTABLE 71) are
'*  held here, with the conditions MT2802 sets: 1 date, 3 store, 12 customer, 18 status.
'*************************************************************************************************

Public Class Frmモニター明細
    Inherits Form

    Public Structure UdtPara基本
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
    End Structure

    Public Structure UdtPara取得
        Public blnGetFlag As Boolean
    End Structure

    Public gcnnMate As SqliteConnection
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gintTABLE As Integer
    Public gblnGeT明細 As Boolean
    Public gblnGet合計 As Boolean
    Public gintKUBN_Type As Integer
    Public gblnKUBN_1, gblnKUBN_2, gblnKUBN_3 As Boolean
    Public gPara基本(40) As UdtPara基本
    Public gPara取得M(40) As UdtPara取得
    Public gPara取得T(40) As UdtPara取得
    ''' <summary>True when the user closed the dialog before the fetch ended.</summary>
    Public gblnCancel As Boolean

    Public mudtTENPO_SET(), mudtBUMON_SET(), mudtSIIRE_SET(), mudtMAKER_SET(), mudtKISETU_SET() As Integer
    Public mintTENPO_Free_MAX, mintBUMON_Free_MAX, mintSIIRE_Free_MAX, mintMAKER_Free_MAX, mintKISETU_Free_MAX As Integer
    Public mblnTenpoFree, mblnBumonFree, mblnSiireFree, mblnMakerFree, mblnKisetuFree As Boolean

    Public gdtbOutTableM As New DataTable
    Public gdtbOutTableT As New DataTable

    Private mblnEnd As Boolean

    Public Sub New()
        Me.Text = "データ取得"
        Me.ClientSize = New Size(300, 60)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.KeyPreview = True
        Me.Controls.Add(New Label With {.Text = "データ取得中です。しばらくお待ちください。", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
    End Sub

    ''' <summary>
    ''' Clears every condition, flag and list of the last run.
    ''' </summary>
    Public Sub subPara_new()
        gintBaraType = 0
        gblnFrmDisp = False
        gintTABLE = 0
        gblnGeT明細 = False
        gblnGet合計 = False
        gintKUBN_Type = 0
        gblnKUBN_1 = False
        gblnKUBN_2 = False
        gblnKUBN_3 = False
        ReDim gPara基本(40), gPara取得M(40), gPara取得T(40)
        ReDim mudtTENPO_SET(-1), mudtBUMON_SET(-1), mudtSIIRE_SET(-1), mudtMAKER_SET(-1), mudtKISETU_SET(-1)
        mintTENPO_Free_MAX = 0
        mintBUMON_Free_MAX = 0
        mintSIIRE_Free_MAX = 0
        mintMAKER_Free_MAX = 0
        mintKISETU_Free_MAX = 0
        mblnTenpoFree = False
        mblnBumonFree = False
        mblnSiireFree = False
        mblnMakerFree = False
        mblnKisetuFree = False
        gdtbOutTableM = New DataTable
        gdtbOutTableT = New DataTable
    End Sub

    ''' <summary>
    ''' Each time the dialog shows, it fetches once the window is drawn, then closes.
    ''' </summary>
    Private Sub Frmモニター明細_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            gblnCancel = False
            mblnEnd = False
            Me.BeginInvoke(New MethodInvoker(AddressOf sub取得))
        End If
    End Sub

    Private Sub sub取得()
        Application.DoEvents()
        If gblnCancel Then
            Exit Sub
        End If

        sub取置_Get()

        mblnEnd = True
        ' Ends the modal loop; Close() is dropped on Mono while the window below is still active.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Frmモニター明細_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        gblnCancel = Not mblnEnd
    End Sub

    Private Sub Frmモニター明細_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    '************************************************************************************************
    '*  取置データ取得: 明細は gdtbOutTableM、伝票の合計行 (DKUBN 0) と入金行は gdtbOutTableT
    '************************************************************************************************
    Private Sub sub取置_Get()
        Dim lstValue As New List(Of Object)
        Dim strWhere As String = " WHERE 1 = 1"
        Dim strJoin As String = " ON X.S_DATE = H.S_DATE AND X.TENPO = H.TENPO AND X.REGNO = H.REGNO AND X.DENP = H.DENP"

        If gPara基本(1).blnWhereFlag Then
            strWhere &= fncBetween("H.S_DATE", gPara基本(1), lstValue)
        End If
        If gPara基本(3).blnWhereFlag Then
            If mblnTenpoFree Then
                strWhere &= fncIn("H.TENPO", mudtTENPO_SET.Take(mintTENPO_Free_MAX), lstValue)
            Else
                strWhere &= fncBetween("H.TENPO", gPara基本(3), lstValue)
            End If
        End If
        If gPara基本(12).blnWhereFlag Then
            strWhere &= fncBetween("H.KYAKU", gPara基本(12), lstValue)
        End If
        If gPara基本(18).blnWhereFlag And gintKUBN_Type = 1 Then
            strWhere &= fncIn("H.KUBN", {1, 2, 3}.Where(Function(intKubn) {gblnKUBN_1, gblnKUBN_2, gblnKUBN_3}(intKubn - 1)), lstValue)
        End If

        If gblnGeT明細 Then
            gdtbOutTableM = ClsCommDB.fncTable_Get(gcnnMate, "SELECT H.S_DATE, H.TENPO, H.KUBN, H.REGNO, H.DENP, H.KYAKU, X.GYO, X.BUMON, X.JAN, X.KOSU, X.URKIN, X.URKEI, X.URKINS, X.URKEIS, X.TAXKUBN FROM TORIOKI H JOIN TORIOKI_M X" & strJoin & strWhere & " ORDER BY H.TENPO, H.S_DATE, H.REGNO, H.DENP, X.GYO", lstValue.ToArray)
        End If
        If gblnGet合計 Then
            gdtbOutTableT = ClsCommDB.fncTable_Get(gcnnMate, "SELECT H.S_DATE, H.TENPO, H.KUBN, H.REGNO, H.DENP, H.KYAKU, H.TANTO, X.DKUBN, X.DATA1, X.DATA2, X.DATA3, H.DDATE FROM TORIOKI H JOIN TORIOKI_T X" & strJoin & strWhere & " ORDER BY H.TENPO, H.S_DATE, H.REGNO, H.DENP, X.SEQ", lstValue.ToArray)
        End If
    End Sub

    Private Function fncBetween(ByVal strColumn As String, ByVal udtPara As UdtPara基本, ByVal lstValue As List(Of Object)) As String
        lstValue.Add(udtPara.lngFrom)
        lstValue.Add(udtPara.lngTo)
        Return " AND " & strColumn & " BETWEEN @p" & (lstValue.Count - 2) & " AND @p" & (lstValue.Count - 1)
    End Function

    Private Function fncIn(ByVal strColumn As String, ByVal intValue As IEnumerable(Of Integer), ByVal lstValue As List(Of Object)) As String
        Dim lstName As New List(Of String)

        For Each intWork As Integer In intValue
            lstName.Add("@p" & lstValue.Count)
            lstValue.Add(intWork)
        Next
        Return " AND " & strColumn & " IN (" & String.Join(", ", lstName) & ")"
    End Function

End Class
