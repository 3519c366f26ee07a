' Builds a slip list, one header row plus its line rows per slip, for a date range, and outputs it
' as a preview, a direct print, a PDF or a CSV file. Load connects, copies the startup settings
' into globals, parses the screen-definition XML into the shared item, check box, radio and
' heading arrays, and defines the in-memory tables. Shown passes those arrays to the range form
' and blocks in its modal loop. Meanwhile the range form's key events reach gFrmプリント範囲_Out, which
' fetches, merges and sorts rows into gdtbMain before output. FormClosed writes session values
' back and releases the shared objects.
Imports System.Xml.Serialization
Imports System.Data.OleDb
Imports DataDynamics.ActiveReports
Imports System.IO
Imports System.Text
Imports System.Data.OracleClient

''' <summary>
''' A hidden host form (not disabled: Mono never closes a disabled form). It shows the range form
''' modally from Shown and handles its events.
''' Data comes through gFrmモニター明細; output goes through mFrmRptPrint, or through gobjCommDB for CSV.
''' </summary>
Public Class mFrmMT2802
    ' Form 定義 ***************************************************** 
    Inherits System.Windows.Forms.Form

    ' XML 関連 **************************************************************
    '変更可能 ------------------------
    Private mblnDBOpen As Boolean
    ''' <summary>
    ''' Relative to the startup folder. subXml_画面定義_Read puts gstrAPL_PATH in front of it with no
    ''' separator, so the value must start with one. Shown hands the same relative name to the range
    ''' form.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\MT2802_取置一覧表.xml"
    ''' <summary>
    ''' Full path built in subXml_画面定義_Read. subXML_NoFile reuses it when writing the default file,
    ''' so the read step must set it first.
    ''' </summary>
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' The same encoding is used to read and to write the definition file, so the Japanese captions
    ''' survive a round trip.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' XmlData is a structure, so assigning Nothing gives its default value, with every string
    ''' field Nothing. subXML_NoFile or the deserializer fills it before any field is read.
    ''' </summary>
    Public mXml画面定義 As XmlData = Nothing
    ''' <summary>
    ''' Maps the public fields of XmlData to XML elements, both when the file is read and when the
    ''' default file is written.
    ''' </summary>
    Private serializer As New XmlSerializer(GetType(XmlData))
    ''' <summary>
    ''' Each field holds one comma-separated definition row. Element 0 is a placeholder that every
    ''' parser skips. subXml_to_項目Data splits each row and sends it to a fixed slot of the shared
    ''' arrays.
    ''' </summary>
    Public Structure XmlData     '***  画面定義 Xml 項目の設定  ***
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String

        ''' <summary>
        ''' Check box and radio rows use a different layout from the item rows above: a group header
        ''' in elements 1 to 6, then eight groups of four fields.
        ''' </summary>
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String

        ''' <summary>
        ''' Column-heading rows for the CSV heading line. Fields 1 to 30 of rows A to D are copied
        ''' into gudt帳票ヘッダー項目Data slots 1 to 4.
        ''' </summary>
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String

        ''' <summary>
        ''' Optional printer name. When it is not blank, it is shown in header slot 11 of the range
        ''' form, and it is always copied to gstrPrinterNm.
        ''' </summary>
        Public Xmlプリンター As String

    End Structure

    '***	読込カウンタレコード数 
    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0

    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    Private mstrCommand As String

    ''' <summary>
    ''' Index of the last field reported by the Got event, so a repeated report for the same field
    ''' is ignored.
    ''' </summary>
    Private mintBakGot_e As Integer

    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    Private mblnkisetFree_Get As Boolean = False

    ''' <summary>
    ''' Runs whether Load or Shown closes this form. Session values are copied into the shared
    ''' settings before psb共通終了 runs. The connection is closed only when Load opened it. Every
    ''' shared object is then set to Nothing, which Load and Shown test to detect an early close.
    ''' </summary>
    Private Sub mFrmMT2802_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '*************************************************************************************************
        '*             終了処理
        '*------------------------------------------------------------------------------------------------*
        '* 戻 り 値 はありません。
        '*
        '*************************************************************************************************
#Region "終了処理"

        '初期値の再設定
        With gobjCommDB.Xml初期設定
            ' Example: 担当者 42 is stored as the text 00042. The value may have been changed on the
            ' range form, because F1 copies it into glngIni担当者 before closing.
            .Xml担当者 = Format(glngIni担当者, "00000")
            .Xml担当Level = Format(gintIni担当Level, "0")
            ' Folder of the last complete CSV write, set in subＣＳＶ書出処理, so a later session can
            ' start there when gintIniCSV_WRITE_Last is 1.
            .XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        End With

        gobjCommDB.psb共通終了()

        ' mblnDBOpen is True only when Load opened the connection itself. A connection that was
        ' already open is left for its owner to close.
        If mblnDBOpen Then
            gobjCommDB.mcnnMate.Close()
        End If

        gobjCommDB = Nothing

        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjSyohn = Nothing
        gobjKyaku = Nothing
        gobjSNAME = Nothing

        gFrmMs_Get = Nothing
        gFrmモニター明細 = Nothing

        gFrmプリント範囲 = Nothing

#End Region

    End Sub

    ''' <summary>
    ''' Order matters here. The shared DB object must be started and connected before the helper
    ''' objects receive the connection, the settings must be copied before the XML is parsed, and
    ''' the tables are defined last. A start or connection failure ends the whole program through
    ''' End.
    ''' </summary>
    Private Sub mFrmMT2802_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '*************************************************************************************************
        '*             初期処理
        '*------------------------------------------------------------------------------------------------*
        '* 戻 り 値 
        '*
        '* 機能説明 
        '*
        '* 備    考 
        '*
        '*************************************************************************************************
#Region "初期処理"
        'システムディレクトリ取得
        gstrAPL_PATH = System.Windows.Forms.Application.StartupPath
        ' Every later path, including the definition file, is built from this folder.
        gobjCommDB.mstrPATH = gstrAPL_PATH

        '共通子モジュールクラスオープン
        If gobjCommDB.pfc共通開始() = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        'オープン処理
        If mcnnMate.State = ConnectionState.Closed Then
            ' Only a closed shared connection is opened here. Otherwise the open one is reused and
            ' marked as not owned, so FormClosed will not close it.
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        '集計クラス設定
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        ' Every lookup object and child form works on the same connection object.
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjKyaku.mcnnMate = gobjCommDB.mcnnMate
        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate

        gFrmモニター明細.gcnnMate = gobjCommDB.mcnnMate

        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB

        gobjSyohn.mobjcommDB = gobjCommDB
        gobjKyaku.mobjcommDB = gobjCommDB
        gobjSNAME.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB

        ' The database date and time are stored first. The local clock replaces both further down.
        gobjCommDB.pfcGetSysdate()

        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '初期値の保存
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        ' Startup settings are copied into globals so the rest of the program reads plain
        ' variables. The values a session may change are written back in FormClosed.
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日

        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示

        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage

        ' Command line text. subXml_to_項目Data splits it on commas into gudtCommandData slots 1 to
        ' 5.
        mstrCommand = Command()

        subXml_画面定義_Read()      'XMLデータ読込み
        ' A bad definition has closed this form, and FormClosed has released the shared objects.
        If gobjCommDB Is Nothing Then Exit Sub

        ' Reads the system record for the configured company into element 0, after clearing it and
        ' setting the company key. Its first-term and cutoff values feed the date helper below.
        gobjSystm.subシステム_Clear_All()
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()

        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME
        With gobjSystm
            ' The address is the two address fields, each trimmed, joined with no separator.
            gstrSysADDR = .mudtSYSTM(0).mstrADDR1.Trim & .mudtSYSTM(0).mstrADDR2.Trim
            gstrSysNM = .mudtSYSTM(0).mstrNM
            gstrSysTel = .mudtSYSTM(0).mstrTEL
        End With

        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        ' The local clock overrides the database values stored above, so from here on
        ' gintSTART_Date is the workstation date. It is an eight-digit yyyyMMdd integer and serves
        ' as the default end date in Disp_New_Go.
        gintSTART_Date = Format(Now, "yyyyMMdd")
        gintSTART_Time = Format(Now, "HHmmss")

        ' DataTable定義 
        subMainDataTable_Set()
        ' Like subMainDataTable_Set, these add columns, so each may run only once per table
        ' instance; a second call would throw on the duplicate column names.
        subSyohn_HDataTable_Set()
        subKyaku_HDataTable_Set()

        ' Both name caches start empty and only grow while the program runs.
        gdtbSyohn_H.Clear()
        gdtbKyaku_H.Clear()

#End Region

    End Sub

    ''' <summary>
    ''' Wires the range form's events to the handlers below, copies the definition arrays and header
    ''' values into it, then shows it modally. This form stays hidden and closes itself once the
    ''' range form returns.
    ''' </summary>
    Private Sub FrmMT2802_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        '*************************************************************************************************
        '*             初期処理
        '*------------------------------------------------------------------------------------------------*
        '* 戻 り 値 
        '*
        '* 機能説明 
        '*
        '* 備    考 
        '*
        '*************************************************************************************************
#Region "初期処理"
        Dim intI As Integer

        ' Mono still raises Shown after Load has closed this form.
        If gFrmプリント範囲 Is Nothing Then Exit Sub

        With gFrmプリント範囲
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg

            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            .mstr画面定義_File = mstr画面定義_File

            '---------------------------------------------
            'Commandの値を子画面に引き渡す
            '---------------------------------------------
            ' Assigning an array copies only its reference, so both forms share the same arrays,
            ' and a change on either side is seen by both.
            .gudtCommandData = gudtCommandData
            '---------------------------------------------
            'チェック項目Dataを子画面に引き渡す
            '---------------------------------------------
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            .gudt項目Data = gudt項目Data

            ' Memo1 of the title row is the report title. Example: the default 取 置 一 覧 表 becomes
            ' 取置一覧表 once both full-width and half-width spaces are removed. That stripped form is
            ' used in the window caption and in the CSV and PDF file names.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd()

            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            ' Header slots 0 to 8 alternate captions and values. Slot 11 carries the printer name
            ' when one is set.
            .CntHP.mcntHP_Init()

            'ヘッダー項目
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrIni名称
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

            If Len(Me.mXml画面定義.Xmlプリンター.Trim()) > 0 Then
                .CntHP.mcntHP_NAME(11) = Me.mXml画面定義.Xmlプリンター
            End If

            .CntHP.mcntHP_Disp()

            .CntFP.mcntFP_Init()

            ' Each key's enabled flag, label, caption and colours are set in the table first, then
            ' copied into Fkey and drawn. F13 and F17 reuse the labels F1 and F5 with other
            ' captions. F17 opens the settings dialog in gFrmプリント範囲_Out.
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(gintF01) = True
            .CntFP.mcntFPstrL_NAME(gintF01) = "F1"
            .CntFP.mcntFPstrB_NAME(gintF01) = "終了"
            .CntFP.mcntFPcolBColor(gintF01) = System.Drawing.Color.LightCoral
            .CntFP.mcntFPcolFColor(gintF01) = System.Drawing.Color.Black

            .CntFP.mcntFPintF_FUNC(gintF03) = False
            .CntFP.mcntFPstrL_NAME(gintF03) = "F3"
            .CntFP.mcntFPstrB_NAME(gintF03) = "中止"
            .CntFP.mcntFPcolBColor(gintF03) = System.Drawing.Color.LightPink
            .CntFP.mcntFPcolFColor(gintF03) = System.Drawing.Color.Red

            .CntFP.mcntFPintF_FUNC(gintF05) = True
            .CntFP.mcntFPstrL_NAME(gintF05) = "F5"
            .CntFP.mcntFPstrB_NAME(gintF05) = "表示"
            .CntFP.mcntFPcolBColor(gintF05) = gcolB表示
            .CntFP.mcntFPcolFColor(gintF05) = gcolF表示

            .CntFP.mcntFPintF_FUNC(gintF06) = True
            .CntFP.mcntFPstrL_NAME(gintF06) = "F6"
            .CntFP.mcntFPstrB_NAME(gintF06) = "即印字"
            .CntFP.mcntFPcolBColor(gintF06) = gcolB即印字
            .CntFP.mcntFPcolFColor(gintF06) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(gintF07) = True
            .CntFP.mcntFPstrL_NAME(gintF07) = "F7"
            .CntFP.mcntFPstrB_NAME(gintF07) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(gintF07) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(gintF07) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(gintF08) = True
            .CntFP.mcntFPstrL_NAME(gintF08) = "F8"
            .CntFP.mcntFPstrB_NAME(gintF08) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(gintF08) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(gintF08) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(gintF09) = False
            .CntFP.mcntFPstrL_NAME(gintF09) = "F9"
            .CntFP.mcntFPstrB_NAME(gintF09) = "再分析"
            .CntFP.mcntFPcolBColor(gintF09) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(gintF09) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(gintF12) = False
            .CntFP.mcntFPstrL_NAME(gintF12) = "F12"
            .CntFP.mcntFPstrB_NAME(gintF12) = "実行"
            .CntFP.mcntFPcolBColor(gintF12) = Color.White
            .CntFP.mcntFPcolFColor(gintF12) = Color.Black


            .CntFP.mcntFPintF_FUNC(gintF13) = False
            .CntFP.mcntFPstrL_NAME(gintF13) = "F1 "
            .CntFP.mcntFPstrB_NAME(gintF13) = "担当者"
            .CntFP.mcntFPcolBColor(gintF13) = Color.LightGray
            .CntFP.mcntFPcolFColor(gintF13) = Color.Black

            .CntFP.mcntFPintF_FUNC(gintF17) = False
            .CntFP.mcntFPstrL_NAME(gintF17) = "F5 "
            .CntFP.mcntFPstrB_NAME(gintF17) = "設定"
            .CntFP.mcntFPcolBColor(gintF17) = Color.LightGray
            .CntFP.mcntFPcolFColor(gintF17) = Color.Black


            ' Copies the table's enabled flags for gintF01 to gintF24 into Fkey. The assignments
            ' below then override several of them: F03, F13 and F17 start disabled in the table
            ' but end up enabled, while F12 stays disabled.
            For intI = gintF01 To gintF24
                .Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)
            Next

            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False
            ' Slot 8 was first set with ####0 above. It is rewritten zero-padded and redrawn; for
            ' example, 42 becomes 00042.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()


            .Fkey(gintF01) = True
            .Fkey(gintF03) = True
            .Fkey(gintF05) = True
            .Fkey(gintF06) = True
            .Fkey(gintF07) = True
            .Fkey(gintF08) = True

            .Fkey(gintF12) = False
            .Fkey(gintF13) = True
            .Fkey(gintF17) = True
            .subFkey_Function()

            ' Relies on gudtCommandData, which subXml_to_項目Data filled during Load.
            subCommand_処理()

            ' Because the arrays are shared, this ticks the first option of check group 1 in the
            ' range form's data before the form is shown. In the default definition that option is
            ' 取置中, so that state starts selected.
            .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True

            .gblnSNAME_Home_get = True
            ' Blocks until the range form closes, normally through F1. All work in between happens
            ' in the event handlers of this class.
            .ShowDialog()
            Me.Close()

        End With
#End Region

        Exit Sub

    End Sub

    ''' <summary>
    ''' Example: a command line starting with 2 gives processing type 2, and no argument leaves slot
    ''' 1 empty, which gives 0. Val reads only the leading number, so text such as 3x gives 3.
    ''' </summary>
    Private Sub subCommand_処理()

        '処理タイプ
        If gudtCommandData(1).mstrConnand = "" Then
            gint処理タイプ = 0
        Else
            gint処理タイプ = Val(gudtCommandData(1).mstrConnand)
        End If

    End Sub
#Region " Windows フォーム デザイナによって生成されたコード "

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。

    End Sub

#End Region
    ''' <summary>
    ''' Fills mXml画面定義 from the definition file, or from built-in defaults when the file is missing
    ''' (the defaults are also written to disk). It then parses the result into the shared arrays.
    ''' On a read or parse failure it shows a message and closes this form, which releases the
    ''' shared objects through FormClosed.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        Dim objStreamReader As StreamReader
        Dim ex As Exception

        '読込ＸＭＬデータファイル名
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        ' XMLファイルが存在しているか 
        If File.Exists(mstrXml画面定義_File) = False Then
            ' The defaults are written before parsing, so the next run reads the same values from
            ' the file.
            subXML_NoFile()
            subXml_to_項目Data()       'XMLデータの移送
            Exit Sub
        End If

        'Xmlファイル読込みＯＰＥＮ
        objStreamReader = New StreamReader(mstrXml画面定義_File, Shift_JIS)

        ' subXml_to_項目Data runs inside the Try, so a bad number in any row also ends in the catch
        ' branch. That covers a failed CInt, CLng or CBool, and a row with too few fields.
        Try

            ' XML を itemsに読み込む
            Me.mXml画面定義 = CType(serializer.Deserialize(objStreamReader), XmlData)

            ' The reader is closed in both branches. On the missing-file path no reader is opened
            ' at all.
            objStreamReader.Close()

            subXml_to_項目Data()       'XMLデータの移送

        Catch ex
            With gobjCommDB
                If .FncGET_MSG(90, 90) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            objStreamReader.Close()
            Me.Close()
            Exit Sub
        End Try


    End Sub

    '************************************************************************************************
    '*  Xml_画面定義ファイルがない場合に画面項目を設定する
    '*
    '*  
    '*
    '************************************************************************************************
    Private Sub subXML_NoFile()
        ' Fills every XmlData field with a built-in row and serializes the whole structure to
        ' mstrXml画面定義_File. Load calls it only when that file does not exist. The writer is opened
        ' with append set to False.
        Dim objStreamWriter As StreamWriter

        With mXml画面定義

            ' Legend for the item rows read by sub各項目定義変換処理. 1 caption, 2 flag, 3 key, 4 and 5
            ' position, 6 index, 7 tab stop, 8 home, 9 order, 10 note flag, 11 note text, 12
            ' to-field flag, 13 and 14 initial from and to, 15 maximum bytes, 16 copy flag, 17 and
            ' 18 memo texts. This row itself is never parsed.
            .Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
            .Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,取 置 一 覧 表                                             ,                  ,"

            ' Worked example: this row parses to flag 1, key 3, position 220,110, initial range 0
            ' to 99999 and at most 5 bytes. With gintIni処理店舗 99999, flag 1 makes Disp_New_Go focus
            ' the store field. It also makes subモニター明細_共通項目作成 filter by the typed store range.
            .Xml店舗 = "Dummy,店舗コード*:" & "   ,0001,003,0220,0110,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"

            .Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0160,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"

            .Xml日付 = "Dummy,日付範囲*:     ,0001,001,0220,0160,0002,0001,0900,00000,0002,日付                  ,000000001,0000000000000,0000088888888,0000000010,00000000,範囲日付を設定してください。                                   ,                  ,"

            .Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0215,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"

            .Xml分類 = "Dummy,分類*:         ,0000,005,0220,0200,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"

            .Xml部門 = "Dummy,部門*:      　 ,0000,006,0220,0250,0000,0000,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"

            .Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0300,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"

            .Xmlメーカー = "Dummy,メーカー*: ,0000,008,0220,0350,0000,0000,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"

            .Xml商品 = "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
            ' Customer row: flag 1 and to-field flag 1, so the customer filter uses a from-to
            ' range, with an initial from value of 1.
            .Xml得意先 = "Dummy,顧客*:       ,0001,012,0220,0210,0003,0001,0022,00001,0000,得意先　              ,000000001,0000000000001,9999999999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
            .Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"

            .Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"

            .Xml委託 = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　                  ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"
            .Xmlレポート = "Dummy,対象在庫 : ,0000,015,0220,0400,0000,0000,0999,00001,0000,対象在庫　　          ,000000001,         -100,0000000099999,0000000005,00000000,対象在庫数を設定してください。　０－９９９９  　　       ,                  ,"

            .Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
            ' The 品番 row goes to slot 16, and its initial values are not numbers. That is why
            ' sub各項目定義変換処理 keeps slot 16 as text instead of using CLng.
            .Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
            .Xmlカラー = "Dummy,会社*:   　　,0000,021,0220,0220,0000,0000,1391,00001,0000,会社　　　            ,000000001,0000000000000,0000000009999,0000000003,00000001,会社番号を設定してください。　　　　　　　　　　　　     ,                  ,"
            .Xmlサイズ = "Dummy,船名*:   　　,0000,021,0220,0270,0000,0000,1392,00001,0000,船名　                ,000000001,0000000000000,0000000009999,0000000003,00000001,船名番号を設定してください。　　　　　　　　　　　　     ,                  ,"
            .Xml季節 = "Dummy,部署*:     　　,0000,021,0220,0320,0000,0000,1393,00001,0000,部署　　              ,000000001,0000000000000,0000000009999,0000000001,00000001,部署番号を設定してください。　　　　　　　　　　　　   ,                  ,"

            .Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0000,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
            .Xml年月日２ = "Dummy,売上期間*: ,0000,001,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"

            .Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"

            .Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"


            ' Check group 1 enables three options, 取置中, 引渡済み and 取消済み. Fncデータ取得実行 reads chk1_1 to
            ' chk1_3 as the three state filters.
            .Xmlチェック1 = "Dummy,1,区分選択  　,220,500,590,062,1,100,024,取置中　,1,250,024,引渡済み,1,400,024,取消済み,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
            .Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"
            ' Radio rows follow the check box layout. Element 0 begins with a full-width space,
            ' which does no harm because element 0 is skipped.
            .Xmlラジオ1 = "　Dummy,0,縦軸項目　　,820,100,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"
            .Xmlラジオ2 = "　Dummy,0,期間指定    ,010,100,200,300,1,040,040,日 次   ,1,040,080,週      ,1,040,120,月　次  ,1,040,160,４半期  ,1,040,200,年　次  ,1,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
            .Xmlラジオ3 = "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"

            ' Row A gives 11 slip headings and row C gives 12 total and tender headings.
            ' fncCSV_Write_Title writes them in that order, then the 8 line headings from row B.
            .Xml帳票ヘッダーA = "Dummy,店舗,店舗名称,取置日付,区分,　　,レジ,伝票番号,顧客,顧客名称,担当者,担当者名称,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
            .Xml帳票ヘッダーB = "Dummy,行,商品,部門,名称,売上個数,単価,金額,税区分,,,,,,,,,,,,,,,,,,,,,,,,,,"
            .Xml帳票ヘッダーC = "Dummy,合計数量,合計金額,入金１,金額１,入金２,金額２,入金３,金額３,入金４,金額４,入金５,金額５,,,,,,,,,,,,,,,,,,,,"
            .Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

            ' Blank, so no printer name appears in the header by default.
            .Xmlプリンター = ""

        End With

        'Xmlファイル書込み
        objStreamWriter = New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)

        '  XML を書き込む()
        serializer.Serialize(objStreamWriter, mXml画面定義)

        objStreamWriter.Close()


    End Sub

    '************************************************************************************************
    '*  項目Dataにデータを格納する
    '*
    '************************************************************************************************
    Private Sub subXml_to_項目Data()
        ' Each row is split on commas and parsed into a fixed slot. Item rows go to gudt項目Data 0
        ' to 23, check rows to slots 1 and 2, radio rows to 1 to 3, and heading rows to 1 to 4.
        ' The command line is parsed last, into gudtCommandData.
        Dim strData() As String

        gudt項目Data(0).mintHome = 14

        'タイトル項目
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        sub各項目定義変換処理(strData, 0)

        '店舗項目
        strData = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strData, 1)

        '基準年月項目
        strData = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(strData, 2)

        '日付項目
        strData = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(strData, 3)

        '大分類項目
        strData = Split(mXml画面定義.Xml大分類, ",")
        sub各項目定義変換処理(strData, 4)

        '分類項目
        strData = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(strData, 5)

        '部門項目
        strData = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(strData, 6)

        '仕入先項目
        strData = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strData, 7)

        'メーカー項目
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(strData, 8)

        '商品項目
        strData = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(strData, 9)

        '顧客項目
        strData = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(strData, 10)

        '担当者項目
        strData = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strData, 11)

        'クラス項目
        strData = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(strData, 12)

        '委託項目
        strData = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(strData, 13)

        'レポート項目
        strData = Split(mXml画面定義.Xmlレポート, ",")
        sub各項目定義変換処理(strData, 14)

        'レジ項目
        strData = Split(mXml画面定義.Xmlレジ, ",")
        sub各項目定義変換処理(strData, 15)

        '品番項目
        strData = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(strData, 16)

        'カラー項目
        strData = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(strData, 17)

        'サイズ項目
        strData = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(strData, 18)

        '季節項目
        strData = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(strData, 19)

        '年月日項目
        strData = Split(mXml画面定義.Xml年月日, ",")
        sub各項目定義変換処理(strData, 20)

        '年月日項目
        strData = Split(mXml画面定義.Xml年月日２, ",")
        sub各項目定義変換処理(strData, 21)

        '年月日項目
        strData = Split(mXml画面定義.Xml年月日３, ",")
        sub各項目定義変換処理(strData, 22)

        '年月日項目
        strData = Split(mXml画面定義.Xml年月日４, ",")
        sub各項目定義変換処理(strData, 23)

        'チェックボックス項目
        strData = Split(mXml画面定義.Xmlチェック1, ",")
        subチェックボックス定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(strData, 2)

        'ラジオボックス項目
        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        subラジオボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        subラジオボックス定義変換処理(strData, 3)

        'ヘッダー項目
        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 4)


        'プリンタ名称

        gstrPrinterNm = mXml画面定義.Xmlプリンター
        ''''''''''''''''''''''''''''''''
        '     Command項目の設定
        ''''''''''''''''''''''''''''''''
        strData = Split(mstrCommand, ",")
        subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub

    '************************************************************************************************
    '*  チェックボックス項目を設定
    '*
    '************************************************************************************************
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intIndex As Integer)

        ' Layout: 1 flag, 2 group caption, 3 to 6 location and size. Then option n (1 to 8) has
        ' its enabled flag at 4n+3, its position at 4n+4 and 4n+5, and its trimmed caption at
        ' 4n+6. A row needs at least 39 fields. CBool turns 1 into True and 0 into False.
        gudtチェックボックス項目Data(intIndex).mintFlag = CInt(strData(1))
        gudtチェックボックス項目Data(intIndex).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(intIndex).mintLocationX = CInt(strData(3))
        gudtチェックボックス項目Data(intIndex).mintLocationY = CInt(strData(4))
        gudtチェックボックス項目Data(intIndex).mintSizeWidth = CInt(strData(5))
        gudtチェックボックス項目Data(intIndex).mintSizeHeight = CInt(strData(6))

        gudtチェックボックス項目Data(intIndex).mblnchkNm1Flag = CBool(strData(7))
        gudtチェックボックス項目Data(intIndex).mintchkNm1_X = CInt(strData(8))
        gudtチェックボックス項目Data(intIndex).mintchkNm1_Y = CInt(strData(9))
        gudtチェックボックス項目Data(intIndex).mstrchkNm1 = strData(10).Trim

        gudtチェックボックス項目Data(intIndex).mblnchkNm2Flag = CBool(strData(11))
        gudtチェックボックス項目Data(intIndex).mintchkNm2_X = CInt(strData(12))
        gudtチェックボックス項目Data(intIndex).mintchkNm2_Y = CInt(strData(13))
        gudtチェックボックス項目Data(intIndex).mstrchkNm2 = strData(14).Trim

        gudtチェックボックス項目Data(intIndex).mblnchkNm3Flag = CBool(strData(15))
        gudtチェックボックス項目Data(intIndex).mintchkNm3_X = CInt(strData(16))
        gudtチェックボックス項目Data(intIndex).mintchkNm3_Y = CInt(strData(17))
        gudtチェックボックス項目Data(intIndex).mstrchkNm3 = strData(18).Trim

        gudtチェックボックス項目Data(intIndex).mblnchkNm4Flag = CBool(strData(19))
        gudtチェックボックス項目Data(intIndex).mintchkNm4_X = CInt(strData(20))
        gudtチェックボックス項目Data(intIndex).mintchkNm4_Y = CInt(strData(21))
        gudtチェックボックス項目Data(intIndex).mstrchkNm4 = strData(22).Trim

        gudtチェックボックス項目Data(intIndex).mblnchkNm5Flag = CBool(strData(23))
        gudtチェックボックス項目Data(intIndex).mintchkNm5_X = CInt(strData(24))
        gudtチェックボックス項目Data(intIndex).mintchkNm5_Y = CInt(strData(25))
        gudtチェックボックス項目Data(intIndex).mstrchkNm5 = strData(26).Trim

        gudtチェックボックス項目Data(intIndex).mblnchkNm6Flag = CBool(strData(27))
        gudtチェックボックス項目Data(intIndex).mintchkNm6_X = CInt(strData(28))
        gudtチェックボックス項目Data(intIndex).mintchkNm6_Y = CInt(strData(29))
        gudtチェックボックス項目Data(intIndex).mstrchkNm6 = strData(30).Trim

        gudtチェックボックス項目Data(intIndex).mblnchkNm7Flag = CBool(strData(31))
        gudtチェックボックス項目Data(intIndex).mintchkNm7_X = CInt(strData(32))
        gudtチェックボックス項目Data(intIndex).mintchkNm7_Y = CInt(strData(33))
        gudtチェックボックス項目Data(intIndex).mstrchkNm7 = strData(34).Trim

        gudtチェックボックス項目Data(intIndex).mblnchkNm8Flag = CBool(strData(35))
        gudtチェックボックス項目Data(intIndex).mintchkNm8_X = CInt(strData(36))
        gudtチェックボックス項目Data(intIndex).mintchkNm8_Y = CInt(strData(37))
        gudtチェックボックス項目Data(intIndex).mstrchkNm8 = strData(38).Trim

    End Sub

    '************************************************************************************************
    '*  ラジオボックス項目を設定
    '*
    '************************************************************************************************
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intIndex As Integer)
        ' Same field positions as subチェックボックス定義変換処理, stored in gudtラジオボックス項目Data instead.
        gudtラジオボックス項目Data(intIndex).mintFlag = CInt(strData(1))
        gudtラジオボックス項目Data(intIndex).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(intIndex).mintLocationX = CInt(strData(3))
        gudtラジオボックス項目Data(intIndex).mintLocationY = CInt(strData(4))
        gudtラジオボックス項目Data(intIndex).mintSizeWidth = CInt(strData(5))
        gudtラジオボックス項目Data(intIndex).mintSizeHeight = CInt(strData(6))

        gudtラジオボックス項目Data(intIndex).mblnchkNm1Flag = CBool(strData(7))
        gudtラジオボックス項目Data(intIndex).mintchkNm1_X = CInt(strData(8))
        gudtラジオボックス項目Data(intIndex).mintchkNm1_Y = CInt(strData(9))
        gudtラジオボックス項目Data(intIndex).mstrchkNm1 = strData(10).Trim

        gudtラジオボックス項目Data(intIndex).mblnchkNm2Flag = CBool(strData(11))
        gudtラジオボックス項目Data(intIndex).mintchkNm2_X = CInt(strData(12))
        gudtラジオボックス項目Data(intIndex).mintchkNm2_Y = CInt(strData(13))
        gudtラジオボックス項目Data(intIndex).mstrchkNm2 = strData(14).Trim

        gudtラジオボックス項目Data(intIndex).mblnchkNm3Flag = CBool(strData(15))
        gudtラジオボックス項目Data(intIndex).mintchkNm3_X = CInt(strData(16))
        gudtラジオボックス項目Data(intIndex).mintchkNm3_Y = CInt(strData(17))
        gudtラジオボックス項目Data(intIndex).mstrchkNm3 = strData(18).Trim

        gudtラジオボックス項目Data(intIndex).mblnchkNm4Flag = CBool(strData(19))
        gudtラジオボックス項目Data(intIndex).mintchkNm4_X = CInt(strData(20))
        gudtラジオボックス項目Data(intIndex).mintchkNm4_Y = CInt(strData(21))
        gudtラジオボックス項目Data(intIndex).mstrchkNm4 = strData(22).Trim

        gudtラジオボックス項目Data(intIndex).mblnchkNm5Flag = CBool(strData(23))
        gudtラジオボックス項目Data(intIndex).mintchkNm5_X = CInt(strData(24))
        gudtラジオボックス項目Data(intIndex).mintchkNm5_Y = CInt(strData(25))
        gudtラジオボックス項目Data(intIndex).mstrchkNm5 = strData(26).Trim

        gudtラジオボックス項目Data(intIndex).mblnchkNm6Flag = CBool(strData(27))
        gudtラジオボックス項目Data(intIndex).mintchkNm6_X = CInt(strData(28))
        gudtラジオボックス項目Data(intIndex).mintchkNm6_Y = CInt(strData(29))
        gudtラジオボックス項目Data(intIndex).mstrchkNm6 = strData(30).Trim

        gudtラジオボックス項目Data(intIndex).mblnchkNm7Flag = CBool(strData(31))
        gudtラジオボックス項目Data(intIndex).mintchkNm7_X = CInt(strData(32))
        gudtラジオボックス項目Data(intIndex).mintchkNm7_Y = CInt(strData(33))
        gudtラジオボックス項目Data(intIndex).mstrchkNm7 = strData(34).Trim

        gudtラジオボックス項目Data(intIndex).mblnchkNm8Flag = CBool(strData(35))
        gudtラジオボックス項目Data(intIndex).mintchkNm8_X = CInt(strData(36))
        gudtラジオボックス項目Data(intIndex).mintchkNm8_Y = CInt(strData(37))
        gudtラジオボックス項目Data(intIndex).mstrchkNm8 = strData(38).Trim

    End Sub

    '************************************************************************************************
    '*  各項目定義を変換する
    '*
    '************************************************************************************************
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intIndex As Integer)

        ' Field 0 is skipped and the rest are taken by fixed position, so inserting a column in a
        ' definition row shifts every later value.
        gudt項目Data(intIndex).mstrName = strData(1)
        gudt項目Data(intIndex).mintFlag = CInt(strData(2))
        gudt項目Data(intIndex).mintKey = CInt(strData(3))

        gudt項目Data(intIndex).mintPosX = CInt(strData(4))
        gudt項目Data(intIndex).mintPosY = CInt(strData(5))

        gudt項目Data(intIndex).mintIndex = CInt(strData(6))
        gudt項目Data(intIndex).mintTabStop = CInt(strData(7))
        gudt項目Data(intIndex).mintHome = CInt(strData(8))
        gudt項目Data(intIndex).mintOrder = CInt(strData(9))

        gudt項目Data(intIndex).mintNoteFlag = CInt(strData(10))
        gudt項目Data(intIndex).mstrNoteContents = strData(11)

        ' The to-field flag is kept only for items with flag 1; any other flag gives 0.
        ' subモニター明細_共通項目作成 uses it to choose between a customer range and a single customer.
        If gudt項目Data(intIndex).mintFlag = 1 Then
            gudt項目Data(intIndex).mintToTxtFlag = CInt(strData(12))
        Else
            gudt項目Data(intIndex).mintToTxtFlag = 0
        End If

        ' Slot 16 keeps its initial values as text. Every other slot converts them with CLng, so a
        ' value that is not a number fails the parse.
        If intIndex = 16 Then
            gudt項目Data(intIndex).mstrInitFrom = strData(13)
            gudt項目Data(intIndex).mstrInitTo = strData(14).Trim
        Else
            gudt項目Data(intIndex).mlngInitFrom = CLng(strData(13))
            gudt項目Data(intIndex).mlngInitTo = CLng(strData(14))
        End If


        gudt項目Data(intIndex).mintNnsMaxByte = CInt(strData(15))
        gudt項目Data(intIndex).mintCopyFlag = CInt(strData(16))

        gudt項目Data(intIndex).mstrMemo1 = strData(17)
        gudt項目Data(intIndex).mstrMemo2 = strData(18)

    End Sub
    
    '************************************************************************************************
    '*  Ｃｏｍｍａｎｄ項目定義を変換する
    '*
    '*  処理タイプ:   gudtCommandData(intIndex).mstrConnand
    '*
    '************************************************************************************************
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        ' Command line fields 0 to 4 go to slots 1 to 5 of gudtCommandData. Later fields are
        ' ignored, and slots with no field keep their previous value.
        Dim intI As Integer

        For intI = 0 To UBound(strData)
            Select Case intI
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next

    End Sub

    '************************************************************************************************
    '*  帳票ヘッダー項目定義を変換する
    '*
    '*  処理タイプ:   gudt帳票ヘッダー項目Data()
    '*
    '************************************************************************************************
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intIndex As Integer)

        ' Needs at least 31 fields. Positions 1 to 30 map to mstrHeaderNm1 to mstrHeaderNm30, and
        ' an empty position gives an empty heading.
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm10 = strData(10)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm20 = strData(20)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm30 = strData(30)

    End Sub

    ''' <summary>
    ''' The range form raises this for typed input. No case is handled, so the event has no effect.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

        Select Case e
        End Select

    End Sub

    ''' <summary>
    ''' Runs when the range form has been shown. It redraws the header title and puts focus on the
    ''' store-from field.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()
        With gFrmプリント範囲

            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()

            .txt店舗From.Focus()

        End With

    End Sub

    ''' <summary>
    ''' Sets the default date range, from one year before today up to gintSTART_Date. Formatting an
    ''' Integer with 0000/00/00 inserts slashes after the fourth and sixth digits, turning a
    ''' yyyyMMdd number into yyyy/MM/dd text. Fncデータ取得実行 later strips the slashes again.
    ''' </summary>
    Public Sub gFrmプリント範囲_Disp_New_Go()
        Dim intWork As Integer

        With gFrmプリント範囲
            intWork = Format(Now.AddYears(-1), "yyyyMMdd")
            .txt日付From.Text = Format(intWork, "0000/00/00")
            .txt日付To.Text = Format(gintSTART_Date, "0000/00/00")

            ' With gintIni処理店舗 99999 the store is chosen on the form. An enabled store item gets
            ' focus; otherwise focus goes to the date field and free store selection is set up.
            ' Any other value fixes the store, so focus starts on the date.
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(1).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else
                    .txt年月日From.Focus()
                    ' 店舗を得意先から自由に変更
                    .Sub店舗自由選択()

                End If
            Else
                .txt日付From.Focus()

            End If
        End With

    End Sub

    ''' <summary>
    ''' No change event is acted on, and case 3 is empty.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        With gFrmプリント範囲
            Select Case e
                Case 3
            End Select
        End With

    End Sub

    ''' <summary>
    ''' Exits when the range form has already been released. mblnChk_Cancel skips checking for one
    ''' lost-focus event and is reset to False at the end either way. No field case is handled.
    ''' </summary>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        If gFrmプリント範囲 Is Nothing = True Then
            Exit Sub
        End If

        With gFrmプリント範囲

            If .mblnChk_Cancel = True Then
            Else
                Select Case e

                End Select
            End If

            .mblnChk_Cancel = False

        End With

    End Sub

    ''' <summary>
    ''' The radio and check change events all arrive in handlers whose cases are empty. Selections
    ''' take effect only when output runs, where Fncデータ取得実行 reads check group 1 straight from the
    ''' controls.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    ''' <summary>
    ''' A focus event for the same field as last time returns early. No field case is handled after
    ''' that.
    ''' </summary>
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)


        If mintBakGot_e = e Then
            Exit Sub
        Else
            mintBakGot_e = e
        End If

        With gFrmプリント範囲
            'フォーカスをセットした時の処理を記載
            Select Case e

            End Select
        End With
    End Sub

    ''' <summary>
    ''' Asks pfcCSV_Write_Main for a target file, then writes a title line, a heading line and one
    ''' line per gdtbMain row. Status 0 goes on to writing. Statuses 1, 2 and any other value each
    ''' show their own message and write nothing.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intStatus As Integer

        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        'タイトル作成
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' When gintIniCSV_WRITE_Last is 1, the dialog starts in the folder of the last complete
        ' write; otherwise it starts in the configured CSV folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        ' The default file name is the stripped title, an underscore, the program id and .csv.
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        ' The outcome comes back in mintCSV_Write_Status, not as a return value.
        gobjCommDB.pfcCSV_Write_Main()

        intStatus = gobjCommDB.mintCSV_Write_Status

        If intStatus = 0 Then
            '処理が正常終了した場合は次の処理へ

            With gobjCommDB
                If .FncGET_MSG(26, 26) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            '------------------------------------------------------------------
            '   CSV書込み処理（メソッド）
            '------------------------------------------------------------------
            If fncCSV_Write_Head() = True Then
                ' Rows are written only after the title and heading lines succeed. A failure in
                ' either stage shows a message box inside that function and skips the completion
                ' message.
                If fncCSV_Write_Item() = True Then
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) = True Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With

                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                    ' Only a complete write remembers the folder, which FormClosed then stores in
                    ' the shared settings.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If

        ElseIf intStatus = 1 Then

            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intStatus = 2 Then

            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        End If

    End Sub

    '   ファンクション
    Private Function fncCSV_Write_Head() As Boolean
        ' The first line is the stripped title with the program id in brackets, followed by a line
        ' break. It is the only write in this class that passes False as the second argument of
        ' pfcCSV_Write_Item; every later write passes True.
        Dim strBuf As String

        strBuf = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbNewLine

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strBuf) = True Then

            If fncCSV_Write_Title = True Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If

        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            fncCSV_Write_Head = False
        End If

    End Function


    ''' <summary>
    ''' Builds one heading line in the same column order fncCSV_Write_Item uses. It takes 11 slip
    ''' headings from row A, 12 headings from row C, then 8 line headings from row B, each followed
    ''' by a comma: 31 columns with the defaults.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim strBuf As String = ""

        Dim intIndex As Integer

        '帳票ヘッダー項目をデータに変換

        'タイトル項目
        intIndex = 1
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm1 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm2 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm3 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm4 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm5 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm6 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm7 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm8 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm9 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm10 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm11 & ","

        ' Row C follows row A so the headings sit over the totals and tender columns of a slip
        ' header row.
        intIndex = 3
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm1 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm2 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm3 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm4 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm5 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm6 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm7 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm8 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm9 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm10 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm11 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm12 & ","

        ' Row B comes last, over the eight values that a line row writes after its empty leading
        ' columns.
        intIndex = 2
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm1 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm2 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm3 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm4 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm5 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm6 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm7 & ","
        strBuf = strBuf & gudt帳票ヘッダー項目Data(intIndex).mstrHeaderNm8 & ","

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strBuf) = True Then
            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            fncCSV_Write_Title = False
        End If

    End Function

    ''' <summary>
    ''' Writes gdtbMain in its sorted order. A slip header row (SUB 0) fills the first 23 columns; a
    ''' line row starts with a run of empty columns and then writes its 8 values. The loop stops at
    ''' the first failed write and returns False. An empty table writes nothing and returns True.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim strBuf As String = ""
        Dim Rowv As System.Data.DataRow
        Dim intCntWork As Integer
        Dim intRecCnt As Integer

        intRecCnt = gdtbMain.Rows.Count
        With gFrmプリント範囲

            ' The progress maximum is the last row index. For example, 40 rows give a maximum of
            ' 39 and positions 0 to 39.
            gFrmプリント範囲.CntFP.mcntFPintPbar(0) = intRecCnt - 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0

            fncCSV_Write_Item = True
            For intCntWork = 0 To intRecCnt - 1

                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intCntWork
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

                strBuf = ""

                Rowv = gdtbMain.Rows.Item(intCntWork)
                ' SUB 0 marks the slip header row built from the totals data. SUB 1 marks a line
                ' row.
                If CInt(Rowv.Item("SUB")) = 0 Then
                    strBuf = strBuf & Format(CInt(Rowv.Item("TENPO")), "#0") & ","
                    strBuf = strBuf & FncTenpo_Nm_Get(CInt(Rowv.Item("TENPO"))) & ","
                    strBuf = strBuf & Format(CInt(Rowv.Item("SDATE")), "00000000") & ","
                    ' State 1 leaves the second date column empty. States 2 and 3 write DDATE
                    ' there as eight digits.
                    Select Case CInt(Rowv.Item("KUBN"))
                        Case 1
                            strBuf = strBuf & "取置中,"
                            strBuf = strBuf & ","
                        Case 2
                            strBuf = strBuf & "引渡済み,"
                            strBuf = strBuf & Format(CInt(Rowv.Item("DDATE")), "00000000") & ","
                        Case 3
                            strBuf = strBuf & "取消,"
                            strBuf = strBuf & Format(CInt(Rowv.Item("DDATE")), "00000000") & ","
                    End Select

                    strBuf = strBuf & Format(CInt(Rowv.Item("REGNO")), "#0") & ","
                    strBuf = strBuf & Format(Rowv.Item("DENP"), "#0") & ","
                    strBuf = strBuf & Format(Rowv.Item("KYAKU"), "#0") & ","

                    strBuf = strBuf & CStr(Rowv.Item("KNAME")) & ","
                    strBuf = strBuf & Format(CLng(Rowv.Item("TANTO")), "#0") & ","
                    strBuf = strBuf & fncTANTO_Nm_Get(CLng(Rowv.Item("TANTO"))) & ","

                    strBuf = strBuf & Format(CDec(Rowv.Item("KOSU")), "#0") & ","
                    strBuf = strBuf & Format(CDec(Rowv.Item("URKEIS")), "#0") & ","

                    ' Five tender name and amount pairs follow, filled in order by
                    ' subMain_Goukei_Update. Unused slots hold the column default of 0.
                    strBuf = strBuf & fncTENDER_Nm_Get(CLng(Rowv.Item("DKUBN1"))) & ","
                    strBuf = strBuf & Format(CDec(Rowv.Item("DATA1")), "#0") & ","
                    strBuf = strBuf & fncTENDER_Nm_Get(CLng(Rowv.Item("DKUBN2"))) & ","
                    strBuf = strBuf & Format(CDec(Rowv.Item("DATA2")), "#0") & ","
                    strBuf = strBuf & fncTENDER_Nm_Get(CLng(Rowv.Item("DKUBN3"))) & ","
                    strBuf = strBuf & Format(CDec(Rowv.Item("DATA3")), "#0") & ","
                    strBuf = strBuf & fncTENDER_Nm_Get(CLng(Rowv.Item("DKUBN4"))) & ","
                    strBuf = strBuf & Format(CDec(Rowv.Item("DATA4")), "#0") & ","
                    strBuf = strBuf & fncTENDER_Nm_Get(CLng(Rowv.Item("DKUBN5"))) & ","
                    strBuf = strBuf & Format(CDec(Rowv.Item("DATA5")), "#0") & ","

                Else
                    strBuf = strBuf & ",,,,,,,,,,,,,,,,,,,,,,,"
                    strBuf = strBuf & Format(CLng(Rowv.Item("GYO")), "#0") & ","
                    strBuf = strBuf & Format(CLng(Rowv.Item("JAN")), "#0") & ","
                    strBuf = strBuf & Format(CInt(Rowv.Item("BUMON")), "#0") & ","
                    strBuf = strBuf & CStr(Rowv.Item("JNAME")) & ","

                    strBuf = strBuf & Format(CDec(Rowv.Item("KOSU")), "#0") & ","

                    ' Tax type 1 writes URKINS and URKEIS with the label 内税. Types 0 and 2 write
                    ' URKIN and URKEI with 外税 or 非課税.
                    Select Case CInt(Rowv.Item("TAX"))

                        Case 0
                            strBuf = strBuf & Format(CDec(Rowv.Item("URKIN")), "#0") & ","
                            strBuf = strBuf & Format(CDec(Rowv.Item("URKEI")), "#0") & ","
                            strBuf = strBuf & "外税,"
                        Case 1
                            strBuf = strBuf & Format(CDec(Rowv.Item("URKINS")), "#0") & ","
                            strBuf = strBuf & Format(CDec(Rowv.Item("URKEIS")), "#0") & ","
                            strBuf = strBuf & "内税,"
                        Case 2
                            strBuf = strBuf & Format(CDec(Rowv.Item("URKIN")), "#0") & ","
                            strBuf = strBuf & Format(CDec(Rowv.Item("URKEI")), "#0") & ","
                            strBuf = strBuf & "非課税,"
                    End Select

                End If

                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strBuf) = True Then

                Else
                    With gobjCommDB
                        If .FncGET_MSG(20, 20) = True Then
                            MsgBox(.mstrMsg_1)
                        End If
                    End With

                    fncCSV_Write_Item = False

                    Exit For

                End If


            Next

        End With

    End Function

    ''' <summary>
    ''' Writes one prepared line and reports a failure with a message box, returning False. It is a
    ''' one-line counterpart of the write in the loop above.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean
        Dim blnRet As Boolean = True

        '項目書込み
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then

        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            blnRet = False

        End If

        Return blnRet

    End Function


    ''' <summary>
    ''' Copies the fetched data into gdtbMain: every line row from gdtbOutTableM first, then every
    ''' totals row from gdtbOutTableT. The two sets use different SUB values, so their keys cannot
    ''' collide with each other.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer)

        Dim intCntWork As Integer
        Dim intCnt As Integer

        With gFrmモニター明細
            intCnt = .gdtbOutTableM.Rows.Count

            For intCntWork = 0 To intCnt - 1
                subRowData_Syori(1, .gdtbOutTableM.Rows(intCntWork))
            Next

            intCnt = .gdtbOutTableT.Rows.Count

            For intCntWork = 0 To intCnt - 1
                subRowData_Syori(2, .gdtbOutTableT.Rows(intCntWork))
            Next

        End With


    End Sub

    ''' <summary>
    ''' Type 1 adds a new line row. Type 2 folds a totals row into the slip header row for its key,
    ''' creating that row the first time the key appears. A line row whose eight key values repeat
    ''' an existing row makes Rows.Add throw a ConstraintException.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal intType As Integer, ByVal dROW As DataRow)
        ' Key values in exactly the order of gdtbMain.PrimaryKey: TENPO, SDATE, REGNO, KUBN, DENP,
        ' KYAKU, SUB, GYO. Rows.Find matches by position, so this order must stay in step with
        ' subMainDataTable_Set.
        Dim ArrKey(7) As Object

        Dim Rowfind As DataRow

        Dim Row As DataRow

        Select Case intType
            Case 1
                Row = gdtbMain.NewRow

                Row("SDATE") = CInt(dROW("S_DATE"))
                Row("TENPO") = CInt(dROW("TENPO"))
                Row("KUBN") = CInt(dROW("KUBN"))
                Row("REGNO") = CInt(dROW("REGNO"))
                Row("DENP") = CInt(dROW("DENP"))
                Row("KYAKU") = CLng(dROW("KYAKU"))

                ' SUB 1 sorts line rows after their header row (SUB 0). TANTO and the tender
                ' columns keep their defaults on line rows.
                Row("SUB") = 1
                Row("GYO") = CInt(dROW("GYO"))

                Row("BUMON") = CInt(dROW("BUMON"))

                Row("JAN") = CLng(dROW("JAN"))

                Row("KOSU") = CDec(dROW("KOSU"))
                '売上
                Row("URKIN") = CDec(dROW("URKIN"))
                Row("URKEI") = CDec(dROW("URKEI"))
                Row("URKINS") = CDec(dROW("URKINS"))
                Row("URKEIS") = CDec(dROW("URKEIS"))
                Row("TAX") = CInt(dROW("TAXKUBN"))

                ' JNAME is the department name when JAN is 0, and otherwise the cached product
                ' name.
                Row("JNAME") = Fnc商品名称_Get(CInt(dROW("TENPO")), CInt(dROW("BUMON")), CLng(dROW("JAN")))

                gdtbMain.Rows.Add(Row)

            Case 2

                ' The totals row is staged in the shared gItemData, which subMain_Goukei_Insert
                ' and subMain_Goukei_Update read. The intCount field in the same structure carries
                ' over from one call to the next.
                gItemData.intSDATE = CInt(dROW("S_DATE"))
                gItemData.intTENPO = CInt(dROW("TENPO"))
                gItemData.intKUBN = CInt(dROW("KUBN"))
                gItemData.intREGNO = CInt(dROW("REGNO"))
                gItemData.intDENP = CInt(dROW("DENP"))
                gItemData.lngKYAKU = CLng(dROW("KYAKU"))

                ' Header rows always use SUB 0 and GYO 0, so every totals row of one slip maps to
                ' the same key.
                gItemData.intSub = 0
                gItemData.intGyo = 0
                gItemData.lngTANTO = CInt(dROW("TANTO"))

                '新規追加

                gItemData.intDKubn = CInt(dROW("DKUBN"))
                ' CInt rounds the amounts to whole numbers before they reach the Decimal columns.
                gItemData.intDATA1 = CInt(dROW("DATA1"))
                gItemData.intDATA2 = CInt(dROW("DATA2"))
                gItemData.intDATA3 = CInt(dROW("DATA3"))
                gItemData.intDDATE = CInt(dROW("DDATE"))

                ArrKey(0) = gItemData.intTENPO
                ArrKey(1) = gItemData.intSDATE
                ArrKey(2) = gItemData.intREGNO
                ArrKey(3) = gItemData.intKUBN
                ArrKey(4) = gItemData.intDENP
                ArrKey(5) = gItemData.lngKYAKU
                ArrKey(6) = gItemData.intSub
                ArrKey(7) = gItemData.intGyo

                Rowfind = gdtbMain.Rows.Find(ArrKey)

                ' The first totals row for a key creates the header and sets the tender counter to
                ' 1; each later row for that key goes to the next tender slot. intCount is one
                ' shared value reset on every insert, so the slots fill as intended only when the
                ' totals rows of one slip arrive one after another.
                If Rowfind Is Nothing Then
                    Rowfind = gdtbMain.NewRow
                    subMain_Goukei_Insert(Rowfind)
                    gItemData.intCount = 1
                    gdtbMain.Rows.Add(Rowfind)

                Else
                    subMain_Goukei_Update(Rowfind)

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Copies the key, TANTO and DDATE into a new header row. KOSU and URKEIS are taken only from a
    ''' row whose DKubn is 0, using its DATA2 and DATA3; its DATA1 is not stored. The customer name
    ''' comes from fncKMF_Nm_Get.
    ''' </summary>
    Private Sub subMain_Goukei_Insert(ByRef Rowfind As DataRow)

        Rowfind("TENPO") = gItemData.intTENPO
        Rowfind("SDATE") = gItemData.intSDATE
        Rowfind("KUBN") = gItemData.intKUBN
        Rowfind("REGNO") = gItemData.intREGNO
        Rowfind("DENP") = gItemData.intDENP
        Rowfind("KYAKU") = gItemData.lngKYAKU
        Rowfind("SUB") = gItemData.intSub
        Rowfind("GYO") = gItemData.intGyo
        Rowfind("TANTO") = gItemData.lngTANTO
        Rowfind("DDATE") = gItemData.intDDATE

        If gItemData.intDKubn = 0 Then
            Rowfind("KOSU") = gItemData.intDATA2
            Rowfind("URKEIS") = gItemData.intDATA3

        End If

        Rowfind("KNAME") = fncKMF_Nm_Get(gItemData.lngKYAKU)

    End Sub

    ''' <summary>
    ''' Stores this row's DKubn and DATA1 in the slot given by intCount, then advances the counter.
    ''' Example: a header followed by three more totals rows fills slots 1, 2 and 3 and leaves
    ''' intCount at 4. Once all five slots are used, each further row sets slot 5's type to 99999
    ''' and adds its DATA1 to DATA5.
    ''' </summary>
    Private Sub subMain_Goukei_Update(ByRef Rowfind As DataRow)

        Select Case gItemData.intCount
            Case 1
                Rowfind("DKUBN1") = gItemData.intDKubn
                Rowfind("DATA1") = gItemData.intDATA1

                gItemData.intCount = gItemData.intCount + 1

            Case 2
                Rowfind("DKUBN2") = gItemData.intDKubn
                Rowfind("DATA2") = gItemData.intDATA1

                gItemData.intCount = gItemData.intCount + 1

            Case 3
                Rowfind("DKUBN3") = gItemData.intDKubn
                Rowfind("DATA3") = gItemData.intDATA1

                gItemData.intCount = gItemData.intCount + 1

            Case 4
                Rowfind("DKUBN4") = gItemData.intDKubn
                Rowfind("DATA4") = gItemData.intDATA1

                gItemData.intCount = gItemData.intCount + 1

            Case 5
                Rowfind("DKUBN5") = gItemData.intDKubn
                Rowfind("DATA5") = gItemData.intDATA1

                gItemData.intCount = gItemData.intCount + 1
            Case 6
                Rowfind("DKUBN5") = 99999
                Rowfind("DATA5") = CInt(Rowfind("DATA5")) + gItemData.intDATA1

        End Select

    End Sub

    ''' <summary>
    ''' Fills KAISYA, SHIP, SECTION and KNAME of the given row from a per-customer cache in
    ''' gdtbKyaku_H. On a miss it loads the customer through gobjKyaku. A customer that cannot be
    ''' read leaves the row unchanged and is not cached, so the next call queries again.
    ''' </summary>
    Private Sub sub顧客情報_Get(ByRef row As DataRow, ByVal lngKYAKU As Long)
        Dim Arr(0) As Object
        Dim Row2 As DataRow

        Arr(0) = lngKYAKU

        Row2 = gdtbKyaku_H.Rows.Find(Arr)

        If Row2 Is Nothing Then
            With gobjKyaku
                .mudtKMF(0).mintKAISYA = gintIni会社
                .mudtKMF(0).mlngCD = lngKYAKU
                If .fnc顧客_get = True Then
                    Row2 = gdtbKyaku_H.NewRow

                    Row2("KYAKU") = lngKYAKU
                    Row2("NAME") = .mudtKMF(0).mstrNM
                    Row2("KAISYA") = .mudtKMF(0).mintSKUBN1
                    Row2("SHIP") = .mudtKMF(0).mintSKUBN2
                    Row2("SECTION") = .mudtKMF(0).mintSKUBN3


                    gdtbKyaku_H.Rows.Add(Row2)

                    row("KAISYA") = CInt(Row2("KAISYA"))
                    row("SHIP") = CInt(Row2("SHIP"))
                    row("SECTION") = CInt(Row2("SECTION"))
                    row("KNAME") = CStr(Row2("NAME"))

                End If
            End With

        Else
            row("KAISYA") = CInt(Row2("KAISYA"))
            row("SHIP") = CInt(Row2("SHIP"))
            row("SECTION") = CInt(Row2("SECTION"))
            row("KNAME") = CStr(Row2("NAME"))

        End If

    End Sub

    Private Function Fnc商品名称_Get(ByVal intTenpo As Integer, ByVal intBumon As Integer, ByVal lngJAN As Long) As String
        Dim strWork As String = ""

        If lngJAN = 0 Then
            strWork = fncBUMON_Nm_Get(intBumon)
        Else
            strWork = FncSyohn_Get(intTenpo, lngJAN)
        End If

        Return strWork
    End Function

    ''' <summary>
    ''' Cache keyed by store and JAN in gdtbSyohn_H. A hit returns the stored name; a miss queries
    ''' gobjSyohn and caches the name if found. A product that cannot be read returns an empty
    ''' string and is not cached, so it is queried every time.
    ''' </summary>
    Private Function FncSyohn_Get(ByVal intTenpo As Integer, ByVal lngJan As Long) As String
        Dim Arr(1) As Object
        Dim Row As DataRow
        Dim strWork As String = ""

        Arr(0) = intTenpo
        Arr(1) = lngJan

        Row = gdtbSyohn_H.Rows.Find(Arr)

        If Row Is Nothing Then
            With gobjSyohn
                .mintKaisya = gintIni会社
                .mintTenpo = intTenpo
                .mlngCd = lngJan
                If .fncSyohn_Check = True Then
                    Row = gdtbSyohn_H.NewRow
                    Row("TENPO") = intTenpo
                    Row("SYOHN") = lngJan
                    Row("NAME") = .mstrSyohn_Name

                    gdtbSyohn_H.Rows.Add(Row)

                    strWork = CStr(Row("NAME"))
                End If
            End With
        Else
            strWork = CStr(Row("NAME"))

        End If

        Return strWork

    End Function

    ''' <summary>
    ''' Defines gdtbMain: eight key columns form the primary key, followed by the amount, name and
    ''' five tender slot columns. Every column gets a default, so any column not assigned on a new
    ''' row reads as 0 or as empty text.
    ''' </summary>
    Private Sub subMainDataTable_Set()

        Dim ArrKey(7) As System.Data.DataColumn

        gdtbMain.Clear()

        ArrKey(0) = gdtbMain.Columns.Add("TENPO", GetType(System.Int32))
        ArrKey(1) = gdtbMain.Columns.Add("SDATE", GetType(System.Int32))
        ArrKey(2) = gdtbMain.Columns.Add("REGNO", GetType(System.Int32))
        ArrKey(3) = gdtbMain.Columns.Add("KUBN", GetType(System.Int32))
        ArrKey(4) = gdtbMain.Columns.Add("DENP", GetType(System.Int32))
        ArrKey(5) = gdtbMain.Columns.Add("KYAKU", GetType(System.Int64))
        ArrKey(6) = gdtbMain.Columns.Add("SUB", GetType(System.Int32))
        ArrKey(7) = gdtbMain.Columns.Add("GYO", GetType(System.Int32))

        gdtbMain.Columns("TENPO").DefaultValue = 0
        gdtbMain.Columns("SDATE").DefaultValue = 0
        gdtbMain.Columns("REGNO").DefaultValue = 0
        gdtbMain.Columns("KUBN").DefaultValue = 0
        gdtbMain.Columns("DENP").DefaultValue = 0
        gdtbMain.Columns("KYAKU").DefaultValue = 0
        gdtbMain.Columns("SUB").DefaultValue = 0
        gdtbMain.Columns("GYO").DefaultValue = 0

        ' The key lets a line row and its slip header sit side by side (SUB 1 versus 0). It also
        ' lets Rows.Find locate the header in subRowData_Syori.
        gdtbMain.PrimaryKey = ArrKey

        gdtbMain.Columns.Add("BUMON", GetType(System.Int32))
        gdtbMain.Columns("BUMON").DefaultValue = 0

        gdtbMain.Columns.Add("JAN", GetType(System.Int64))
        gdtbMain.Columns("JAN").DefaultValue = 0

        '金額
        gdtbMain.Columns.Add("KOSU", GetType(System.Decimal))
        gdtbMain.Columns("KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("URKIN", GetType(System.Decimal))
        gdtbMain.Columns("URKIN").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI", GetType(System.Decimal))
        gdtbMain.Columns("URKEI").DefaultValue = 0
        gdtbMain.Columns.Add("URKINS", GetType(System.Decimal))
        gdtbMain.Columns("URKINS").DefaultValue = 0
        gdtbMain.Columns.Add("URKEIS", GetType(System.Decimal))
        gdtbMain.Columns("URKEIS").DefaultValue = 0

        gdtbMain.Columns.Add("TAX", GetType(System.Int32))
        gdtbMain.Columns("TAX").DefaultValue = 0

        gdtbMain.Columns.Add("TANTO", GetType(System.Int64))
        gdtbMain.Columns("TANTO").DefaultValue = 0

        '日時
        gdtbMain.Columns.Add("DDATE", GetType(System.Int32))
        gdtbMain.Columns("DDATE").DefaultValue = 0

        gdtbMain.Columns.Add("JNAME", GetType(System.String))
        gdtbMain.Columns("JNAME").DefaultValue = ""

        gdtbMain.Columns.Add("KNAME", GetType(System.String))
        gdtbMain.Columns("KNAME").DefaultValue = ""

        gdtbMain.Columns.Add("DKUBN1", GetType(System.Int32))
        gdtbMain.Columns("DKUBN1").DefaultValue = 0

        gdtbMain.Columns.Add("DATA1", GetType(System.Decimal))
        gdtbMain.Columns("DATA1").DefaultValue = 0

        gdtbMain.Columns.Add("DKUBN2", GetType(System.Int32))
        gdtbMain.Columns("DKUBN2").DefaultValue = 0

        gdtbMain.Columns.Add("DATA2", GetType(System.Decimal))
        gdtbMain.Columns("DATA2").DefaultValue = 0

        gdtbMain.Columns.Add("DKUBN3", GetType(System.Int32))
        gdtbMain.Columns("DKUBN3").DefaultValue = 0

        gdtbMain.Columns.Add("DATA3", GetType(System.Decimal))
        gdtbMain.Columns("DATA3").DefaultValue = 0

        gdtbMain.Columns.Add("DKUBN4", GetType(System.Int32))
        gdtbMain.Columns("DKUBN4").DefaultValue = 0

        gdtbMain.Columns.Add("DATA4", GetType(System.Decimal))
        gdtbMain.Columns("DATA4").DefaultValue = 0

        gdtbMain.Columns.Add("DKUBN5", GetType(System.Int32))
        gdtbMain.Columns("DKUBN5").DefaultValue = 0

        gdtbMain.Columns.Add("DATA5", GetType(System.Decimal))
        gdtbMain.Columns("DATA5").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Product name cache keyed by store and product code, filled on demand by FncSyohn_Get.
    ''' </summary>
    Private Sub subSyohn_HDataTable_Set()
        Dim arrKey(1) As System.Data.DataColumn

        gdtbSyohn_H.Clear()

        arrKey(0) = gdtbSyohn_H.Columns.Add("TENPO", GetType(System.Int32))
        gdtbSyohn_H.Columns("TENPO").DefaultValue = 0
        arrKey(1) = gdtbSyohn_H.Columns.Add("SYOHN", GetType(System.Int64))
        gdtbSyohn_H.Columns("SYOHN").DefaultValue = 0

        gdtbSyohn_H.PrimaryKey = arrKey

        gdtbSyohn_H.Columns.Add("NAME", GetType(System.String))
        gdtbSyohn_H.Columns("NAME").DefaultValue = ""

    End Sub

    ''' <summary>
    ''' Customer cache keyed by customer code, filled on demand by sub顧客情報_Get.
    ''' </summary>
    Private Sub subKyaku_HDataTable_Set()
        Dim arrKey(0) As System.Data.DataColumn

        gdtbKyaku_H.Clear()

        arrKey(0) = gdtbKyaku_H.Columns.Add("KYAKU", GetType(System.Int64))
        gdtbKyaku_H.Columns("KYAKU").DefaultValue = 0

        gdtbKyaku_H.PrimaryKey = arrKey

        gdtbKyaku_H.Columns.Add("NAME", GetType(System.String))
        gdtbKyaku_H.Columns("NAME").DefaultValue = ""

        gdtbKyaku_H.Columns.Add("KAISYA", GetType(System.Int32))
        gdtbKyaku_H.Columns("KAISYA").DefaultValue = 0

        gdtbKyaku_H.Columns.Add("SHIP", GetType(System.Int32))
        gdtbKyaku_H.Columns("SHIP").DefaultValue = 0

        gdtbKyaku_H.Columns.Add("SECTION", GetType(System.Int32))
        gdtbKyaku_H.Columns("SECTION").DefaultValue = 0

    End Sub
    ''' <summary>
    ''' Handles function keys pressed on the range form. The progress bar and message line are reset
    ''' first for every key. F17 opens the settings dialog and F1 closes the range form. F5, F6, F7
    ''' and F8 each check the error flag and fetch the data, then preview, print, write a PDF or
    ''' write CSV.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        ' A new report form is made for each key press. It is shown at most once and disposed
        ' afterwards.
        Dim frmRptPrint As New mFrmRptPrint
        Dim intFileSta As Integer
        Dim frm設定 As FrmMT2802_設定

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            Select Case e

                Case gintF17
                    frm設定 = New FrmMT2802_設定
                    frm設定.ShowDialog()
                    frm設定.Dispose()
                    ' The function row is redrawn after the settings dialog closes.
                    .CntFP.cntsubFP_Disp(1)

                Case gintF01

                    ' Carries the 担当者 chosen on the range form into the global that FormClosed
                    ' saves.
                    glngIni担当者 = .glngIni担当者

                    .Close()
                    ' This form closes in Shown once ShowDialog returns; closed here, inside the
                    ' range form's modal loop, Mono's message loop would never end.

                Case gintF05        '新規

                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then
                            ' gintPrintType is set before the report form is shown: 1 here, 2 for
                            ' direct print and 3 for PDF.
                            gintPrintType = 1   ' Preview 

                            frmRptPrint.ShowDialog()

                            frmRptPrint.Dispose()
                        End If

                    End If

                Case gintF06
                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then
                            '即印字モードへ
                            gintPrintType = 2


                            ' 即印字開始メッセージ
                            With gobjCommDB
                                If .FncGET_MSG(24, 24) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With

                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' Refresh paints the start message before the modal report form takes
                            ' over.
                            gFrmプリント範囲.CntFP.Refresh()

                            frmRptPrint.ShowDialog()
                            frmRptPrint.Dispose()

                            With gobjCommDB
                                If .FncGET_MSG(25, 25) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With

                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        End If
                    End If

                Case gintF07
                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then
                            'PDF作成メッセージ
                            With gobjCommDB
                                If .FncGET_MSG(28, 28) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With

                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' fncPDFFile_Out asks for the target file. Only status 0 shows the
                            ' report form in PDF mode; other statuses have already shown their own
                            ' message.
                            intFileSta = fncPDFFile_Out()

                            If intFileSta = 0 Then
                                gintPrintType = 3   ' PDF 
                                frmRptPrint.ShowDialog()
                                frmRptPrint.Dispose()
                            End If

                        Else
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""

                            .CntFP.cntsubFP_Disp(5)

                        End If
                    End If

                Case gintF08
                    If fnc実行条件チェック() = True Then

                        If Fncデータ取得実行() = True Then
                            subＣＳＶ書出処理()

                        End If
                    End If

            End Select

        End With

        e = 0

    End Sub

    ''' <summary>
    ''' Refuses output while the range form reports an input error through mblnERR_On, showing the
    ''' message on the function bar. Otherwise it returns True.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        Dim blnRet As Boolean = True
        With gFrmプリント範囲

            If .mblnERR_On = True Then
                '印刷作成エラー            
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                .CntFP.cntsubFP_Disp(5)

                blnRet = False

                Return blnRet
            End If

        End With
        Return blnRet
    End Function

    ''' <summary>
    ''' Turns the store and customer fields into filters on gFrmモニター明細: slot 3 for stores and slot
    ''' 12 for customers. A store item with flag 0, or a customer item with any flag other than 1,
    ''' adds no filter.
    ''' </summary>
    Private Sub subモニター明細_共通項目作成()

        With gFrmモニター明細

            '------------------
            '   店舗拡張
            '------------------
            If gudt項目Data(1).mintFlag <> 0 Then
                ' Store flag 10 or 11 uses the list ticked in the store selection form; any other
                ' flag uses the typed range. Example: 0 to 99999 means all stores and sets no
                ' filter, while 3 to 5 filters stores 3 to 5. A fixed gintIni処理店舗 filters that
                ' single store. Text that is not a number makes CLng throw.
                If gintIni処理店舗 = 99999 Then
                    ' 範囲指定の場合
                    If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                        sub店舗_範囲_To_集計()
                    ElseIf CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        .gPara基本(3).blnWhereFlag = False
                    Else
                        .gPara基本(3).blnWhereFlag = True
                        .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                        .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If

            '------------------
            '   顧客拡張
            '------------------
            If gudt項目Data(10).mintFlag = 1 Then
                ' 0 to 9999999999999 or above means all customers. With to-field flag 1 the typed
                ' range is used; otherwise the from value alone is used as a single customer.
                ' Example: from 120 to 999 with the flag at 0 filters customer 120 only.
                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(12).blnWhereFlag = True
                    If gudt項目Data(10).mintToTxtFlag = 1 Then
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先To.Text)
                    Else
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先From.Text)
                    End If
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' Rebuilds gFrmモニター明細.mudtTENPO_SET from the codes ticked in the store selection form, in that
    ''' form's order, and sets the count and the free-selection flag. Example: of five stores with
    ''' the second and fourth ticked, the set becomes their two codes and mintTENPO_Free_MAX becomes
    ''' 2. With nothing ticked the set is empty and the count is 0, while the filter flag is still
    ''' True.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()
        Dim intI As Integer
        Dim intCnt As Integer
        Dim intMAX As Integer

        intMAX = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrmモニター明細

            intCnt = -1

            .gPara基本(3).blnWhereFlag = True
            ' ReDim to -1 gives an empty array, so each call starts afresh. ReDim Preserve then
            ' grows it by one element for each ticked store.
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True

            For intI = 0 To intMAX - 1

                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = True Then

                    intCnt = intCnt + 1
                    .mintTENPO_Free_MAX = intCnt + 1
                    ReDim Preserve .mudtTENPO_SET(intCnt)
                    .mudtTENPO_SET(intCnt) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).intCd

                End If

            Next

        End With

    End Sub

    ''' <summary>
    ''' Same pattern for departments: it fills filter slot 6 and mudtBUMON_SET from the department
    ''' selection form.
    ''' </summary>
    Private Sub sub部門_範囲_To_集計()
        Dim intI As Integer
        Dim intCnt As Integer
        Dim intMAX As Integer

        intMAX = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        With gFrmモニター明細

            intCnt = -1

            .gPara基本(6).blnWhereFlag = True
            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True

            For intI = 0 To intMAX - 1

                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).blnBSEL = True Then

                    intCnt = intCnt + 1
                    .mintBUMON_Free_MAX = intCnt + 1
                    ReDim Preserve .mudtBUMON_SET(intCnt)
                    .mudtBUMON_SET(intCnt) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).intCd

                End If

            Next

        End With

    End Sub

    ''' <summary>
    ''' Same pattern for suppliers: it fills filter slot 7 and mudtSIIRE_SET from the supplier
    ''' selection form.
    ''' </summary>
    Private Sub sub仕入先_範囲_To_集計()
        Dim intI As Integer
        Dim intCnt As Integer
        Dim intMAX As Integer

        intMAX = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max

        With gFrmモニター明細

            intCnt = -1

            .gPara基本(7).blnWhereFlag = True
            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0
            .mblnSiireFree = True

            For intI = 0 To intMAX - 1

                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intI).blnSEL = True Then

                    intCnt = intCnt + 1
                    .mintSIIRE_Free_MAX = intCnt + 1
                    ReDim Preserve .mudtSIIRE_SET(intCnt)
                    .mudtSIIRE_SET(intCnt) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intI).intCd

                End If

            Next

        End With

    End Sub

    ''' <summary>
    ''' Same pattern for makers: it fills filter slot 8 and mudtMAKER_SET from the maker selection
    ''' form.
    ''' </summary>
    Private Sub subメーカー_範囲_To_集計()
        Dim intI As Integer
        Dim intCnt As Integer
        Dim intMAX As Integer

        intMAX = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrmモニター明細

            intCnt = -1

            .gPara基本(8).blnWhereFlag = True
            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True

            For intI = 0 To intMAX - 1

                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intI).blnSEL = True Then

                    intCnt = intCnt + 1
                    .mintMAKER_Free_MAX = intCnt + 1

                    ReDim Preserve .mudtMAKER_SET(intCnt)
                    .mudtMAKER_SET(intCnt) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intI).intCd

                End If

            Next

        End With

    End Sub

    ''' <summary>
    ''' Same pattern for the 季節 selection: it fills filter slot 29 and mudtKISETU_SET.
    ''' </summary>
    Private Sub sub季節_範囲_To_集計()
        Dim intI As Integer
        Dim intCnt As Integer
        Dim intMAX As Integer

        intMAX = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max

        With gFrmモニター明細

            intCnt = -1

            .gPara基本(29).blnWhereFlag = True
            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True

            For intI = 0 To intMAX - 1

                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intI).blnSEL = True Then

                    intCnt = intCnt + 1
                    .mintKISETU_Free_MAX = intCnt + 1

                    ReDim Preserve .mudtKISETU_SET(intCnt)
                    .mudtKISETU_SET(intCnt) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intI).intCd

                End If

            Next

        End With

    End Sub

    ''' <summary>
    ''' Reuses the shared CSV file dialog fields for a PDF target. It sets the title,
    ''' gstrIniPDF_PATH as the starting folder, the stripped title with the program id and .PDF, and
    ''' a PDF filter. The status is shown as a message and returned, and the caller shows the report
    ''' only on 0. For statuses 1 and 2 the message numbers differ from the CSV path.
    ''' </summary>
    Private Function fncPDFFile_Out() As Integer
        '--------------------
        '   ファイル名作成
        '--------------------
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        gobjCommDB.pfcCSV_Write_Main()

        Dim intStatus As Integer = gobjCommDB.mintCSV_Write_Status

        If intStatus = 0 Then
            '処理が正常終了した場合は次の処理へ
            With gobjCommDB
                If .FncGET_MSG(29, 29) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ElseIf intStatus = 1 Then

            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intStatus = 2 Then

            With gobjCommDB
                If .FncGET_MSG(23, 23) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With

            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        End If

        Return intStatus

    End Function

    ''' <summary>
    ''' Reads the date range and the three state check boxes, sets the filters and wanted columns on
    ''' gFrmモニター明細, and shows it modally to fetch. Unless the fetch is cancelled, the rows are
    ''' merged into gdtbMain and the table is rebuilt in sorted order. Returns False when cancelled
    ''' or when no row is found. The progress bar runs from 0 to 5 through these steps.
    ''' </summary>
    Private Function Fncデータ取得実行() As Boolean
        Dim blnRet As Boolean

        Dim strORDER_sql As String
        Dim intSDate_From As Integer
        Dim intSDate_To As Integer
        Dim blnKUBN_1 As Boolean
        Dim blnKUBN_2 As Boolean
        Dim blnKUBN_3 As Boolean

        Dim dtb As DataTable
        Dim vew As DataView
        Dim rwv As DataRowView

        ' Output order puts a slip header row (SUB 0) before its line rows (SUB 1), with the lines
        ' in GYO order. The order differs from the primary key: DENP comes before KUBN, and KYAKU
        ' is left out.
        strORDER_sql = " TENPO , SDATE , REGNO , DENP , KUBN , SUB , GYO  "

        blnRet = True

        ' The date fields hold yyyy/MM/dd text; removing the slashes gives an eight-digit integer
        ' for the filter. Text that is still not a number makes CInt throw.
        intSDate_From = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
        intSDate_To = CInt(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))

        ' Each ticked box includes one state: chk1_1 to chk1_3 become gblnKUBN_1 to gblnKUBN_3
        ' below.
        blnKUBN_1 = gFrmプリント範囲.chk1_1.Checked
        blnKUBN_2 = gFrmプリント範囲.chk1_2.Checked
        blnKUBN_3 = gFrmプリント範囲.chk1_3.Checked

        'データ取得中メッセージ 
        With gobjCommDB
            If .FncGET_MSG(37, 37) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If

            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End With


        ' The progress maximum is 5, with steps at 1 (table cleared), 2 (data fetched), 3
        ' (sorting) and 5 (done).
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = 5
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

        mdecRec_Cnt = 0

        'Main 集計テーブルクリア
        gdtbMain.Clear()

        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 1
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

        ' 店売データ取得　==========================================================================
        If blnRet = True Then
            ' Every fetch parameter is set between subPara_new and ShowDialog. The results come
            ' back in gdtbOutTableM and gdtbOutTableT, which subdtbData_To_dtbMain_Syori reads.
            With gFrmモニター明細

                ' 必要なパラメーター設定

                .subPara_new()

                'バラモードを店売モードとする
                .gintBaraType = 0

                .gblnFrmDisp = True

                .gintTABLE = 71

                ' Both the line data and the totals data are requested, matching the two passes of
                ' subdtbData_To_dtbMain_Syori.
                .gblnGeT明細 = True
                .gblnGet合計 = True

                'データをとるための条件を設定する

                '---------------------------
                '   条件設定　共通項目
                '---------------------------
                subモニター明細_共通項目作成()

                '-----------------
                '   日付
                '   売上
                .gPara基本(1).blnWhereFlag = True
                ' Filter slot 1 is the date range, using the two eight-digit integers read above.
                .gPara基本(1).lngFrom = intSDate_From
                .gPara基本(1).lngTo = intSDate_To

                '---------------
                '   取置区分1
                '---------------
                .gPara基本(18).blnWhereFlag = True
                ' Filter slot 18 with gintKUBN_Type 1 uses the three state flags set next.
                .gintKUBN_Type = 1

                .gblnKUBN_1 = blnKUBN_1
                .gblnKUBN_2 = blnKUBN_2
                .gblnKUBN_3 = blnKUBN_3

                '---------------------------
                '   取得項目設定 ==========
                '---------------------------
                .gPara取得M(2).blnGetFlag = True    ' 取置日付
                .gPara取得M(3).blnGetFlag = True    ' 　　区分
                .gPara取得M(4).blnGetFlag = True    ' レジ
                .gPara取得M(5).blnGetFlag = True    ' 伝票
                .gPara取得M(7).blnGetFlag = True    ' 得意
                .gPara取得M(10).blnGetFlag = True   ' 担当者コード
                .gPara取得M(11).blnGetFlag = True   ' 要注意
                .gPara取得M(16).blnGetFlag = True   ' 行
                .gPara取得M(18).blnGetFlag = True   ' 部門
                .gPara取得M(22).blnGetFlag = True   ' JAN
                .gPara取得M(23).blnGetFlag = True   ' 個数

                .gPara取得M(28).blnGetFlag = True   ' 売上金額整数
                .gPara取得M(29).blnGetFlag = True   ' 売上金額整数

                .gPara取得M(34).blnGetFlag = True   ' 税区分
                .gPara取得M(35).blnGetFlag = True   ' 店舗


                '---------------------
                '   顧客
                '---------------------
                .gPara取得T(2).blnGetFlag = True
                ' Totals columns requested. Their values reach gItemData in case 2 of
                ' subRowData_Syori.
                .gPara取得T(3).blnGetFlag = True
                .gPara取得T(4).blnGetFlag = True
                .gPara取得T(5).blnGetFlag = True
                .gPara取得T(7).blnGetFlag = True
                .gPara取得T(8).blnGetFlag = True
                .gPara取得T(9).blnGetFlag = True
                .gPara取得T(11).blnGetFlag = True
                .gPara取得T(14).blnGetFlag = True
                .gPara取得T(15).blnGetFlag = True
                .gPara取得T(16).blnGetFlag = True
                .gPara取得T(17).blnGetFlag = True


                ' Blocks while the fetch form runs. gblnCancel then tells whether it finished.
                .ShowDialog()

                If .gblnCancel = False Then
                    gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 2
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

                    ' Merging adds to the gdtbMain that was cleared above, so rows from an earlier
                    ' key press are not mixed in.
                    subdtbData_To_dtbMain_Syori(1)
                Else
                    '取り消し
                    blnRet = False

                End If

            End With

        End If


        If blnRet = True Then

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 3
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            '集計テーブルクリア
            vew = gdtbMain.DefaultView
            ' The sorted rows are copied into a clone, which keeps the columns and primary key.
            ' The clone then replaces gdtbMain, so later readers see the rows in sort order
            ' without going through the view.
            dtb = gdtbMain.Clone

            vew.Sort = strORDER_sql

            For Each rwv In vew
                dtb.ImportRow(rwv.Row)
            Next

            '集計テーブルクリア
            gdtbMain.Clear()

            ' From here on gdtbMain is the new table. The cleared old one is no longer referenced
            ' in this class.
            gdtbMain = dtb

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 5
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)


        End If

        If blnRet = True Then
            mdecRec_Cnt = gdtbMain.Rows.Count

            ' With no row at all, the no-data message is shown and the function returns False, so
            ' no output step runs.
            If mdecRec_Cnt = 0 Then     '対象となるデータがない場合
                SubNo_Data()
                blnRet = False

            Else
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 5
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            End If
        End If

        'メッセージクリア
        gFrmプリント範囲.CntFP.mcntFPstrMsg = ""

        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ' Refresh paints the cleared message before the caller opens a modal form.
        gFrmプリント範囲.CntFP.Refresh()

        Return blnRet

    End Function

    ''' <summary>
    ''' Shows the no-data message and resets the progress bar. Focus returns to the store field when
    ''' it is enabled, or else to the date field. All of this happens only when the message can be
    ''' read from the message table.
    ''' </summary>
    Private Sub SubNo_Data()
        'メッセージ表示
        ' 対象データなし
        With gobjCommDB
            If .FncGET_MSG(15, 15) = True Then
                MsgBox(.mstrMsg_1)

                If gFrmプリント範囲.txt店舗From.Enabled = True Then
                    gFrmプリント範囲.txt店舗From.Focus()
                Else
                    gFrmプリント範囲.txt日付From.Focus()
                End If

                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            End If

        End With

    End Sub

End Class
