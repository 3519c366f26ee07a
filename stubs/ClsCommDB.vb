'*************************************************************************************************
'*  Stand-in for the maker's common module (gobjCommDB): the initial settings file, the database
'*  connection (SQLite here, in place of the Oracle server), messages, the save dialog and the CSV
'*  writer. Only the members that MT2802 calls.
'*************************************************************************************************
Imports System.Xml.Serialization

Public Class ClsCommDB

    ''' <summary>
    ''' The initial settings, read from and written back to INI\初期設定.xml under mstrPATH.
    ''' </summary>
    Public Structure Xml初期設定Data
        Public Xml会社 As Integer
        Public Xml店舗 As Integer
        Public Xml名称 As String
        Public Xml端末 As Integer
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As Integer
        ''' <summary>The database file, relative to mstrPATH (the Oracle connection in the real module).</summary>
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As Integer
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As Integer
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As Integer
        Public Xml担当Level As String
        Public XmlメンテMode As Integer
        Public Xml実行チェック As Boolean
        Public XmlSuperPassWord As Integer
        Public XmlPrintNo As Integer
        Public Xml検索 As Integer
        Public Xml処理店舗 As Integer
        Public Xmlプリンター As String
        Public Xml週開始曜日 As Integer
        Public Xml下代表示 As Integer
        Public XmlTotalPage As Integer
    End Structure

    Public mstrPATH As String
    Public Xml初期設定 As Xml初期設定Data
    Public mcnnMate As New SqliteConnection

    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    Public mstrMsg_1 As String
    Public mintPrintSEQ_999 As Integer

    Public mstrCSV_Write_Title As String
    Public mstrCSV_Write_Path As String
    Public mstrCSV_Write_Name As String
    Public mstrCSV_Write_Filter As String
    Public mstrCSV_Write_Filter_Chk As String
    Public mstrCSV_Write_File_Name As String
    Public mintCSV_Write_Status As Integer

    Private mserializer As New XmlSerializer(GetType(Xml初期設定Data))

    Private Function fnc初期設定_File() As String
        Return Path.Combine(mstrPATH, "INI", "初期設定.xml")
    End Function

    '************************************************************************************************
    '*  初期設定を読み込む。ファイルがない・読めない場合は False
    '************************************************************************************************
    Public Function pfc共通開始() As Boolean
        Try
            Using objStream As New FileStream(fnc初期設定_File(), FileMode.Open, FileAccess.Read)
                Xml初期設定 = CType(mserializer.Deserialize(objStream), Xml初期設定Data)
            End Using
        Catch ex As Exception
            Return False
        End Try

        mintPrintSEQ_999 = Xml初期設定.XmlPrintNo
        Return True
    End Function

    '************************************************************************************************
    '*  初期設定を書き戻す
    '************************************************************************************************
    Public Sub psb共通終了()
        Using objStream As New FileStream(fnc初期設定_File(), FileMode.Create)
            mserializer.Serialize(objStream, Xml初期設定)
        End Using
    End Sub

    '************************************************************************************************
    '*  Xmlオラクル のデータベースを開く。新しいファイルには schema.sql と sampledata.sql を流す
    '************************************************************************************************
    Public Function pfcDBOpen() As Boolean
        Dim strDB As String = Path.Combine(mstrPATH, Xml初期設定.Xmlオラクル)
        Dim blnNew As Boolean = Not File.Exists(strDB)

        Try
            mcnnMate = New SqliteConnection("Data Source=" & strDB)
            mcnnMate.Open()

            If blnNew Then
                For Each strFile As String In {"schema.sql", "sampledata.sql"}
                    Using cmd As New SqliteCommand(File.ReadAllText(Path.Combine(mstrPATH, strFile)), mcnnMate)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            End If
        Catch ex As Exception
            mcnnMate.Close()
            If blnNew Then File.Delete(strDB)
            Return False
        End Try

        Return True
    End Function

    Public Sub pfcGetSysdate()
        Dim objRow() As Object = fncRow_Get(mcnnMate, "SELECT strftime('%Y%m%d', 'now', 'localtime'), strftime('%H%M%S', 'now', 'localtime')")

        mintSYSDATE = CInt(objRow(0))
        mintSYSDATE_Time = CInt(objRow(1))
    End Sub

    '************************************************************************************************
    '*  メッセージ取得: intFrom から intTo の最初のメッセージを mstrMsg_1 へ
    '************************************************************************************************
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        Dim objRow() As Object = fncRow_Get(mcnnMate, "SELECT MSG FROM MSG WHERE CD BETWEEN @p0 AND @p1 ORDER BY CD", intFrom, intTo)

        If objRow Is Nothing Then
            Return False
        End If

        mstrMsg_1 = CStr(objRow(0))
        Return True
    End Function

    '************************************************************************************************
    '*  書出しファイルの選択
    '*  mintCSV_Write_Status  0:選択  1:取消  2:拡張子違い  9:エラー
    '************************************************************************************************
    Public Sub pfcCSV_Write_Main()
        Try
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter

                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 1
                ElseIf Not dlg.FileName.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
                    mintCSV_Write_Status = 2
                Else
                    mstrCSV_Write_File_Name = dlg.FileName
                    mstrCSV_Write_Path = Path.GetDirectoryName(dlg.FileName)
                    mintCSV_Write_Status = 0
                End If
            End Using
        Catch ex As Exception
            mintCSV_Write_Status = 9
        End Try
    End Sub

    '************************************************************************************************
    '*  ＣＳＶ１行書込み (Shift_JIS)。blnAppend が False ならファイルを作り直す
    '************************************************************************************************
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strLine As String) As Boolean
        Try
            Using objWriter As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, System.Text.Encoding.GetEncoding("Shift_JIS"))
                objWriter.Write(strLine & vbCrLf)
            End Using
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    '************************************************************************************************
    '*  SQL 実行 (値はパラメーター @p0, @p1 ... で渡す)
    '************************************************************************************************
    Public Shared Function fncTable_Get(ByVal cnn As SqliteConnection, ByVal strSQL As String, ByVal ParamArray objValue() As Object) As DataTable
        Dim dtb As New DataTable

        Using cmd As New SqliteCommand(strSQL, cnn)
            For intI As Integer = 0 To UBound(objValue)
                cmd.Parameters.AddWithValue("@p" & intI, objValue(intI))
            Next
            Using adp As New SqliteDataAdapter(cmd)
                adp.Fill(dtb)
            End Using
        End Using

        Return dtb
    End Function

    ''' <summary>
    ''' The values of the first row, or Nothing when there is none.
    ''' </summary>
    Public Shared Function fncRow_Get(ByVal cnn As SqliteConnection, ByVal strSQL As String, ByVal ParamArray objValue() As Object) As Object()
        Dim dtb As DataTable = fncTable_Get(cnn, strSQL, objValue)

        If dtb.Rows.Count = 0 Then
            Return Nothing
        End If

        Return dtb.Rows(0).ItemArray
    End Function

End Class
