Imports DataDynamics.ActiveReports

''' <summary>
''' Runs RptMT2802_Out on the filled gdtbMain and, by gintPrintType, shows it in the viewer until
''' the user closes this form (1), prints it on gstrPrinterNm or the default printer (2), or saves
''' it as PDF to the file chosen in the save dialog (3), and then closes.
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

    Private mViewer As New Viewer With {.Dock = DockStyle.Fill}

    Public Sub New()
        MyBase.New()

        Me.Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
        Me.ClientSize = New Size(1160, 760)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Controls.Add(mViewer)
    End Sub

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim rpt As New RptMT2802_Out

        rpt.Run()

        Select Case gintPrintType
            Case 1
                mViewer.Document = rpt.Document
            Case 2
                rpt.Document.Print(gstrPrinterNm)
                ' Ends the modal loop; Close() is dropped on Mono while the window below is still active.
                Me.DialogResult = DialogResult.OK
            Case 3
                Dim pdf As New Export.Pdf.PdfExport
                pdf.Export(rpt.Document, gobjCommDB.mstrCSV_Write_File_Name)
                Me.DialogResult = DialogResult.OK
        End Select
    End Sub

End Class
