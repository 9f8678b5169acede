''' <summary>
''' 帳票出力: runs RptMT2901_Out with its progress on this form's key panel, then by gintPrintType
''' 1 shows the pages (F1 戻る closes), 2 prints them on gstrPrinterNm (blank: the default printer),
''' 3 writes them as PDF to gobjCommDB.mstrCSV_Write_File_Name. Each run takes the next print SEQ.
''' </summary>
Public Class mFrmRptPrint
    Inherits Form

    Friend WithEvents CntFP As New cntFkeyPanel.cntFkeyPanel
    Friend Viewer As New DataDynamics.ActiveReports.Viewer
    Public Document As DataDynamics.ActiveReports.Document

    Public Sub New()
        Text = "顧客企画実績表"
        ClientSize = New Size(1013, 708)
        StartPosition = FormStartPosition.CenterScreen
        KeyPreview = True
        Viewer.SetBounds(0, 0, 1013, 604)
        CntFP.Location = New Point(0, 608)
        Controls.Add(Viewer)
        Controls.Add(CntFP)
    End Sub

    Private Sub mFrmRptPrint_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CntFP.mcntFPintF_FUNC(1) = True
        CntFP.mcntFPstrL_NAME(1) = "F1"
        CntFP.mcntFPstrB_NAME(1) = "戻る"
        CntFP.mcntFPcolBColor(1) = Color.LightCoral
        CntFP.cntsubFP_Disp(1)
        Refresh()

        gobjCommDB.mintPrintSEQ_999 = gobjCommDB.mintPrintSEQ_999 Mod 999 + 1
        gcntFP = CntFP
        Using rpt As New RptMT2901_Out
            rpt.Run()
            Document = rpt.Document
        End Using
        Select Case gintPrintType
            Case 1
                Viewer.Document = Document
            Case 2
                Document.Print(gstrPrinterNm)
                Close()
            Case 3
                DataDynamics.ActiveReports.Export.PdfExport.Export(Document, gobjCommDB.mstrCSV_Write_File_Name)
                Close()
        End Select
    End Sub

    Private Sub mFrmRptPrint_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 Then CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)
    End Sub

    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        If e = 1 Then Close()
    End Sub

End Class
