''' <summary>
''' マスタクラスの共通部: the shared connection and common object, and the parameterised reads
''' (parameters @p0, @p1 … in the order given).
''' </summary>
Public MustInherit Class clsMaster

    ''' <summary>
    ''' The connection every read of this class runs on. Fill opens and closes a closed connection
    ''' by itself, but ExecuteScalar needs it already open, so fncSQL_Scalar fails unless the caller
    ''' opened it.
    ''' </summary>
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB

    Private Function fncCommand(ByVal strSQL As String, ByVal objPara() As Object) As NpgsqlCommand
        Dim cmd As New NpgsqlCommand(strSQL, mcnnMate)
        For i As Integer = 0 To objPara.Length - 1
            cmd.Parameters.AddWithValue("p" & i, objPara(i))
        Next
        Return cmd
    End Function

    ''' <summary>結果を dtb に足す。失敗すれば False。</summary>
    Protected Function fncSQL_Fill(ByVal dtb As DataTable, ByVal strSQL As String, ByVal ParamArray objPara() As Object) As Boolean
        Try
            ' Fill appends rows to dtb and adds any columns it lacks, so a caller that wants a
            ' fresh result must clear dtb first, as fncCD_NM_Get does.
            Using da As New NpgsqlDataAdapter(fncCommand(strSQL, objPara))
                da.Fill(dtb)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>会社のコードと名称のマスタ strTable を dtb(CD, NM) に読み直し、件数を返す。</summary>
    Protected Function fncCD_NM_Get(ByVal dtb As DataTable, ByVal strTable As String, ByVal intKaisya As Integer) As Integer
        ' Clearing first makes this a reload rather than an append.
        dtb.Clear()
        ' strTable is joined into the SQL text, since a table name cannot be a bound parameter.
        ' The quoted aliases keep the names upper case as CD and NM, which PostgreSQL would
        ' otherwise fold to lower case. The Fill result is ignored, so a failed read also returns
        ' 0.
        fncSQL_Fill(dtb, "SELECT cd AS ""CD"", nm AS ""NM"" FROM " & strTable & " WHERE kaisya = @p0 ORDER BY cd", intKaisya)
        Return dtb.Rows.Count
    End Function

    ''' <summary>先頭の値(行が無ければ Nothing)。失敗は例外。</summary>
    Protected Function fncSQL_Scalar(ByVal strSQL As String, ByVal ParamArray objPara() As Object) As Object
        ' ExecuteScalar gives the first column of the first row: Nothing when there is no row,
        ' DBNull.Value when that cell is NULL. Unlike fncSQL_Fill, exceptions reach the caller.
        Using cmd = fncCommand(strSQL, objPara)
            Return cmd.ExecuteScalar()
        End Using
    End Function

End Class

''' <summary>店舗マスタ</summary>
Public Class clsTenpo
    Inherits clsMaster
    ''' <summary>
    ''' Each subclass declares its own company field and the base class has none, so every master
    ''' object needs its company set separately.
    ''' </summary>
    Public mintKAISYA As Integer

    ''' <summary>会社の店舗を dtb(CD, NM) に読み、件数を返す。</summary>
    Public Function fncSQL_DataTable_Index_Get(ByVal dtb As DataTable) As Integer
        Return fncCD_NM_Get(dtb, "tenpo", mintKAISYA)
    End Function
End Class

''' <summary>担当者マスタ</summary>
Public Class clsTanto
    Inherits clsMaster
    Public mintKAISYA As Integer

    ''' <summary>会社の担当者を dtb(CD, NM) に読み、件数を返す。</summary>
    Public Function fncSQL_DataTable_Index_Get(ByVal dtb As DataTable) As Integer
        Return fncCD_NM_Get(dtb, "tanto", mintKAISYA)
    End Function
End Class

''' <summary>その他名称マスタ(MAIN 区分、SUB コード)</summary>
Public Class clsSname
    Inherits clsMaster
    ''' <summary>
    ''' Used only by the index read; fncその他名_get takes its company from mudtSNAME(0) instead.
    ''' </summary>
    Public mintKaisya As Integer

    Public Structure udtSNAME
        Public mintKAISYA As Integer, mintMAIN As Integer, mlngSUB As Long, mdecVALUE1 As Decimal
    End Structure
    ''' <summary>
    ''' One element, index 0, which works as a parameter block: set KAISYA, MAIN and SUB, call
    ''' fncその他名_get, then read VALUE1.
    ''' </summary>
    Public mudtSNAME(0) As udtSNAME

    ''' <summary>会社のその他名称を dtb(MAIN, SUB, NM) に読み、件数を返す。</summary>
    Public Function fncSQL_DataTable_Index_Get(ByVal dtb As DataTable) As Integer
        dtb.Clear()
        fncSQL_Fill(dtb, "SELECT main AS ""MAIN"", sub AS ""SUB"", nm AS ""NM"" FROM sname WHERE kaisya = @p0 ORDER BY main, sub", mintKaisya)
        Return dtb.Rows.Count
    End Function

    ''' <summary>mudtSNAME(0) の会社・MAIN・SUB の VALUE1 を読む。無ければ False。</summary>
    Public Function fncその他名_get() As Boolean
        Try
            With mudtSNAME(0)
                ' Nothing means no matching row. A NULL value1 arrives as DBNull, CDec throws, and
                ' the Catch returns False. In both cases mdecVALUE1 keeps its old value.
                Dim obj As Object = fncSQL_Scalar("SELECT value1 FROM sname WHERE kaisya = @p0 AND main = @p1 AND sub = @p2", .mintKAISYA, .mintMAIN, .mlngSUB)
                If obj Is Nothing Then Return False
                .mdecVALUE1 = CDec(obj)
            End With
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class

''' <summary>システムマスタ(期首月、締日)</summary>
Public Class clsSystm
    Inherits clsMaster

    Public Structure udtSYSTM
        Public mintKAISYA As Integer, mintHAJIME As Integer, mintSIME As Integer
    End Structure
    Public mudtSYSTM(0) As udtSYSTM

    Public Sub subシステム_Clear_All()
        ' Resets every field, KAISYA included, to 0, so the company must be set again before
        ' fncシステム_get.
        mudtSYSTM(0) = New udtSYSTM
    End Sub

    ''' <summary>mudtSYSTM(0).mintKAISYA の期首と締日を読む。無ければ False。</summary>
    Public Function fncシステム_get() As Boolean
        Dim dtb As New DataTable
        ' OrElse skips the row check when the read failed; no row for the company also returns
        ' False, and HAJIME and SIME keep their old values.
        If Not fncSQL_Fill(dtb, "SELECT hajime, sime FROM systm WHERE kaisya = @p0", mudtSYSTM(0).mintKAISYA) OrElse dtb.Rows.Count = 0 Then
            Return False
        End If
        ' Converted implicitly from the cell; a NULL hajime or sime throws from here, since this
        ' method has no Catch.
        mudtSYSTM(0).mintHAJIME = dtb.Rows(0)("hajime")
        mudtSYSTM(0).mintSIME = dtb.Rows(0)("sime")
        Return True
    End Function
End Class
