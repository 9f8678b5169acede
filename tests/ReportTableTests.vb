''' <summary>
''' Builds the sales data and list steps that PrintTests and ReportTests reuse, and checks the
''' figures that F5 computes. InsertSales lays sales over the ListTests promotions, OpenList starts
''' the program and searches 2024, and Tick clicks rows. The tests then read gdtbMain_DispPR, with
''' one row per CODE and one DECn column per ticked promotion in row order. EndProgram leaves the
''' list and then the range screen.
''' </summary>
<Collection("program")>
Public Class ReportTableTests

    ''' <summary>Sales of the promotions of ListTests (store, date, receipt, line, customer, kind, class, quantity, amount).</summary>
    Public Shared Sub InsertSales()
        ' Only sales within a promotion's dates count: store 1's sales of 2024/03/05 and 06 fall
        ' in promotion 10, and store 2's of 2024/07/05 and 08 fall in 11; the other three lie
        ' outside both.
        ListTests.InsertPromotions()
        Sql("INSERT INTO urtzm (kaisya, tenpo, sdate, regno, denp, gyo, kyaku, kyakukbn, bunrui, kosu, urkei) VALUES" &
            " (1, 1, 20230601, 1, 1, 1, 101, 1, 1, 1, 1000), (1, 1, 20240305, 1, 2, 1, 101, 1, 1, 2, 3000), (1, 1, 20240305, 1, 2, 2, 101, 1, 1, 1, 500)," &
            " (1, 1, 20240306, 2, 3, 1, 0, 2, 2, 4, 2000), (1, 2, 20240305, 1, 1, 1, 102, 1, 1, 5, 9999), (1, 2, 20240705, 1, 5, 1, 103, 1, 3, 3, 6000)," &
            " (1, 2, 20240708, 1, 6, 1, 102, 1, 3, 1, 1500), (1, 2, 20240720, 1, 7, 1, 101, 1, 3, 9, 9000)")
    End Sub

    ''' <summary>Lists the promotions of 2024 and returns the list.</summary>
    Public Shared Function OpenList() As FrmMT2901_抽出表示
        StartProgram()
        ListTests.RunF12("20240101", "20241231")
        Return WaitForm(Of FrmMT2901_抽出表示)()
    End Function

    ''' <summary>Clicks the tick box of each row, as the user does: the last click is left an open edit.</summary>
    Public Shared Sub Tick(ByVal lst As FrmMT2901_抽出表示, ParamArray ByVal intRows() As Integer)
        UI(lst, Sub()
                    Dim dgv = lst.dgvMT2901
                    For Each r In intRows
                        ' Clicks the centre of each row's FLAG cell by calling DataGridView's
                        ' protected mouse handlers through reflection; a row that is off screen
                        ' gets an empty rectangle, so its click lands at the grid's top-left
                        ' corner.
                        Dim rc = dgv.GetCellDisplayRectangle(dgv.Columns("FLAG").Index, r, False)
                        Dim arg As New MouseEventArgs(MouseButtons.Left, 1, rc.X + rc.Width \ 2, rc.Y + rc.Height \ 2, 0)
                        For Each strOn In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
                            GetType(DataGridView).GetMethod(strOn, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dgv, {arg})
                        Next
                    Next
                End Sub)
    End Sub

    Private Shared Function Column(ByVal intCol As Integer) As Dictionary(Of Integer, Decimal)
        ' Maps each row's CODE to its DEC column intCol; a repeated CODE makes ToDictionary throw.
        Return gdtbMain_DispPR.Rows.Cast(Of DataRow).ToDictionary(Function(r) CInt(r("CODE")), Function(r) CDec(r("DEC" & intCol)))
    End Function

    Public Shared Sub EndProgram(ByVal lst As Form)
        PressKey(lst, 1)
        WaitFor(Function() Not lst.Visible)
        PressKey(gFrmプリント範囲, 1)
        Assert.True(Ended())
    End Sub

    <Fact>
    Public Sub F5ComputesEveryCodeOfTheTickedPromotions()
        InsertSales()
        Dim lst = OpenList()
        Tick(lst, 0, 1)
        PressKey(lst, 5)
        Dim prt = WaitForm(Of mFrmRptPrint)()
        ' column 1: promotion 11 of store 2 (2024/07/01-10), column 2: promotion 10 of store 1 (2024/03/01-10)
        Dim expected1 As New Dictionary(Of Integer, Decimal) From {
            {2, 20240701}, {3, 20240710}, {4, 3}, {5, 3D / 2D * 100}, {8, 3000}, {10, 7500}, {11, 2}, {12, 3750}, {13, 1875}, {14, 2},
            {15, 6000}, {16, 1}, {17, 6000}, {18, 2000}, {19, 3}, {21, 1D / 3D * 100}, {22, 6000D / 7500D * 100}, {23, 3000}, {25, 3}, {26, 2}}
        ' Traced for column 2: store 1's sales from 2024/03/01 to 10 are 3000 + 500 on receipt 2
        ' and 2000 on receipt 3, so code 10 is 5500, 12 is 5500 / 2 and 13 is 5500 over 7 pieces;
        ' customer 101, a target, bought 3500 over 3 pieces.
        Dim expected2 As New Dictionary(Of Integer, Decimal) From {
            {2, 20240301}, {3, 20240310}, {4, 2}, {5, 2D / 1D * 100}, {8, 5000}, {10, 5500}, {11, 2}, {12, 2750}, {13, 5500D / 7D}, {14, 7D / 2D},
            {15, 3500}, {16, 1}, {17, 3500}, {18, 3500D / 3D}, {19, 3}, {21, 1D / 2D * 100}, {22, 3500D / 5500D * 100}, {23, 5000}, {25, 2}, {26, 1}}
        ' Traced for column 1: store 2 sold 6000 to target 103 and 1500 to 102 from July 1 to 10,
        ' so code 10 is 7500, 12 is 7500 / 2, 13 is 7500 / 4 and 18 is 6000 / 3.
        Dim col1 = Column(1), col2 = Column(2)
        For Each kv In expected1
            Assert.True(kv.Value = col1(kv.Key), $"code {kv.Key} column 1: {col1(kv.Key)} <> {kv.Value}")
            Assert.True(expected2(kv.Key) = col2(kv.Key), $"code {kv.Key} column 2: {col2(kv.Key)} <> {expected2(kv.Key)}")
        Next
        ' Only two promotions were ticked, so column 3 stays 0.
        Assert.Equal(0D, Column(3)(10))
        PressKey(prt, 1)
        WaitFor(Function() Not prt.Visible)
        EndProgram(lst)
    End Sub

    <Fact>
    Public Sub NinthTickCancelledQueryAndAllStorePromotion()
        InsertSales()
        ' Eight more promotions of store 3, starting 20240101 + g (2024/01/02 to 01/09), and one
        ' of store 99999 bring the 2024 list to 2 + 8 + 1 = 11 rows.
        Sql("INSERT INTO kikamf SELECT 1, 3, g, '企画' || g, 20240101 + g, 20240120, 0, '' FROM generate_series(1, 8) g;" &
            "INSERT INTO kikatr SELECT 1, 3, g, 101 FROM generate_series(1, 8) g;" &
            "INSERT INTO kikamf VALUES (1, 99999, 20, '全店企画', 20240301, 20240310, 0, ''); INSERT INTO kikatr VALUES (1, 99999, 20, 101)")
        Dim lst = OpenList()
        Dim intRows As Integer = UI(lst, Function() lst.dgvMT2901.RowCount)
        Assert.Equal(11, intRows)
        ' a ninth tick: the message, and nothing is fetched
        Tick(lst, Enumerable.Range(0, 9).ToArray())
        PressKey(lst, 5)
        Assert.Contains("８ 企画選択されています", WaitMessage())
        Assert.Equal(0, UI(lst, Function() gdtbMain_Disp.Rows.Count))
        UI(lst, Sub()
                    For r As Integer = 0 To intRows - 1
                        lst.dgvMT2901.Rows(r).Cells("FLAG").Value = False
                    Next
                End Sub)
        ' the all-store promotion (row 2: 2024/03/01, store 99999) with the sales query held up and cancelled
        Dim intRow As Integer = UI(lst, Function() lst.dgvMT2901.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("TENPO").Value = 99999).Index)
        Tick(lst, intRow)
        ' A second connection holds an exclusive lock on sname, which keeps the program's query
        ' waiting, so Frm集計明細 can be closed mid-query; the rollback then frees the table.
        Using cnn As New NpgsqlConnection("Host=localhost;Port=5432;Database=mt2901;Username=mt2901;Password=mt2901")
            cnn.Open()
            Dim trn = cnn.BeginTransaction()
            Using cmd As New NpgsqlCommand("LOCK TABLE sname IN ACCESS EXCLUSIVE MODE", cnn, trn)
                cmd.ExecuteNonQuery()
            End Using
            PressKey(lst, 5)
            Dim frmQuery = WaitForm(Of Frm集計明細)()
            UI(frmQuery, Sub() frmQuery.Close())
            WaitFor(Function() Not frmQuery.Visible)
            trn.Rollback()
        End Using
        Assert.True(gfrm集計明細.gblnCancel)
        ' Gives a report form that the cancelled run might still open time to appear.
        Threading.Thread.Sleep(500)
        Assert.False(Application.OpenForms.OfType(Of mFrmRptPrint).Any(Function(f) f.Visible))
        Assert.Equal(0D, Column(1)(10))
        ' run again: every store's sales of 2024/03/01-10 count
        PressKey(lst, 5)
        Dim prt = WaitForm(Of mFrmRptPrint)()
        ' With store 99999, sales from every store count: store 1's 3000 + 500 + 2000 and store
        ' 2's 9999 of 2024/03/05.
        Assert.Equal(3000D + 500D + 2000D + 9999D, Column(1)(10))
        PressKey(prt, 1)
        WaitFor(Function() Not prt.Visible)
        EndProgram(lst)
    End Sub

End Class
