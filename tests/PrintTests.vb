Imports System.Reflection

<Collection("program")>
Public Class PrintTests

    ''' <summary>
    ''' The F6 test treats a new file in this folder as the sign that the print job came out.
    ''' </summary>
    Private Shared ReadOnly PdfDir As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")

    ''' <summary>Waits for the file dialog, then types strFile and saves, or (Nothing) cancels.</summary>
    Private Shared Sub AnswerFileDialog(ByVal strFile As String)
        Dim frm As Form = Nothing
        WaitFor(Function()
                    ' The save dialog is found by the name of its form type; frm is set inside the
                    ' lambda, so it holds the found form once WaitFor returns.
                    frm = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "DialogForm")
                    Return frm IsNot Nothing
                End Function)
        ' The name box and buttons are non-public fields reached by reflection: first the dialog
        ' behind the form, through its owner field, then fields declared on the dialog's base
        ' type. If any of these names is missing, GetField gives Nothing and the helper throws.
        Dim dlg = frm.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)
        Dim fld = Function(n As String) dlg.GetType().BaseType.GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
        UI(frm, Sub()
                    If strFile Is Nothing Then
                        CType(fld("cancelButton"), Button).PerformClick()
                    Else
                        CType(fld("fileNameComboBox"), ComboBox).Text = strFile
                        CType(fld("openSaveButton"), Button).PerformClick()
                    End If
                End Sub)
    End Sub

    Private Shared Function MessageLine(ByVal frm As Form) As String
        Return UI(frm, Function() frm.Controls.Find("lblMsg", True)(0).Text)
    End Function

    <Fact>
    Public Sub F6PrintsTheTickedPromotionsOnThePrinter()
        ReportTableTests.InsertSales()
        IO.Directory.CreateDirectory(PdfDir)
        Dim intBefore = IO.Directory.GetFiles(PdfDir).Length
        Dim lst = ReportTableTests.OpenList()
        ReportTableTests.Tick(lst, 0, 1)
        PressKey(lst, 6)
        ' The test waits for message 25 on the list and then for a new file in PdfDir, allowing up
        ' to 60000 for each.
        WaitFor(Function() MessageLine(lst) = Msg(25), 60000)
        WaitFor(Function() IO.Directory.GetFiles(PdfDir).Length > intBefore, 60000)
        ' Code 10 of column 1 is promotion 11's sales in store 2 from 2024/07/01 to 10: 6000 +
        ' 1500 = 7500.
        Assert.Equal(7500D, gdtbMain_DispPR.Rows.Find(10)("DEC1"))
        ReportTableTests.EndProgram(lst)
    End Sub

    <Fact>
    Public Sub F7WritesTheReportAsPdfToTheChosenFile()
        ReportTableTests.InsertSales()
        ' The name is unique and ends in upper-case .PDF, and the test expects the program to
        ' accept that ending and write the file.
        Dim strFile = IO.Path.Combine(IO.Path.GetTempPath(), "mt2901_" & Guid.NewGuid().ToString("N") & ".PDF")
        Dim lst = ReportTableTests.OpenList()
        ReportTableTests.Tick(lst, 0, 1)
        PressKey(lst, 7)
        AnswerFileDialog(strFile)
        WaitFor(Function() IO.File.Exists(strFile) AndAlso New IO.FileInfo(strFile).Length > 0 AndAlso
                    Not Application.OpenForms.OfType(Of mFrmRptPrint).Any(Function(f) f.Visible))
        Dim pdf = PdfSharp.Pdf.IO.PdfReader.Open(strFile, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
        Assert.Equal(1, pdf.PageCount)
        ' The page is wider than it is high, so it is landscape.
        Assert.True(pdf.Pages(0).Width.Point > pdf.Pages(0).Height.Point)
        IO.File.Delete(strFile)
        ReportTableTests.EndProgram(lst)
    End Sub

    <Fact>
    Public Sub F7CancelledOrWrongEndingWritesNothing()
        ReportTableTests.InsertSales()
        ' A .txt ending is refused with message 22, and no file is written.
        Dim strFile = IO.Path.Combine(IO.Path.GetTempPath(), "mt2901_" & Guid.NewGuid().ToString("N") & ".txt")
        Dim lst = ReportTableTests.OpenList()
        ReportTableTests.Tick(lst, 0)
        PressKey(lst, 7)
        AnswerFileDialog(Nothing)
        WaitFor(Function() MessageLine(lst) = Msg(21))
        PressKey(lst, 7)
        AnswerFileDialog(strFile)
        WaitFor(Function() MessageLine(lst) = Msg(22))
        Assert.False(IO.File.Exists(strFile))
        Assert.False(Application.OpenForms.OfType(Of mFrmRptPrint).Any(Function(f) f.Visible))
        ReportTableTests.EndProgram(lst)
    End Sub

End Class
