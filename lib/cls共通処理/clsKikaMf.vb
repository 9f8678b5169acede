''' <summary>企画マスタ(kikamf)と企画対象顧客(kikatr)</summary>
Public Class clsKikaMf
    Inherits clsMaster
    Public mintKaisya As Integer
    Public mintTenpo As Integer             '企画店舗
    Public mintCd As Integer                '企画番号
    Public mintKIKATR_MAX As Integer        '対象顧客数

    ''' <summary>
    ''' 店舗・開始日付・企画番号の範囲の企画を dtb に読む。列は TENPO, TENPONM, CD, NM, STRDATE, ENDDATE,
    ''' KEIHI, MEMO1 の順(strSQLOrder はこの位置で並べる)。失敗すれば False。
    ''' </summary>
    Public Function FncKIKAMF_DataTable_Get(ByVal dtb As DataTable, ByVal intTenpoFrom As Integer, ByVal intTenpoTo As Integer,
                                            ByVal intDateFrom As Integer, ByVal intDateTo As Integer,
                                            ByVal intKikakuFrom As Integer, ByVal intKikakuTo As Integer, ByVal strSQLOrder As String) As Boolean
        ' The values fill @p0..@p6 in order. strSQLOrder is appended right after the last
        ' condition.
        Return fncSQL_Fill(dtb, "SELECT k.tenpo AS ""TENPO"", COALESCE(t.nm, '') AS ""TENPONM"", k.cd AS ""CD"", k.nm AS ""NM""," &
                                " k.strdate AS ""STRDATE"", k.enddate AS ""ENDDATE"", k.keihi AS ""KEIHI"", k.memo1 AS ""MEMO1""" &
                                " FROM kikamf k LEFT JOIN tenpo t ON t.kaisya = k.kaisya AND t.cd = k.tenpo" &
                                " WHERE k.kaisya = @p0 AND k.tenpo BETWEEN @p1 AND @p2 AND k.strdate BETWEEN @p3 AND @p4 AND k.cd BETWEEN @p5 AND @p6" &
                                strSQLOrder,
                                mintKaisya, intTenpoFrom, intTenpoTo, intDateFrom, intDateTo, intKikakuFrom, intKikakuTo)
    End Function

    ''' <summary>mintTenpo・mintCd の企画の対象顧客のうち顧客マスタにいる人数を mintKIKATR_MAX に置く。失敗すれば False。</summary>
    Public Function fncKIKATR_KMF_Count() As Boolean
        Try
            ' mintKaisya, mintTenpo and mintCd must be set first. The join matches the customer
            ' filter in Frm集計明細, so the count equals the customers that filter keeps.
            mintKIKATR_MAX = fncSQL_Scalar("SELECT COUNT(*) FROM kikatr t JOIN kmf k ON k.kaisya = t.kaisya AND k.cd = t.kokyaku" &
                                           " WHERE t.kaisya = @p0 AND t.tenpo = @p1 AND t.cd = @p2", mintKaisya, mintTenpo, mintCd)
            Return True
        Catch ex As Exception
            ' On failure mintKIKATR_MAX keeps its previous value.
            Return False
        End Try
    End Function
End Class
