Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' 設定 (F17): the printer of the layout file. Saving writes Xmlプリンター into the layout file
''' (Shift_JIS, the other fields as they were) and sets gstrPrinterNm; closing without saving changes
''' nothing.
''' </summary>
Public Class FrmMT2901_設定
    Inherits Form

    Friend cboPrinter As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents btnSave As New Button With {.Text = "保存"}
    Friend WithEvents btnClose As New Button With {.Text = "閉じる"}
    ''' <summary>
    ''' Used for both reading and writing, so the layout file keeps the same encoding after a save.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' XmlSerializer skips elements that XmlData does not map when reading and never writes them,
    ''' so a save keeps only the mapped fields.
    ''' </summary>
    Private serializer As New XmlSerializer(GetType(mFrmMT2901.XmlData))

    Public Sub New()
        Text = gstrPGMID & " 設定"
        ClientSize = New Size(420, 130)
        StartPosition = FormStartPosition.CenterScreen
        FormBorderStyle = FormBorderStyle.FixedDialog
        Controls.Add(New Label With {.Text = "プリンター:", .Location = New Point(12, 24), .AutoSize = True})
        cboPrinter.SetBounds(100, 20, 300, 24)
        btnSave.SetBounds(200, 80, 95, 30)
        btnClose.SetBounds(305, 80, 95, 30)
        Controls.AddRange({cboPrinter, btnSave, btnClose})
        ' Entry 0 is "(なし)". A blank saved printer, or one no longer installed, gets IndexOf -1,
        ' which Math.Max turns into 0.
        cboPrinter.Items.Add("(なし)")
        For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            cboPrinter.Items.Add(strPrinter)
        Next
        ' The file is read while the form is built, so a missing or unreadable layout file throws
        ' from New.
        Dim intIndex As Integer = cboPrinter.Items.IndexOf(fncRead().Xmlプリンター)
        cboPrinter.SelectedIndex = Math.Max(intIndex, 0)
    End Sub

    Private ReadOnly Property mstrFile As String
        Get
            Return gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        End Get
    End Property

    Private Function fncRead() As mFrmMT2901.XmlData
        Using sr As New StreamReader(mstrFile, Shift_JIS)
            Return serializer.Deserialize(sr)
        End Using
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' The file is read again here rather than reusing the constructor's copy, so changes made
        ' to other fields since the form opened are kept.
        Dim xmlData As mFrmMT2901.XmlData = fncRead()
        ' Index 0 ("(なし)") or -1 (nothing selected) both store "".
        xmlData.Xmlプリンター = If(cboPrinter.SelectedIndex <= 0, "", cboPrinter.Text)
        Using sw As New StreamWriter(mstrFile, False, Shift_JIS)
            serializer.Serialize(sw, xmlData)
        End Using
        ' Set only after the write succeeds; if writing throws, gstrPrinterNm is unchanged and the
        ' form stays open.
        gstrPrinterNm = xmlData.Xmlプリンター
        Close()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
