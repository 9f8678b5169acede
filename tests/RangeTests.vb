Imports System.Xml.Linq

<Collection("program")>
Public Class RangeTests

    Private Shared Function Xml(ByVal strFile As String) As XDocument
        Return XDocument.Load(strFile)
    End Function

    ''' <summary>Waits for the operator input box, types strNo and presses OK.</summary>
    Private Shared Sub AnswerOperator(ByVal strNo As String)
        ' The forms open now, except any titled 担当者, are passed to WaitForm; the box it returns
        ' must hold exactly one TextBox and one OK button, or Single throws.
        Dim frm = WaitForm(Of Form)(Application.OpenForms.Cast(Of Form).Where(Function(f) f.Text <> "担当者").ToArray())
        UI(frm, Sub()
                    frm.Controls.OfType(Of TextBox).Single().Text = strNo
                    frm.Controls.OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
                End Sub)
    End Sub

    <Fact>
    Public Sub F13SetsAKnownOperatorThatF1KeepsAndRefusesAnUnknownOne()
        ClearData()
        ' Operator 42 exists for company 1; operator 777 does not.
        Sql("INSERT INTO tanto VALUES (1, 42, '山田')")
        StartProgram()
        Dim frm = gFrmプリント範囲
        PressKey(frm, 13)
        AnswerOperator("42")
        ' A known number is shown in lblHP8 padded to five digits.
        WaitFor(Function() UI(frm, Function() frm.CntHP.Controls("lblHP8").Text) = "00042")
        PressKey(frm, 13)
        AnswerOperator("777")
        ' An unknown number gives a message that names it and leaves the shown operator unchanged.
        Assert.Contains("777", WaitMessage())
        Assert.Equal("00042", UI(frm, Function() frm.CntHP.Controls("lblHP8").Text))
        PressKey(frm, 1)
        Assert.True(Ended())
        ' Ending the program writes the operator into the ini file's Xml担当者 element, and the next
        ' start reads it back; ending again keeps the same value.
        Assert.Equal("00042", Xml(IniFile).Root.Element("Xml担当者").Value)
        StartProgram()
        Assert.Equal("00042", UI(gFrmプリント範囲, Function() gFrmプリント範囲.CntHP.Controls("lblHP8").Text))
        PressKey(gFrmプリント範囲, 1)
        Assert.True(Ended())
        Assert.Equal("00042", Xml(IniFile).Root.Element("Xml担当者").Value)
    End Sub

    <Fact>
    Public Sub F17SavesThePrinterIntoTheLayoutKeepingTheRest()
        StartProgram()
        Dim before = Xml(LayoutFile)
        PressKey(gFrmプリント範囲, 17)
        Dim dlg = WaitForm(Of FrmMT2901_設定)()
        UI(dlg, Sub()
                    Dim cbo = dlg.Controls.OfType(Of ComboBox).Single()
                    ' Picks the printer PDF in the settings dialog's only combo box and saves it.
                    cbo.SelectedIndex = cbo.Items.IndexOf("PDF")
                    dlg.Controls.OfType(Of Button).Single(Function(b) b.Text = "保存").PerformClick()
                End Sub)
        WaitFor(Function() Not dlg.Visible)
        Assert.Equal("PDF", gstrPrinterNm)
        Dim after = Xml(LayoutFile)
        Assert.Equal("PDF", after.Root.Element("Xmlプリンター").Value)
        ' Every element except Xmlプリンター must keep its old value, so saving rewrites only the
        ' printer.
        For Each el In before.Root.Elements().Where(Function(e) e.Name.LocalName <> "Xmlプリンター")
            Assert.Equal(el.Value, after.Root.Element(el.Name).Value)
        Next
        PressKey(gFrmプリント範囲, 1)
        Assert.True(Ended())
        StartProgram()
        Assert.Equal("PDF", UI(gFrmプリント範囲, Function() gFrmプリント範囲.CntHP.Controls("lblHP11").Text))
        PressKey(gFrmプリント範囲, 1)
        Assert.True(Ended())
        ' The layout file is deleted, so later tests do not start with the changed printer.
        IO.File.Delete(LayoutFile)
    End Sub

    <Fact>
    Public Sub ALayoutWith部門AndARadioGroupShowsThemAndRaisesTheirEvents()
        ClearData()
        ' Two departments, 10 衣料 and 20 食品, are placed under sname main 5; the FrmMs_Get list
        ' below is expected to show exactly these two rows.
        Sql("DELETE FROM sname WHERE kaisya = 1 AND main = 5; INSERT INTO sname (kaisya, main, sub, nm) VALUES (1, 5, 10, '衣料'), (1, 5, 20, '食品')")
        ' When there is no layout file, one start and end of the program is expected to write it.
        If Not IO.File.Exists(LayoutFile) Then
            StartProgram()
            PressKey(gFrmプリント範囲, 1)
            Assert.True(Ended())
        End If
        Dim doc = Xml(LayoutFile)
        ' Replaces one comma-separated field of an element, counting from 0; for example, field 2
        ' of Xml部門 becomes 0001.
        Dim edit = Sub(strName As String, intField As Integer, strValue As String)
                       Dim f = doc.Root.Element(strName).Value.Split(","c)
                       f(intField) = strValue
                       doc.Root.Element(strName).Value = String.Join(",", f)
                   End Sub
        edit("Xml部門", 2, "0001")
        edit("Xml部門", 5, "0265")
        edit("Xmlラジオ1", 1, "1")
        ' The file is written back as Shift_JIS; XDocument.Save on a writer takes the encoding in
        ' its declaration from that writer.
        Using sw As New IO.StreamWriter(LayoutFile, False, Text.Encoding.GetEncoding("Shift_JIS"))
            doc.Save(sw)
        End Using
        Dim events As New List(Of Integer)
        StartProgram()
        Dim frm = gFrmプリント範囲
        ' The handlers are added after the form has started, so only the click below is recorded,
        ' giving the single event 1.
        AddHandler frm.Frmプリント範囲_Rbn1Chg, Sub(e) events.Add(e)
        AddHandler frm.Frmプリント範囲_Got, Sub(e) events.Add(e)
        Dim gbx = UI(frm, Function() frm.Controls.OfType(Of GroupBox).Single())
        UI(frm, Sub()
                    Assert.True(frm.txt部門From.Visible, "from") : Assert.True(frm.Controls("txtTo6").Visible, "to")
                    Assert.Equal("選択タイプ", gbx.Text.Trim)
                    Dim rbns = gbx.Controls.OfType(Of RadioButton).ToList()
                    Assert.Equal({"顧客選択", "商品選択", "選択なし"}, rbns.Select(Function(r) r.Text).ToArray())
                    Assert.True(rbns(2).Checked, "option 3")
                    rbns(0).Checked = True
                End Sub)
        Assert.Equal({1}, events.ToArray())
        Assert.True(gudtラジオボックス項目Data(1).mblnchkNm1_Chk, "chk1")
        ' entering 部門 raises Got 102, which opens the free selection of departments once
        Post(frm, Sub() frm.txt部門From.Focus())
        Dim lst = WaitForm(Of FrmMs_Get)()
        UI(lst, Sub()
                    Dim dgv = lst.Controls.OfType(Of DataGridView).Single()
                    Assert.Equal(2, dgv.RowCount)
                    ' Row 1 is sub 20, so both From and To are expected to read 20.
                    dgv.CurrentCell = dgv.Rows(1).Cells(0)
                    lst.Controls.OfType(Of Button).Single().PerformClick()
                End Sub)
        WaitFor(Function() UI(frm, Function() frm.txt部門From.Text) = "20")
        Assert.Equal("20", UI(frm, Function() frm.Controls("txtTo6").Text))
        Assert.Contains(102, events)
        PressKey(frm, 1)
        Assert.True(Ended())
        IO.File.Delete(LayoutFile)
    End Sub

End Class
