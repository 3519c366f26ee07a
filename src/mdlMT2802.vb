''' <summary>
''' The program's globals: the shared objects and forms, the working tables, the screen definition
''' arrays, the copies of the initial settings, the function key numbers and the name lookups.
''' </summary>
Public Module mdlMT2802

    '*** 共通オブジェクト *****************************************************
    Public gobjCommDB As New ClsCommDB
    ''' <summary>
    ''' Each master is looked up by company and code through the name functions at the end of this
    ''' module, all with gintIni会社 as the company.
    ''' </summary>
    Public gobjTenpo As New ClsMaster("TENPO")
    Public gobjBumon As New ClsMaster("BUMON")
    Public gobjTanto As New ClsMaster("TANTO")
    Public gobjSNAME As New ClsMaster("SNAME")
    Public gobjSystm As New ClsSystm
    Public gobjSyohn As New ClsSyohn
    Public gobjKyaku As New ClsKyaku
    ''' <summary>
    ''' The forms are made once, when the module is first used, and every caller shares these
    ''' instances; gFrmプリント範囲 also supplies the screen definition file name, the function key panel
    ''' and the radio choices read below.
    ''' </summary>
    Public gFrmMs_Get As New FrmMs_Get
    Public gFrmモニター明細 As New Frmモニター明細
    Public gFrmプリント範囲 As New Frmプリント範囲
    Public gobj日付管理 As New Cls日付管理
    Public mcnnMate As New SqliteConnection

    '*** 作業テーブル *********************************************************
    Public gdtbMain As New DataTable
    Public gdtbSyohn_H As New DataTable
    Public gdtbKyaku_H As New DataTable

    ''' <summary>
    ''' One fetched T row while the slip totals are merged into gdtbMain.
    ''' </summary>
    Public Structure UdtItemData
        Public intSDATE, intTENPO, intKUBN, intREGNO, intDENP As Integer
        Public lngKYAKU As Long
        Public intSub, intGyo As Integer
        Public lngTANTO As Long
        Public intDKubn, intDATA1, intDATA2, intDATA3, intDDATE, intCount As Integer
    End Structure

    ''' <summary>
    ''' A single shared instance: each fetched row is written into it in place, so any field that a
    ''' fetch does not set still holds the previous row's value.
    ''' </summary>
    Public gItemData As UdtItemData

    '*** 画面定義 *************************************************************
    Public Structure Udt帳票ヘッダー項目Data
        ''' <summary>
        ''' Each instance holds thirty header names, and the array below has five instances, indices
        ''' 0 to 4.
        ''' </summary>
        Public mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5, mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
        Public mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15, mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
        Public mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25, mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    ''' <summary>
    ''' A VB bound is the highest index, so (23) gives 24 entries, 0 to 23, and the next three
    ''' arrays likewise have 3, 4 and 6 entries.
    ''' </summary>
    Public gudt項目Data(23) As Udt項目Data
    Public gudtチェックボックス項目Data(2) As Udt選択項目Data
    Public gudtラジオボックス項目Data(3) As Udt選択項目Data
    Public gudtCommandData(5) As UdtCommandData
    Public gudt帳票ヘッダー項目Data(4) As Udt帳票ヘッダー項目Data

    '*** 共通項目 *************************************************************
    Public gstrPGMID As String = "MT2802"
    Public gstrVER As String = "Ver 1.00"
    ''' <summary>
    ''' mFrmRptPrint removes every full-width and half-width space from this before putting it after
    ''' gstrPGMID in its title, so a title of "A B" shows as "MT2802AB".
    ''' </summary>
    Public gHeaderTitle As String
    ''' <summary>
    ''' An empty name means the default printer; it starts empty, and the settings form's OK sets it
    ''' after the screen definition has been saved.
    ''' </summary>
    Public gstrPrinterNm As String = ""
    ''' <summary>
    ''' It is joined to the screen definition file name with no separator added, so it has to end in
    ''' one: "D:\apl\" and "MT2802.xml" give "D:\apl\MT2802.xml".
    ''' </summary>
    Public gstrAPL_PATH As String
    Public gint処理タイプ As Integer
    ''' <summary>1: preview, 2: print, 3: PDF.</summary>
    Public gintPrintType As Integer
    Public gintSTART_Date, gintSTART_Time As Integer
    Public gint期首, gint締日 As Integer
    Public gstrSysADDR, gstrSysNM, gstrSysTel As String

    '*** 初期設定の写し *******************************************************
    Public gintIni会社, gintIni店舗, gintIni端末, gintInt複数起動 As Integer
    Public gstrIni名称, gstrIni端末名称, gstrIniオラクル As String
    Public glngIni担当者 As Long
    Public gstrIniCSV_READ_PATH, gstrIniCSV_READ_PATHLast, gstrIniCSV_WRITE_PATH, gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_READ_Last, gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH, gstrIniPDF_PATH, gstrIniLOG_PATH, gstrIniLOG, gstrIniプリンター As String
    Public gintIni端末Level, gintIni担当Level, gintIniメンテMode, gintIniSuperPassWord, gintIniPrintNo, gintIni検索 As Integer
    Public gblnIni実行chk As Boolean
    Public gintIni処理店舗, gintIni週開始曜日, gintIni下代表示, gintIniTotalPage As Integer

    '*** ファンクションキー (F13-F24 = Shift+F1-F12) ****************************
    Public Const gintF01 As Integer = 1, gintF02 As Integer = 2, gintF03 As Integer = 3, gintF04 As Integer = 4, gintF05 As Integer = 5, gintF06 As Integer = 6
    Public Const gintF07 As Integer = 7, gintF08 As Integer = 8, gintF09 As Integer = 9, gintF10 As Integer = 10, gintF11 As Integer = 11, gintF12 As Integer = 12
    ''' <summary>
    ''' Each constant equals its key number, and each shifted key is 12 plus the unshifted one, so
    ''' Shift+F5 is gintF17.
    ''' </summary>
    Public Const gintF13 As Integer = 13, gintF14 As Integer = 14, gintF15 As Integer = 15, gintF16 As Integer = 16, gintF17 As Integer = 17, gintF18 As Integer = 18
    Public Const gintF19 As Integer = 19, gintF20 As Integer = 20, gintF21 As Integer = 21, gintF22 As Integer = 22, gintF23 As Integer = 23, gintF24 As Integer = 24

    ''' <summary>
    ''' There are four pairs, one B colour and one F colour for each of 表示, 即印字, ＰＤＦ and ＣＳＶ; all
    ''' four F colours are black.
    ''' </summary>
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black

    ''' <summary>
    ''' The range form's function key panel, through which the report moves the progress bar.
    ''' </summary>
    Public ReadOnly Property gcntFP As CntFunction
        Get
            ' This is read through the form instance on every access rather than kept, so it
            ' always follows whatever gFrmプリント範囲 refers to at the time.
            Return gFrmプリント範囲.CntFP
        End Get
    End Property

    ''' <summary>
    ''' The options chosen in the range form's radio groups 1 to 3.
    ''' </summary>
    Public ReadOnly Property gintRbn1_Type As Integer
        Get
            ' Each access reads element 1 again, so the value is the range form's choice at the
            ' time of reading, not a copy taken earlier.
            Return gFrmプリント範囲.gintRbn_Type(1)
        End Get
    End Property

    Public ReadOnly Property gintRbn2_Type As Integer
        Get
            Return gFrmプリント範囲.gintRbn_Type(2)
        End Get
    End Property

    Public ReadOnly Property gintRbn3_Type As Integer
        Get
            Return gFrmプリント範囲.gintRbn_Type(3)
        End Get
    End Property

    '*** 名称取得 (見つからなければ "") ***************************************
    Public Function FncTenpo_Nm_Get(ByVal intTenpo As Integer) As String
        ' Every lookup passes gintIni会社, which is 0 until it is set, so any lookup made before
        ' then asks for company 0.
        Return gobjTenpo.fncName_Get(gintIni会社, intTenpo)
    End Function

    Public Function fncTANTO_Nm_Get(ByVal lngTanto As Long) As String
        Return gobjTanto.fncName_Get(gintIni会社, lngTanto)
    End Function

    ''' <summary>
    ''' Tender names come from the SNAME master, not from a master of their own.
    ''' </summary>
    Public Function fncTENDER_Nm_Get(ByVal lngTender As Long) As String
        Return gobjSNAME.fncName_Get(gintIni会社, lngTender)
    End Function

    ''' <summary>
    ''' This goes through gobjKyaku, a ClsKyaku, rather than one of the ClsMaster instances.
    ''' </summary>
    Public Function fncKMF_Nm_Get(ByVal lngKyaku As Long) As String
        Return gobjKyaku.fncName_Get(gintIni会社, lngKyaku)
    End Function

    Public Function fncBUMON_Nm_Get(ByVal intBumon As Integer) As String
        Return gobjBumon.fncName_Get(gintIni会社, intBumon)
    End Function

End Module
