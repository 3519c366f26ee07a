Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' MT2802's report settings: the printer of the report. OK writes the chosen printer as Xmlプリンター
''' into the screen definition, keeping its other entries, and sets gstrPrinterNm; with none chosen
''' the default printer is used. Cancel changes nothing.
''' </summary>
Public Class FrmMT2802_設定
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled with the installed printer names in New; its selection is what OK saves.
    ''' </summary>
    Private lstプリンター As New ListBox With {.Dock = DockStyle.Fill}
    Private WithEvents btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .AutoSize = True}
    Private WithEvents btnCancel As New Button With {.Text = "キャンセル", .Dock = DockStyle.Bottom, .AutoSize = True}

    Public Sub New()
        MyBase.New()

        Me.Text = gstrPGMID & " 設定 (プリンター)"
        Me.ClientSize = New Size(400, 300)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange({lstプリンター, btnOK, btnCancel})

        For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            lstプリンター.Items.Add(strPrinter)
        Next
        ' A name that is not in the list, such as "" for the default printer, leaves no item
        ' selected, so pressing OK without choosing saves "" again.
        lstプリンター.SelectedItem = gstrPrinterNm
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim serializer As New XmlSerializer(GetType(mFrmMT2802.XmlData))
        Dim udtXml As mFrmMT2802.XmlData

        ' Deserialize throws if the file is missing or does not match XmlData, and nothing here
        ' catches it, so the file is then left as it was and gstrPrinterNm is not changed.
        Using objStreamReader As New StreamReader(strFile, Shift_JIS)
            udtXml = CType(serializer.Deserialize(objStreamReader), mFrmMT2802.XmlData)
        End Using

        ' With no selection this stores "", which Document.Print takes as the default printer.
        udtXml.Xmlプリンター = If(lstプリンター.SelectedItem, "")

        ' False overwrites the file rather than appending, and reading and writing both with
        ' Shift_JIS keeps the file in the encoding it was read in.
        Using objStreamWriter As New StreamWriter(strFile, False, Shift_JIS)
            serializer.Serialize(objStreamWriter, udtXml)
        End Using

        ' Set only after the file has been written, so a failed write leaves the global as it was.
        gstrPrinterNm = udtXml.Xmlプリンター
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
