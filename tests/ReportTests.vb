Imports DataDynamics.ActiveReports

<Collection("program")>
Public Class ReportTests

    ''' <summary>Ticks promotions 11 and 10, presses F5 and returns the preview's document.</summary>
    Private Shared Function Preview(ByRef lst As FrmMT2901_抽出表示, Optional ByVal intTotalPage As Integer = 0) As Document
        ReportTableTests.InsertSales()
        lst = ReportTableTests.OpenList()
        ' Set before F5, so the report built by that press uses this total-page option; the
        ' default argument is 0.
        gintIniTotalPage = intTotalPage
        ReportTableTests.Tick(lst, 0, 1)
        PressKey(lst, 5)
        Dim prt = WaitForm(Of mFrmRptPrint)()
        ' The preview's Document is waited for; the test keeps reading it after F1 has closed the
        ' preview.
        WaitFor(Function() prt.Document IsNot Nothing)
        Dim doc = prt.Document
        PressKey(prt, 1)
        WaitFor(Function() Not prt.Visible)
        Return doc
    End Function

    ''' <summary>The texts of a page row by row, each row's texts left to right joined by "|".</summary>
    Private Shared Function Lines(ByVal pag As Page) As List(Of String)
        ' Text items are grouped by their top in inches, rounded to 2 places, and the rows are
        ' taken top to bottom, with each row's trimmed texts left to right; a row then reads
        ' "10)全体の売上|7,500|5,500", code 10 for promotions 11 and 10.
        Return pag.Items.Where(Function(i) i.Kind = 0 AndAlso i.Text <> "").GroupBy(Function(i) Math.Round(i.Rect.Top, 2)).OrderBy(Function(g) g.Key).
            Select(Function(g) String.Join("|", g.OrderBy(Function(i) i.Rect.Left).Select(Function(i) i.Text.Trim))).ToList()
    End Function

    <Fact>
    Public Sub F5ShowsTheReportOfTheTickedPromotions()
        Dim lst As FrmMT2901_抽出表示 = Nothing
        Dim doc = Preview(lst)
        Assert.Single(doc.Pages)
        Dim txt = Lines(doc.Pages(0))
        Assert.Contains("企画名|夏の企画|春の企画", txt)
        Assert.Contains("企画店舗|駅前店|本店", txt)
        Assert.Contains("2)実施日(開始)|2024/07/01|2024/03/01", txt)
        Assert.Contains("5)発送率(4÷26)|150.00%|200.00%", txt)
        Assert.Contains("12)全体の客単価|3,750.00|2,750.00", txt)
        Assert.Contains("10)全体の売上|7,500|5,500", txt)
        ' one detail line for each of codes 1 to 26, none for 27 to 30; shading alternates from white
        Dim fills = doc.Pages(0).Items.Where(Function(i) i.Kind = 2).ToList()
        Assert.Equal(26, fills.Count)
        Assert.True(fills.Select(Function(f, n) f.Color = If(n Mod 2 = 0, Color.White, Color.WhiteSmoke)).All(Function(b) b))
        ' The lone "/" item appears only without the total-page option, as the next test checks.
        Assert.Contains(doc.Pages(0).Items, Function(i) i.Text = "/")
        ReportTableTests.EndProgram(lst)
    End Sub

    <Fact>
    Public Sub TotalPageOptionHidesThePageNumberAndShowsTheTotal()
        Dim lst As FrmMT2901_抽出表示 = Nothing
        Dim doc = Preview(lst, 1)
        Dim items = doc.Pages(0).Items
        Assert.DoesNotContain(items, Function(i) i.Text = "/")
        Dim lbl = items.Single(Function(i) i.Text = "頁:")
        ' The label's left edge is expected at 9.66 + 0.4 = 10.06 inches, to 3 decimals, and the
        ' total at 10.15 + 0.4 = 10.55 inches on the same top.
        Assert.Equal(9.66F + 0.4F, lbl.Rect.Left, 3)
        Dim tot = items.Single(Function(i) i.Kind = 0 AndAlso Math.Abs(i.Rect.Left - (10.15F + 0.4F)) < 0.01 AndAlso Math.Abs(i.Rect.Top - lbl.Rect.Top) < 0.01)
        Assert.Equal("1", tot.Text.Trim)
        ReportTableTests.EndProgram(lst)
    End Sub

End Class
