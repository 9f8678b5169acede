''' <summary>顧客マスタ(入会日 nyukai、退会日 taikai は未退会なら 0)</summary>
Public Class clsKmf
    Inherits clsMaster
    Public mintKaisya As Integer

    ''' <summary>
    ''' 登録顧客数: コード lngKokyakuFrom～lngKokyakuTo の顧客のうち、intDate1 までに入会し intDate2 より
    ''' 前に退会していない人数。
    ''' </summary>
    Public Function Fnc登録顧客数(ByVal intDate1 As Integer, ByVal intDate2 As Integer, ByVal lngKokyakuFrom As Long, ByVal lngKokyakuTo As Long) As Decimal
        ' A customer still on the books has taikai 0; one who left on intDate2 or later still
        ' counts. Example: nyukai 20230101 and taikai 20240315, with intDate1 20240301 and
        ' intDate2 20240301, is counted.
        Return fncSQL_Scalar("SELECT COUNT(*) FROM kmf WHERE kaisya = @p0 AND cd BETWEEN @p1 AND @p2" &
                             " AND nyukai <= @p3 AND (taikai = 0 OR taikai >= @p4)",
                             mintKaisya, lngKokyakuFrom, lngKokyakuTo, intDate1, intDate2)
    End Function

    ''' <summary>有効顧客数: 同じ範囲の顧客のうち、intBuyFrom～intBuyTo に一度でも買い上げのあった人数。</summary>
    Public Function Fnc有効顧客数(ByVal intBuyFrom As Integer, ByVal intBuyTo As Integer, ByVal lngKokyakuFrom As Long, ByVal lngKokyakuTo As Long) As Decimal
        ' EXISTS counts each customer once, however many urtzm rows fall in the purchase range.
        Return fncSQL_Scalar("SELECT COUNT(*) FROM kmf k WHERE k.kaisya = @p0 AND k.cd BETWEEN @p1 AND @p2" &
                             " AND EXISTS (SELECT 1 FROM urtzm u WHERE u.kaisya = k.kaisya AND u.kyaku = k.cd AND u.sdate BETWEEN @p3 AND @p4)",
                             mintKaisya, lngKokyakuFrom, lngKokyakuTo, intBuyFrom, intBuyTo)
    End Function
End Class
