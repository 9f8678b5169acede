''' <summary>
''' Drives the range screen's F12 search over test promotions and checks the list it opens. The
''' tests share the global range form and the database, which ClearData and Sql reset and fill, and
''' the list is hidden and shown again rather than recreated, so one form instance serves every
''' search. The xUnit collection keeps these tests from running in parallel with the others in
''' "program".
''' </summary>
<Collection("program")>
Public Class ListTests

    ''' <summary>Two stores; promotions 10 and 11 in range with targets, 12 without, 13 out of range.</summary>
    Public Shared Sub InsertPromotions()
        ' Store 1 holds promotions 10 and 12 and store 2 holds 11 and 13; promotion 10's target
        ' 999 has no kmf row, and the list test expects 10 to count 2 and 11 to count 3.
        ClearData()
        Sql("INSERT INTO tenpo VALUES (1, 1, '本店'), (1, 2, '駅前店');" &
            "INSERT INTO kmf (kaisya, cd, nm, nyukai, taikai) VALUES (1, 101, 'A', 20200101, 0), (1, 102, 'B', 20200101, 0), (1, 103, 'C', 20240501, 0), (1, 104, 'D', 20200101, 20240201);" &
            "INSERT INTO kikamf VALUES (1, 1, 10, '春の企画', 20240301, 20240310, 5000, 'memo'), (1, 2, 11, '夏の企画', 20240701, 20240710, 3000, '')," &
            " (1, 1, 12, '対象なし', 20240801, 20240810, 0, ''), (1, 2, 13, '範囲外', 20250101, 20250110, 0, '');" &
            "INSERT INTO kikatr VALUES (1, 1, 10, 101), (1, 1, 10, 102), (1, 1, 10, 999), (1, 2, 11, 101), (1, 2, 11, 103), (1, 2, 11, 104), (1, 2, 13, 101)")
    End Sub

    ''' <summary>Enters the date range on the range screen and presses F12.</summary>
    Public Shared Sub RunF12(ByVal strFrom As String, ByVal strTo As String)
        Dim frm = gFrmプリント範囲
        UI(frm, Sub()
                    frm.txt日付From.Text = strFrom
                    frm.txt日付To.Text = strTo
                End Sub)
        PressKey(frm, 12)
    End Sub

    <Fact>
    Public Sub F12ListsThePromotionsInRangeWithTargetsNewestFirst()
        InsertPromotions()
        StartProgram()
        ' The two dates are typed in different forms, yet the list shows the start as 2024/01/01;
        ' 11 (July) comes before 10 (March), while 12, with no targets, and 13, in 2025, are left
        ' out.
        RunF12("20240101", "2024/12/31")
        Dim lst = WaitForm(Of FrmMT2901_抽出表示)()
        ' This is a function, so the grid is read again after the second search.
        Dim rows = Function() UI(lst, Function() lst.dgvMT2901.Rows.Cast(Of DataGridViewRow).Select(
                      Function(r) $"{r.Cells("TENPO").Value} {r.Cells("TENPONM").Value} {r.Cells("CD").Value} {r.Cells("COUNT").Value}").ToArray())
        Assert.Equal({"2 駅前店 11 3", "1 本店 10 2"}, rows())
        Assert.Equal("2024/01/01", UI(lst, Function() lst.lblDATE_S.Text))
        ' F1 戻る, then F12 again on another range
        PressKey(lst, 1)
        WaitFor(Function() Not lst.Visible)
        RunF12("20240601", "20241231")
        WaitFor(Function() lst.Visible)
        Assert.Equal({"2 駅前店 11 3"}, rows())
        ReportTableTests.EndProgram(lst)
    End Sub

    <Fact>
    Public Sub F12OnABadRangeShowsMessage17F3ClearsItAndAnEmptyResultShowsMessage15()
        InsertPromotions()
        StartProgram()
        Dim frm = gFrmプリント範囲
        ' A From date later than the To date gives message 17.
        RunF12("20241231", "20240101")
        WaitFor(Function() UI(frm, Function() frm.Controls.Find("lblMsg", True)(0).Text) = Msg(17))
        Assert.True(frm.mblnERR_On)
        ' F3 中止 takes the entry back to the initial values, without the error
        PressKey(frm, 3)
        WaitFor(Function() UI(frm, Function() frm.txt日付From.Text) = "0000/00/00")
        Assert.False(frm.mblnERR_On)
        RunF12("20300101", "20301231")
        Assert.Equal(Msg(15), WaitMessage())
        Assert.False(Application.OpenForms.OfType(Of FrmMT2901_抽出表示).Any(Function(f) f.Visible))
        PressKey(frm, 1)
        Assert.True(Ended())
    End Sub

End Class
