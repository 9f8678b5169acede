''' <summary>
''' 集計明細: sums the sales table (urtzm) by the parameters set after subPara_new, while the form
''' shows; it closes itself when done. F3 or closing it cancels the query. gblnCancel stays True on a
''' cancel or a failed query; the result is in gudtOutTable_1 (URIALL_KOSU, URIALL_URKEI, KYAKU_KSUU).
''' </summary>
Public Class Frm集計明細
    Inherits Form

    Public Structure udtPara基本
        Public intGroup As Integer, blnWhereFlag As Boolean, lngFrom As Long, lngTo As Long
    End Structure
    Public Structure udtPara項目
        Public blnGetFlag As Boolean
    End Structure
    Public Structure udtParaヒント
        Public strHinto As String
    End Structure

    Public gcnnMate As NpgsqlConnection
    Public gobjCommDB As clsCommDB
    Public gintDataTableNo As Integer           '結果のデータテーブルNo
    Public gintBaraType As Integer              '1:表示のみ 0:データ取得のみ
    Public gblnFrmDisp As Boolean               '集計中フォームの表示
    Public gintTanaDate As Integer              '棚卸期間日付区分
    Public gblnKIKAKU_KMF As Boolean            '企画対象顧客だけを集計する
    Public gintKIKAKU_TENPO As Integer
    Public gintKIKAKU_CD As Integer
    Public gPara基本(3) As udtPara基本          '1 日付、3 店舗(intGroup 0: 店舗コード)
    Public gPara取得(51) As udtPara項目         '39 区分名称(KUBNNM)、51 理由名称(RIYUNM)
    Public gPara明細(6) As udtPara項目          '1 レジ№、4 客区分、6 分類 で集計する
    Public gParaヒント(4) As udtParaヒント      '4 SELECT の直後に置くヒント
    Public gblnCancel As Boolean
    Public gudtOutTable_1 As New DataTable

    ''' <summary>
    ''' Not Nothing while a query runs. It guards VisibleChanged against starting twice and tells
    ''' FormClosing to hold the close.
    ''' </summary>
    Private mtsk As Threading.Tasks.Task(Of DataTable)       '問合せ中
    ''' <summary>
    ''' Polls the task every 100 ms on the UI thread, so the result and Close happen on that thread.
    ''' </summary>
    Private WithEvents tmrWait As New Timer With {.Interval = 100}
    Private mcmd As NpgsqlCommand
    ''' <summary>
    ''' Set when the form is closed mid-query, so the finished result is discarded.
    ''' </summary>
    Private mblnStop As Boolean
    Private WithEvents btnCancel As New Button

    Public Sub New()
        Text = "集計明細"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(320, 110)
        KeyPreview = True
        ShowInTaskbar = False
        Controls.Add(New Label With {.Text = "売上を集計しています。", .Location = New Point(20, 20), .Size = New Size(280, 24)})
        btnCancel.Text = "F3 中止"
        btnCancel.Location = New Point(110, 60)
        btnCancel.Size = New Size(100, 30)
        Controls.Add(btnCancel)
    End Sub

    ''' <summary>全パラメータを初期値に戻す。</summary>
    Public Sub subPara_new()
        gintDataTableNo = 0 : gintBaraType = 0 : gblnFrmDisp = False : gintTanaDate = 0
        gblnKIKAKU_KMF = False : gintKIKAKU_TENPO = 0 : gintKIKAKU_CD = 0
        ' Array.Clear resets each structure to False, 0 and Nothing, so no flag from a previous
        ' run stays set.
        Array.Clear(gPara基本, 0, gPara基本.Length)
        Array.Clear(gPara取得, 0, gPara取得.Length)
        Array.Clear(gPara明細, 0, gPara明細.Length)
        Array.Clear(gParaヒント, 0, gParaヒント.Length)
        gblnCancel = False
    End Sub

    ''' <summary>パラメータから集計の SQL を組み立てる(値はすべてパラメータ)。</summary>
    Private Function fncCommand() As NpgsqlCommand
        Dim cmd As New NpgsqlCommand("", gcnnMate)
        ' Every query is limited to the current company.
        Dim strCols As String = "", strJoin As String = "", strWhere As String = " WHERE u.kaisya = @kaisya"
        Dim strGroup As New List(Of String)
        cmd.Parameters.AddWithValue("kaisya", gintIni会社)

        ' Only entries 1 (sdate) and 3 (tenpo) map to columns; gPara基本(2) adds no condition. For
        ' example, entry 1 appends "AND u.sdate BETWEEN @from1 AND @to1".
        Dim strBase() As String = {"", "u.sdate", "", "u.tenpo"}
        For i As Integer = 1 To 3
            If gPara基本(i).blnWhereFlag AndAlso strBase(i) <> "" Then
                strWhere &= " AND " & strBase(i) & " BETWEEN @from" & i & " AND @to" & i
                cmd.Parameters.AddWithValue("from" & i, gPara基本(i).lngFrom)
                cmd.Parameters.AddWithValue("to" & i, gPara基本(i).lngTo)
            End If
        Next
        If gblnKIKAKU_KMF Then
            ' Keeps only sales whose customer is a target of the given plan and also exists in
            ' kmf.
            strWhere &= " AND u.kyaku IN (SELECT t.kokyaku FROM kikatr t JOIN kmf k ON k.kaisya = t.kaisya AND k.cd = t.kokyaku" &
                        " WHERE t.kaisya = u.kaisya AND t.tenpo = @kikaku_tenpo AND t.cd = @kikaku_cd)"
            cmd.Parameters.AddWithValue("kikaku_tenpo", gintKIKAKU_TENPO)
            cmd.Parameters.AddWithValue("kikaku_cd", gintKIKAKU_CD)
        End If

        ' Only detail flags 1, 4 and 6 produce columns. Each one becomes both a selected column
        ' and a GROUP BY term.
        Dim strMeisai() As String = {"", "u.regno", "", "", "u.kyakukbn", "", "u.bunrui"}
        Dim strMeisaiNm() As String = {"", "REGNO", "", "", "KYAKUKBN", "", "BUNRUI"}
        For i As Integer = 1 To 6
            If gPara明細(i).blnGetFlag AndAlso strMeisai(i) <> "" Then
                strCols &= strMeisai(i) & " AS """ & strMeisaiNm(i) & """, "
                strGroup.Add(strMeisai(i))
            End If
        Next
        If gPara取得(39).blnGetFlag Then
            ' The joined name is added to GROUP BY, so it can be selected without an aggregate.
            strCols &= "COALESCE(s39.nm, '') AS ""KUBNNM"", "
            strJoin &= " LEFT JOIN sname s39 ON s39.kaisya = u.kaisya AND s39.main = 39 AND s39.sub = u.kyakukbn"
            strGroup.Add("s39.nm")
        End If
        If gPara取得(51).blnGetFlag Then
            strCols &= "COALESCE(s51.nm, '') AS ""RIYUNM"", "
            strJoin &= " LEFT JOIN sname s51 ON s51.kaisya = u.kaisya AND s51.main = 51 AND s51.sub = u.riyu"
            strGroup.Add("s51.nm")
        End If

        ' The hint text is placed directly after SELECT with no separator added. KYAKU_KSUU counts
        ' distinct (tenpo, sdate, regno, denp) combinations.
        cmd.CommandText = "SELECT" & gParaヒント(4).strHinto & strCols &
            "COALESCE(SUM(u.kosu), 0) AS ""URIALL_KOSU"", COALESCE(SUM(u.urkei), 0) AS ""URIALL_URKEI""," &
            " COUNT(DISTINCT (u.tenpo, u.sdate, u.regno, u.denp)) AS ""KYAKU_KSUU"" FROM urtzm u" & strJoin & strWhere
        ' With no detail or name column there is no GROUP BY, and the query returns a single total
        ' row.
        If strGroup.Count > 0 Then cmd.CommandText &= " GROUP BY " & String.Join(", ", strGroup)
        Return cmd
    End Function

    ''' <summary>表示されたら問合せを別スレッドで始め、終わるのをタイマーで待つ。</summary>
    Private Sub Frm集計明細_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Starts only once per showing, while no query is pending.
        If Visible AndAlso mtsk Is Nothing Then
            ' Stays True unless the timer later sees a successful, uncancelled result.
            gblnCancel = True
            mblnStop = False
            mcmd = fncCommand()
            ' The reader runs and the table loads on a pool thread, keeping the dialog responsive.
            mtsk = Threading.Tasks.Task.Run(Function()
                                                Dim dtb As New DataTable
                                                Using dr = mcmd.ExecuteReader()
                                                    dtb.Load(dr)
                                                End Using
                                                Return dtb
                                            End Function)
            tmrWait.Start()
        End If
    End Sub

    Private Sub tmrWait_Tick(sender As Object, e As EventArgs) Handles tmrWait.Tick
        ' Waits until the task ends, whether by success, fault or cancel.
        If Not mtsk.IsCompleted Then Exit Sub
        tmrWait.Stop()
        mcmd.Dispose()
        ' A faulted or stopped query leaves gblnCancel True. Only gintDataTableNo 1 stores the
        ' table, but any success clears gblnCancel.
        If Not mtsk.IsFaulted AndAlso Not mblnStop Then
            If gintDataTableNo = 1 Then gudtOutTable_1 = mtsk.Result
            gblnCancel = False
        End If
        ' Cleared before Close so FormClosing lets the close go through.
        mtsk = Nothing
        Close()
    End Sub

    ''' <summary>集計中に閉じられたら取消: 問合せを止め、終わってから閉じる。</summary>
    Private Sub Frm集計明細_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If mtsk IsNot Nothing Then
            mblnStop = True
            ' Holds the form open and asks the server to cancel. The timer closes it once the task
            ' has ended.
            e.Cancel = True
            Try
                ' An error from Cancel is ignored; the timer still ends the wait.
                mcmd.Cancel()
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub Frm集計明細_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' F3 and the button both go through Close, so both reach the cancel logic in FormClosing.
        If e.KeyCode = Keys.F3 Then Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub

End Class
