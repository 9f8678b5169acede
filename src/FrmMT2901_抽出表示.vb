' Lets the user tick up to eight 企画 rows in dgvMT2901. For each tick it fills one DEC column of a
' code-keyed table, which is then shown, printed or written to PDF; CSV output writes the rows of
' that table as they stand. A key press from CntFP1 reaches CntFP1_cntFkey_Down, which runs
' FncFlag_Check to copy the ticked rows into mudtKIKAKU(1..n) and then Fncデータ取得実行. That routine
' clears gdtbMain_Disp and gdtbMain_DispPR and seeds rows for codes 1 to 30. For each selection it
' sets mintKIKAKU_CO, fills codes from gdtbMain, from gobjKmf and from two runs of the gfrm集計明細
' dialog, and derives ratios. mintKIKAKU_CO picks the DEC column that every write and read
' touches, so it must be set before any fetch or calculation. Finally chosen codes are copied to
' gdtbMain_DispPR, and gintPrintType is set to 1, 2 or 3 before mFrmRptPrint opens.
Imports System.Data.OracleClient
Imports System.Drawing.Printing
Imports DataDynamics.ActiveReports.Document
Imports DataDynamics.ActiveReports.Export

Public Class FrmMT2901_抽出表示
    Public strPrinter As String = ""            ' プリンター名
    ''' <summary>
    ''' Index n holds the visibility of function key n for n = 1 to 24; the copy loops in the Shown
    ''' handler never touch index 0.
    ''' </summary>
    Private Fkey(24) As Boolean      ' SubFunctionkey Dispのときの状態
    Private mdecRec_Cnt As Integer         '見つけたレコードの数

    ''' <summary>
    ''' Hands this form's connection and gobjCommDB to gfrm集計明細, which FncALL_Data_Get and
    ''' FncKIKAKU_Data_Get later open as a dialog. KeyPreview lets F-keys reach Frm抽出表示_KeyDown even
    ''' while the grid has focus.
    ''' </summary>
    Private Sub FrmMT2901_抽出表示_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        gfrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gfrm集計明細.gobjCommDB = gobjCommDB

        ' KeyPreview を true にする
        Me.KeyPreview = True


    End Sub

    ''' <summary>
    ''' The header title read here is trimmed of trailing spaces and reused by the CSV and PDF
    ''' routines to build their titles and file names.
    ''' </summary>
    Private Sub FrmMT2901_抽出表示_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        'ヘッダータイトル
        gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd

        ' ヘッダー設定
        CntHP1.mcntHP_Init()                        ' ヘッダー初期化処理
        CntHP1.mcntHP_NAME(0) = gHeaderTitle
        CntHP1.mcntHP_Disp()                        ' ヘッダー表示処理

        '----------------------------------------------------------------------------------------------------
        ' 　ファンクションキー初期化
        '----------------------------------------------------------------------------------------------------
        CntFP1.mcntFP_Init()                        ' ファンクションキー初期化処理

        ' Slot 0 is switched on as well, although both Fkey copy loops below start at 1.
        CntFP1.mcntFPintF_FUNC(0) = True

        ' The keys left visible are F1 (戻る), F5 (表示), F6 (即印字) and F7 (ＰＤＦ); F3, F8, F9, F12 and
        ' entries 13 and 17 are configured but hidden.
        CntFP1.mcntFPintF_FUNC(1) = True            ' ファンクションキーの使用区分　True=表示/False=非表示
        CntFP1.mcntFPstrL_NAME(1) = "F1"          ' ファンクションキーの表示名（上段）
        CntFP1.mcntFPstrB_NAME(1) = "戻る"           ' ファンクションキーの表示名（下段）
        CntFP1.mcntFPcolBColor(1) = Color.LightCoral      ' ファンクションキーの背景色
        CntFP1.mcntFPcolFColor(1) = Color.Black     ' ファンクションキーの文字色

        CntFP1.mcntFPintF_FUNC(3) = False           ' ファンクションキーの使用区分　True=表示/False=非表示
        CntFP1.mcntFPstrL_NAME(3) = "F3"          ' ファンクションキーの表示名（上段）
        CntFP1.mcntFPstrB_NAME(3) = "中止"           ' ファンクションキーの表示名（下段）
        CntFP1.mcntFPcolBColor(3) = Color.LightPink      ' ファンクションキーの背景色
        CntFP1.mcntFPcolFColor(3) = Color.Red     ' ファンクションキーの文字色

        CntFP1.mcntFPintF_FUNC(5) = True           ' ファンクションキーの使用区分　True=表示/False=非表示
        CntFP1.mcntFPstrL_NAME(5) = "F5"          ' ファンクションキーの表示名（上段）
        CntFP1.mcntFPstrB_NAME(5) = "表示"           ' ファンクションキーの表示名（下段）
        CntFP1.mcntFPcolBColor(5) = gcolB表示      ' ファンクションキーの背景色
        CntFP1.mcntFPcolFColor(5) = gcolF表示       ' ファンクションキーの文字色

        CntFP1.mcntFPintF_FUNC(6) = True           ' ファンクションキーの使用区分　True=表示/False=非表示
        CntFP1.mcntFPstrL_NAME(6) = "F6"          ' ファンクションキーの表示名（上段）
        CntFP1.mcntFPstrB_NAME(6) = "即印字"           ' ファンクションキーの表示名（下段）
        CntFP1.mcntFPcolBColor(6) = gcolB即印字      ' ファンクションキーの背景色
        CntFP1.mcntFPcolFColor(6) = gcolF即印字        ' ファンクションキーの文字色

        CntFP1.mcntFPintF_FUNC(7) = True           ' ファンクションキーの使用区分　True=表示/False=非表示
        CntFP1.mcntFPstrL_NAME(7) = "F7"          ' ファンクションキーの表示名（上段）
        CntFP1.mcntFPstrB_NAME(7) = "ＰＤＦ"           ' ファンクションキーの表示名（下段）
        CntFP1.mcntFPcolBColor(7) = gcolBＰＤＦ      ' ファンクションキーの背景色
        CntFP1.mcntFPcolFColor(7) = gcolFＰＤＦ       ' ファンクションキーの文字色

        CntFP1.mcntFPintF_FUNC(8) = False           ' ファンクションキーの使用区分　True=表示/False=非表示
        CntFP1.mcntFPstrL_NAME(8) = "F8"          ' ファンクションキーの表示名（上段）
        CntFP1.mcntFPstrB_NAME(8) = "ＣＳＶ"           ' ファンクションキーの表示名（下段）
        CntFP1.mcntFPcolBColor(8) = gcolBＣＳＶ      ' ファンクションキーの背景色
        CntFP1.mcntFPcolFColor(8) = gcolFＣＳＶ       ' ファンクションキーの文字色

        CntFP1.mcntFPintF_FUNC(9) = False           ' ファンクションキーの使用区分　True=表示/False=非表示
        CntFP1.mcntFPstrL_NAME(9) = "F9"            ' ファンクションキーの表示名（上段）
        CntFP1.mcntFPstrB_NAME(9) = "再分析"            ' ファンクションキーの表示名（下段）
        CntFP1.mcntFPcolBColor(9) = gcolBＣＳＶ      ' ファンクションキーの背景色
        CntFP1.mcntFPcolFColor(9) = gcolFＣＳＶ       ' ファンクションキーの文字色

        CntFP1.mcntFPintF_FUNC(12) = False           ' ファンクションキーの使用区分　True=表示/False=非表示
        CntFP1.mcntFPstrL_NAME(12) = "F12"          ' ファンクションキーの表示名（上段）
        CntFP1.mcntFPstrB_NAME(12) = "実行"           ' ファンクションキーの表示名（下段）
        CntFP1.mcntFPcolBColor(12) = Color.White    ' ファンクションキーの背景色
        CntFP1.mcntFPcolFColor(12) = Color.Black     ' ファンクションキーの文字色

        CntFP1.mcntFPintF_FUNC(13) = False           ' ファンクションキーの使用区分　True=表示/False=非表示
        CntFP1.mcntFPstrL_NAME(13) = "F1 "          ' ファンクションキーの表示名（上段）
        CntFP1.mcntFPstrB_NAME(13) = "担当者"           ' ファンクションキーの表示名（下段）
        CntFP1.mcntFPcolBColor(13) = Color.LightGray    ' ファンクションキーの背景色
        CntFP1.mcntFPcolFColor(13) = Color.Black     ' ファンクションキーの文字色

        CntFP1.mcntFPintF_FUNC(17) = False           ' ファンクションキーの使用区分　True=表示/False=非表示
        CntFP1.mcntFPstrL_NAME(17) = "F5 "          ' ファンクションキーの表示名（上段）
        CntFP1.mcntFPstrB_NAME(17) = "設定"           ' ファンクションキーの表示名（下段）
        CntFP1.mcntFPcolBColor(17) = Color.LightGray    ' ファンクションキーの背景色
        CntFP1.mcntFPcolFColor(17) = Color.Black     ' ファンクションキーの文字色


        ' Snapshot of the visibility set above, taken before the bar is first drawn.
        For mp = 1 To 24
            Fkey(mp) = CntFP1.mcntFPintF_FUNC(mp)          ' ファンクションキー設定時の状態保持
        Next

        CntFP1.cntsubFP_Disp(1)

        ' ヘッダーの表示
        CntHP1.mcntHP_Disp()

        ' These values are written back last by the loop below, so they decide the final state. A
        ' key switched on only in the block above would be hidden again here, so a visibility
        ' change must be made in both places.
        Fkey(1) = True
        Fkey(3) = False
        Fkey(5) = True
        Fkey(6) = True
        Fkey(7) = True
        Fkey(8) = False
        Fkey(9) = False
        Fkey(12) = False
        Fkey(13) = False
        Fkey(17) = False

        For mp = 1 To 24
            CntFP1.mcntFPintF_FUNC(mp) = Fkey(mp)          ' ファンクションキー設定時の状態保持
        Next

        CntFP1.cntsubFP_Disp(1)
        Me.Refresh()

        dgvMT2901.Enabled = True

    End Sub

    ''' <summary>
    ''' With KeyPreview on, the form sees every F-key first; for example F6 gives key number 6,
    ''' which is passed to cntFkey_Down_Chk.
    ''' </summary>
    Private Sub Frm抽出表示_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' KeyDownイベントハンドラ

        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then
            ' F1 to F24 map onto key numbers 1 to 24, the indexes used by CntFP1 and Fkey.
            CntFP1.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)
        End If

    End Sub

    ''' <summary>
    ''' Dispatches a key number from CntFP1. Keys 5, 6 and 7 check the ticks, rebuild the tables and
    ''' open mFrmRptPrint modally. Key 8 writes CSV without refetching. Key 1 closes the form, and
    ''' any other number does nothing.
    ''' </summary>
    Private Sub CntFP1_cntFkey_Down(e As Integer) Handles CntFP1.cntFkey_Down

        ' A new print form is created on every key press; the branches that show it dispose it
        ' after ShowDialog returns.
        Dim frmPR As New mFrmRptPrint

        Select Case e

            Case 1       ' 終了
                Me.Close()


            Case 5      ' 表示
                ' A failed tick check or a cancelled fetch returns before gintPrintType is set, so
                ' no dialog opens.
                If Not fnc実行条件チェック() Then
                    Exit Sub
                End If

                If Fncデータ取得実行() = False Then
                    Exit Sub
                End If
                ' gintPrintType is set just before each ShowDialog: 1 here, 2 under 即印字 and 3
                ' under PDF.
                gintPrintType = 1
                frmPR.ShowDialog()
                frmPR.Dispose()

            ' As under Case 5, the data of the current ticks is fetched before the dialog opens here
            ' and under PDF.
            Case 6      '即印字
                If Not fnc実行条件チェック() OrElse Not Fncデータ取得実行() Then
                    Exit Sub
                End If

                With gobjCommDB
                    ' Messages 24 before and 25 after the modal print dialog bracket the printing
                    ' in the key bar's message area.
                    If .FncGET_MSG(24, 24) = True Then
                        CntFP1.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                CntFP1.cntsubFP_Disp(5)
                CntFP1.Refresh()

                gintPrintType = 2
                frmPR.ShowDialog()
                frmPR.Dispose()

                With gobjCommDB
                    If .FncGET_MSG(25, 25) = True Then
                        CntFP1.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                CntFP1.cntsubFP_Disp(5)
                CntFP1.Refresh()

            Case 7      'PDF
                ' On a failed tick check the message area is blanked, whereas 表示 and 即印字 leave it
                ' as it was.
                If Not fnc実行条件チェック() Then

                    CntFP1.mcntFPstrMsg = ""
                    CntFP1.cntsubFP_Disp(5)

                    Exit Sub
                End If
                If Not Fncデータ取得実行() Then
                    Exit Sub
                End If

                With gobjCommDB
                    If .FncGET_MSG(28, 28) = True Then
                        CntFP1.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP1.cntsubFP_Disp(5)

                ' The PDF folder and name are chosen first; the print form opens only when
                ' subPDFFile_Out reports status 0.
                Dim ReturnStatus As Integer
                ReturnStatus = subPDFFile_Out()
                If ReturnStatus = 0 Then
                    gintPrintType = 3
                    frmPR.ShowDialog()
                    frmPR.Dispose()
                End If

            Case 8       ' ＣＳＶ書き出し
                ' CSV output writes gdtbMain_Disp as it stands, so this tick check does not
                ' refresh the data that is written.
                If Not fnc実行条件チェック() Then
                    CntFP1.mcntFPstrMsg = ""
                    CntFP1.cntsubFP_Disp(5)
                    Exit Sub
                End If
                subＣＳＶ書出処理()

        End Select

        e = 0

    End Sub
    ''' <summary>
    ''' The single gate before every output; it returns FncFlag_Check's result unchanged.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean

        Dim RtnStatus As Boolean = True

        RtnStatus = FncFlag_Check()

        Return RtnStatus
    End Function

    ''' <summary>
    ''' Copies ticked rows, top to bottom, into mudtKIKAKU(1) onward and sets mintKIKAKU_Max to
    ''' their count. Ticks on grid rows 2, 5 and 7 give entries 1, 2 and 3 and a Max of 3. A ninth
    ''' tick shows a message and returns False with Max left at 8; no tick returns False with Max at
    ''' 0. Entries above Max keep older values, but every later loop stops at Max.
    ''' </summary>
    Private Function FncFlag_Check() As Boolean

        Dim RtnStatus As Boolean

        RtnStatus = True

        ' Reset so that a larger earlier selection cannot carry over into this run.
        mintKIKAKU_Max = 0
        Dim intCnt1 As Integer = 0
        dgvMT2901.EndEdit()     ' the tick box last clicked is still in edit; its tick counts too

        For intRow As Integer = 0 To dgvMT2901.RowCount - 1

            ' Flag is the tick column. The TENPO, CD, NM, STRDATE, ENDDATE and TENPONM cells of a
            ' ticked row feed one mudtKIKAKU entry.
            If dgvMT2901.Rows(intRow).Cells("Flag").Value Then

                intCnt1 = intCnt1 + 1

                ' The limit of eight matches the eight columns DEC1 to DEC8, one per selection.
                If intCnt1 > 8 Then

                    MsgBox("すでに、８ 企画選択されています。" & vbCrLf & vbCrLf & "対象企画は、８ 以下にしてください。" & vbCrLf)
                    RtnStatus = False
                    Exit For

                Else

                    mintKIKAKU_Max = intCnt1
                    mudtKIKAKU(intCnt1).intTenpo = dgvMT2901.Rows(intRow).Cells("TENPO").Value
                    mudtKIKAKU(intCnt1).intKIKAKU = dgvMT2901.Rows(intRow).Cells("CD").Value
                    mudtKIKAKU(intCnt1).strNM = dgvMT2901.Rows(intRow).Cells("NM").Value
                    mudtKIKAKU(intCnt1).intstrDate = dgvMT2901.Rows(intRow).Cells("STRDATE").Value
                    mudtKIKAKU(intCnt1).intENDDate = dgvMT2901.Rows(intRow).Cells("ENDDATE").Value
                    mudtKIKAKU(intCnt1).strTenpoNM = dgvMT2901.Rows(intRow).Cells("TENPONM").Value
                End If

            End If

        Next

        If intCnt1 = 0 Then
            MsgBox("企画が選択されていません。" & vbCrLf)
            RtnStatus = False
        End If

        Return RtnStatus
    End Function
    ''' <summary>
    ''' Opens the file choice through gobjCommDB with a name built from the header title minus full-
    ''' and half-width spaces; a title "A B" gives "AB_" &amp; gstrPGMID &amp; ".csv". Status 0
    ''' leads to the head, title and data writes. Statuses 1 and 2 show messages 21 and 22, and any
    ''' other status shows message 20.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()

        Dim ReturnStatus As Integer

        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                CntFP1.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        CntFP1.cntsubFP_Disp(5)

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        ' With gintIniCSV_WRITE_Last = 1, the dialog starts in the folder of the last fully
        ' successful CSV write, which is stored further down.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast

        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        gobjCommDB.pfcCSV_Write_Main()
        ReturnStatus = gobjCommDB.mintCSV_Write_Status

        If ReturnStatus = 0 Then
            If fncCSV_Write_Head() Then
                If fncCSV_Write_Item() Then

                    With gobjCommDB
                        If .FncGET_MSG(27, 27) = True Then
                            CntFP1.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With

                    CntFP1.cntsubFP_Disp(5)

                    ' Saved only when the head, the title and every data line were written.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path

                End If
            End If

        ElseIf ReturnStatus = 1 Then
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    CntFP1.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP1.cntsubFP_Disp(5)

        ElseIf ReturnStatus = 2 Then

            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    CntFP1.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP1.cntsubFP_Disp(5)

        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    CntFP1.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP1.cntsubFP_Disp(5)
        End If
    End Sub
    ''' <summary>
    ''' Writes the first line: the cleaned title, then the program ID in brackets. It is the only
    ''' write in this class that passes False as the second argument; all later writes pass True. On
    ''' failure it shows message 20, and no further lines are written.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean

        Dim wstrBuf As String = ""                          ' CVS出力データ

        wstrBuf = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbNewLine

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, wstrBuf) = True Then
            If fncCSV_Write_Title() = True Then
                Return True
            Else
                Return False
            End If

        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

    End Function
    ''' <summary>
    ''' Builds the column header line from entry 1 of gudt帳票ヘッダー項目Data. The first three names rotate
    ''' exactly as fncCSV_Write_Item rotates SDATE, TENPO and TENPONM, so name 1 always sits above
    ''' SDATE, name 2 above TENPO and name 3 above TENPONM. Names 4 to 16 follow in fixed order, 16
    ''' fields in all, each ending in a comma, so the line ends with a trailing comma.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean

        Dim wstrBuf As String = ""                          ' CVS出力データ
        Dim mp As Integer


        '------------------------------------------------------------------------------------------
        ' ヘッダー項目より並び替え
        '------------------------------------------------------------------------------------------
        mp = 1


        If gintRbn3_Type = 1 Then

            wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm1 & ","
            wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm2 & ","
            wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm3 & ","

        Else
            wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm2 & ","
            wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm3 & ","
            wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm1 & ","
        End If
        wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm4 & ","
        wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm5 & ","
        wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm6 & ","
        wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm7 & ","
        wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm8 & ","
        wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm9 & ","
        wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm10 & ","
        wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm11 & ","
        wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm12 & ","
        wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm13 & ","
        wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm14 & ","
        wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm15 & ","
        wstrBuf = wstrBuf & gudt帳票ヘッダー項目Data(mp).mstrHeaderNm16 & ","


        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrBuf) = True Then
            Return True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

    End Function

    ''' <summary>
    ''' Writes one line per row of gdtbMain_Disp, with 16 comma-ended fields matching the header
    ''' line. Numbers go through Format with "#0", so 1234 becomes "1234" without separators and 0
    ''' stays "0". The first failed write shows message 20 and returns False, leaving later rows
    ''' unwritten; an empty table writes nothing and returns True.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean

        Dim mp As Integer
        Dim wstrBuf As String     ' CVS出力データ
        Dim cnt As Integer = gdtbMain_Disp.Rows.Count

        mp = 0
        Dim datRow As DataRow

        With gFrmプリント範囲
            ' The progress bar runs from 0 to cnt - 1 and advances once per row.
            CntFP1.mcntFPintPbar(0) = cnt - 1
            CntFP1.mcntFPintPbar(1) = 0
            fncCSV_Write_Item = True

            For mp = 0 To cnt - 1                              ' レコード数分繰り返し
                CntFP1.mcntFPintPbar(1) = mp
                CntFP1.cntsubFP_Disp(6)

                datRow = gdtbMain_Disp.Rows(mp)
                wstrBuf = ""


                If gintRbn3_Type = 1 Then

                    ' SDATE is padded to eight digits, so 12345 is written as "00012345".
                    wstrBuf = wstrBuf & Format(CInt(datRow.Item("SDATE")), "00000000") & ","
                    wstrBuf = wstrBuf & CStr(datRow.Item("TENPO")) & ","
                    wstrBuf = wstrBuf & CStr(datRow.Item("TENPONM")) & ","

                Else
                    wstrBuf = wstrBuf & CStr(datRow.Item("TENPO")) & ","
                    wstrBuf = wstrBuf & CStr(datRow.Item("TENPONM")) & ","
                    wstrBuf = wstrBuf & Format(CInt(datRow.Item("SDATE")), "00000000") & ","

                End If

                wstrBuf = wstrBuf & CStr(datRow.Item("KUBNNM")) & ","
                wstrBuf = wstrBuf & Format(CInt(datRow.Item("REGNO")), "#0") & ","
                wstrBuf = wstrBuf & Format(CInt(datRow.Item("DENP")), "#0") & ","
                wstrBuf = wstrBuf & Format(CLng(datRow.Item("KYAKU")), "#0") & ","
                wstrBuf = wstrBuf & CStr(datRow.Item("KYAKUNM")) & ","
                wstrBuf = wstrBuf & Format(CInt(datRow.Item("BUMON")), "#0") & ","
                wstrBuf = wstrBuf & CStr(datRow.Item("BUMONNM")) & ","
                wstrBuf = wstrBuf & Format(CLng(datRow.Item("JAN")), "#0") & ","
                wstrBuf = wstrBuf & CStr(datRow.Item("JANNM")) & ","
                wstrBuf = wstrBuf & Format(CInt(datRow.Item("KOSU")), "#0") & ","
                wstrBuf = wstrBuf & Format(CInt(datRow.Item("UKIN")), "#0") & ","
                wstrBuf = wstrBuf & Format(CInt(datRow.Item("URKEI")), "#0") & ","

                wstrBuf = wstrBuf & Format(CInt(datRow.Item("NEBK")), "#0") & ","

                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrBuf) = True Then

                Else
                    With gobjCommDB
                        If .FncGET_MSG(20, 20) = True Then
                            MsgBox(.mstrMsg_1)
                        End If
                    End With
                    Return False
                End If

            Next

        End With
    End Function

    ''' <summary>
    ''' Maps rank 3, 2, 1, 0 to A, B, C, Z when intType is 1, and to a, b, c, z otherwise; any other
    ''' rank gives an empty string.
    ''' </summary>
    Private Function FncRANK_Name(ByVal intType As Integer, ByVal intRanku As Integer) As String

        Dim wstrData As String = ""

        If intType = 1 Then
            Select Case intRanku
                Case 3
                    wstrData = "A"

                Case 2
                    wstrData = "B"

                Case 1
                    wstrData = "C"

                Case 0
                    wstrData = "Z"
            End Select

        Else

            Select Case intRanku
                Case 3
                    wstrData = "a"

                Case 2
                    wstrData = "b"

                Case 1
                    wstrData = "c"

                Case 0
                    wstrData = "z"
            End Select

        End If

        Return wstrData
    End Function

    ''' <summary>
    ''' Feeds each row of dtbTable to subDataRow_dtbMain_Syori. Because subdtbMain_Set_DEC adds
    ''' rather than overwrites, several rows sum into the same codes.
    ''' </summary>
    Private Sub subDataTable_To_dtbMain_Syori(ByVal intType As Integer, dtbTable As DataTable)


        Dim Row As DataRow

        For intCnt As Integer = 0 To dtbTable.Rows.Count - 1

            Row = dtbTable.Rows(intCnt)
            subDataRow_dtbMain_Syori(intType, Row)
        Next

    End Sub

    ''' <summary>
    ''' Type 1 routes a 企画 row, and types 11 and 12 route the two sales results; any other type is
    ''' ignored.
    ''' </summary>
    Private Sub subDataRow_dtbMain_Syori(ByVal intType As Integer, Row As DataRow)


        Select Case intType

            Case 1
                Call Sub企画情報_Set(Row)

            Case 11, 12
                Call Sub売上情報_Set(intType, Row)
        End Select


    End Sub
    ''' <summary>
    ''' Adds decData to the current selection's column in the row whose code is intType; if no such
    ''' row exists, the value is dropped without notice.
    ''' </summary>
    Private Sub subData_To_dtbMain_Syori(ByVal intType As Integer, ByVal decData As Decimal)


        Dim objKey(0) As Object
        Dim RowFind As DataRow
        objKey(0) = intType         'コード
        RowFind = gdtbMain_Disp.Rows.Find(objKey)

        If RowFind Is Nothing Then
        Else
            Call subdtbMain_Set_DEC(RowFind, decData)
        End If

    End Sub

    ''' <summary>
    ''' Fills codes 2 (STRDATE), 3 (ENDDATE), 4 (COUNT) and 8 (KEIHI) of the current column from one
    ''' gdtbMain row; each value passes through CInt before it is added.
    ''' </summary>
    Private Sub Sub企画情報_Set(Row As DataRow)

        Dim objKey(0) As Object
        Dim RowFind As DataRow

        objKey(0) = 2
        RowFind = gdtbMain_Disp.Rows.Find(objKey)
        If RowFind Is Nothing Then
        Else
            Call subdtbMain_Set_DEC(RowFind, CInt(Row.Item("STRDATE")))
        End If


        objKey(0) = 3
        RowFind = gdtbMain_Disp.Rows.Find(objKey)
        If RowFind Is Nothing Then
        Else
            Call subdtbMain_Set_DEC(RowFind, CInt(Row.Item("ENDDATE")))
        End If

        objKey(0) = 4
        RowFind = gdtbMain_Disp.Rows.Find(objKey)
        If RowFind Is Nothing Then
        Else
            Call subdtbMain_Set_DEC(RowFind, CInt(Row.Item("COUNT")))
        End If

        objKey(0) = 8
        RowFind = gdtbMain_Disp.Rows.Find(objKey)
        If RowFind Is Nothing Then
        Else
            Call subdtbMain_Set_DEC(RowFind, CInt(Row.Item("KEIHI")))
        End If

    End Sub

    ''' <summary>
    ''' Type 11 (from FncALL_Data_Get) fills codes 27, 10 and 11, and type 12 (from
    ''' FncKIKAKU_Data_Get) fills codes 28, 15 and 16. Both read the same result columns
    ''' URIALL_KOSU, URIALL_URKEI and KYAKU_KSUU, so the two runs land side by side for Sub内部計算 to
    ''' compare.
    ''' </summary>
    Private Sub Sub売上情報_Set(ByVal inttype As Integer, Row As DataRow)

        Dim objKey(0) As Object
        Dim RowFind As DataRow

        Select Case inttype

            Case 11
                objKey(0) = 27
                RowFind = gdtbMain_Disp.Rows.Find(objKey)
                If RowFind Is Nothing Then
                Else
                    Call subdtbMain_Set_DEC(RowFind, Row.Item("URIALL_KOSU"))
                End If

                objKey(0) = 10
                RowFind = gdtbMain_Disp.Rows.Find(objKey)
                If RowFind Is Nothing Then
                Else
                    Call subdtbMain_Set_DEC(RowFind, Row.Item("URIALL_URKEI"))
                End If

                objKey(0) = 11
                RowFind = gdtbMain_Disp.Rows.Find(objKey)
                If RowFind Is Nothing Then
                Else
                    Call subdtbMain_Set_DEC(RowFind, Row.Item("KYAKU_KSUU"))
                End If

            Case 12

                objKey(0) = 28
                RowFind = gdtbMain_Disp.Rows.Find(objKey)
                If RowFind Is Nothing Then
                Else
                    Call subdtbMain_Set_DEC(RowFind, Row.Item("URIALL_KOSU"))
                End If

                objKey(0) = 15
                RowFind = gdtbMain_Disp.Rows.Find(objKey)
                If RowFind Is Nothing Then
                Else
                    Call subdtbMain_Set_DEC(RowFind, Row.Item("URIALL_URKEI"))
                End If


                objKey(0) = 16
                RowFind = gdtbMain_Disp.Rows.Find(objKey)
                If RowFind Is Nothing Then
                Else
                    Call subdtbMain_Set_DEC(RowFind, Row.Item("KYAKU_KSUU"))
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Adds decNM to column DEC&lt;n&gt;, where n is mintKIKAKU_CO; with n = 3 and DEC3 at 100,
    ''' adding 25 leaves 125. For n outside 1 to 8 nothing is written. fncDataGet picks its column
    ''' the same way, so writes and reads stay within one selection.
    ''' </summary>
    Private Sub subdtbMain_Set_DEC(ByRef RowFind As DataRow, ByVal decNM As Decimal)

        Select Case mintKIKAKU_CO

            Case 1
                RowFind("DEC1") = CDec(RowFind("DEC1")) + decNM

            Case 2
                RowFind("DEC2") = CDec(RowFind("DEC2")) + decNM

            Case 3
                RowFind("DEC3") = CDec(RowFind("DEC3")) + decNM

            Case 4
                RowFind("DEC4") = CDec(RowFind("DEC4")) + decNM

            Case 5
                RowFind("DEC5") = CDec(RowFind("DEC5")) + decNM

            Case 6
                RowFind("DEC6") = CDec(RowFind("DEC6")) + decNM

            Case 7
                RowFind("DEC7") = CDec(RowFind("DEC7")) + decNM

            Case 8
                RowFind("DEC8") = CDec(RowFind("DEC8")) + decNM

        End Select


    End Sub
    ''' <summary>
    ''' Uses the same file choice as subＣＳＶ書出処理, but always starts in gstrIniPDF_PATH and uses a
    ''' .PDF name. The status is returned so the F7 branch can decide whether to open the print
    ''' form. Each status sets its own message, 29 for status 0.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer

        Dim ReturnStatus As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        gobjCommDB.pfcCSV_Write_Main()
        ReturnStatus = gobjCommDB.mintCSV_Write_Status

        If ReturnStatus = 0 Then
            With gobjCommDB
                If .FncGET_MSG(29, 29) = True Then
                    CntFP1.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP1.cntsubFP_Disp(5)
        ElseIf ReturnStatus = 1 Then

            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    CntFP1.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP1.cntsubFP_Disp(5)
        ElseIf ReturnStatus = 2 Then

            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    CntFP1.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP1.cntsubFP_Disp(5)
        Else

            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    CntFP1.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP1.cntsubFP_Disp(5)
        End If

        Return ReturnStatus

    End Function

    ''' <summary>
    ''' Rebuilds both code tables for the current ticks. Progress runs over mintKIKAKU_Max + 2
    ''' steps: one per selection, one before and one after the copy to the print table, so 3
    ''' selections give a bar maximum of 5. If any step fails, the loop stops, the copy is skipped
    ''' and False is returned. In either case the message area is cleared at the end.
    ''' </summary>
    Private Function Fncデータ取得実行() As Boolean

        Dim RtnStatus As Boolean
        Dim intCnt As Integer
        Dim objKey(0) As Object
        Dim RowFind As DataRow

        RtnStatus = True

        With gobjCommDB
            If .FncGET_MSG(37, 37) = True Then
                CntFP1.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        CntFP1.cntsubFP_Disp(5)
        CntFP1.mcntFPintPbar(0) = mintKIKAKU_Max + 2        ' プログレスバー最大値セット
        CntFP1.mcntFPintPbar(1) = 0                     ' プログレスバー表示値クリ
        CntFP1.cntsubFP_Disp(6)                         ' プログレスバー

        ' Both tables are empty after Clear, so the loop below adds a fresh row for each code 1 to
        ' 30; the Find guard keeps Rows.Add from meeting a code that is already present.
        gdtbMain_Disp.Clear()
        gdtbMain_DispPR.Clear()


        For intCnt = 1 To 30
            objKey(0) = intCnt
            RowFind = gdtbMain_Disp.Rows.Find(objKey)
            If RowFind Is Nothing Then
                RowFind = gdtbMain_Disp.NewRow
                RowFind("CODE") = intCnt
                gdtbMain_Disp.Rows.Add(RowFind)
            End If

            RowFind = gdtbMain_DispPR.Rows.Find(objKey)
            If RowFind Is Nothing Then
                RowFind = gdtbMain_DispPR.NewRow
                RowFind("CODE") = intCnt
                gdtbMain_DispPR.Rows.Add(RowFind)
            End If

        Next


        ' The loop counter mintKIKAKU_CO is the variable that the fetch functions,
        ' subdtbMain_Set_DEC and fncDataGet read, so selection n writes only into DEC<n>. The four
        ' fetches must run before Sub内部計算, whose ratios read their results.
        For mintKIKAKU_CO = 1 To mintKIKAKU_Max


            CntFP1.mcntFPintPbar(1) = mintKIKAKU_CO     ' プログレスバー表示値
            CntFP1.cntsubFP_Disp(6)                     ' プログレスバー表示
            CntFP1.Refresh()

            If FncKIKAKU_Get() = False Then
                RtnStatus = False
                Exit For
            End If

            If FncKMF_Get() = False Then
                RtnStatus = False
                Exit For
            End If

            If FncALL_Data_Get() = False Then
                RtnStatus = False
                Exit For
            End If

            If FncKIKAKU_Data_Get() = False Then
                RtnStatus = False
                Exit For
            End If

            Sub内部計算()

        Next


        ' The copy to the print table happens only after every selection was fetched without a
        ' failure or cancel.
        If RtnStatus = True Then
            CntFP1.mcntFPintPbar(1) = mintKIKAKU_Max + 1   ' プログレスバー表示値
            CntFP1.cntsubFP_Disp(6)                        ' プログレスバー表示

            subPrint_Table_Format()     'Dataテーブル⇒PRDataテーブル

            CntFP1.mcntFPintPbar(1) = mintKIKAKU_Max + 2    ' プログレスバー表示値
            CntFP1.cntsubFP_Disp(6)                     ' プログレスバー表示

        End If

        CntFP1.mcntFPstrMsg = ""
        CntFP1.cntsubFP_Disp(5)
        CntFP1.Refresh()
        Return RtnStatus

    End Function
    ''' <summary>
    ''' Looks up the 企画 row in gdtbMain by its two-part key (store, 企画 code). A missing row leaves
    ''' codes 2, 3, 4 and 8 untouched, and the function still returns True.
    ''' </summary>
    Private Function FncKIKAKU_Get() As Boolean

        Dim objKey(1) As Object
        Dim RowFind As DataRow
        Dim RtnStatus As Boolean = True

        objKey(0) = mudtKIKAKU(mintKIKAKU_CO).intTenpo
        objKey(1) = mudtKIKAKU(mintKIKAKU_CO).intKIKAKU

        RowFind = gdtbMain.Rows.Find(objKey)
        If RowFind Is Nothing Then

        Else
            Call subDataRow_dtbMain_Syori(1, RowFind)    '-- [[企画情報]]
        End If

        Return RtnStatus
    End Function
    ''' <summary>
    ''' Fills code 25 from Fnc登録顧客数 for the start date alone. Fills code 26 from Fnc有効顧客数 over the
    ''' span from gint有効年 years before the start date up to the start date. The start date, an
    ''' eight-digit yyyyMMdd integer, is formatted as 0000/00/00 so that CDate can parse it, shifted
    ''' back, then formatted back to yyyyMMdd. Always returns True.
    ''' </summary>
    Private Function FncKMF_Get() As Boolean

        Dim RtnStatus As Boolean = True
        Dim subKijyunDate As Integer
        Dim subKusuDAte As Date

        subKijyunDate = mudtKIKAKU(mintKIKAKU_CO).intstrDate
        subKusuDAte = CDate(Format(subKijyunDate, "0000/00/00")).AddYears(gint有効年 * -1)
        Dim subKusuDAteINT As Integer = CInt(Format(subKusuDAte, "yyyyMMdd"))

        gobjKmf.mintKaisya = gintIni会社
        Call subData_To_dtbMain_Syori(25, gobjKmf.Fnc登録顧客数(subKijyunDate, subKijyunDate, 0, 99999999))      '-- [[登録顧客数]] 開始日付範囲(Date) - 終了日付範囲(Date)

        Call subData_To_dtbMain_Syori(26, gobjKmf.Fnc有効顧客数(subKusuDAteINT, subKijyunDate, 0, 99999999))    '-- [[有効顧客数]] 購入日付(Date)

        Return RtnStatus
    End Function
    ''' <summary>
    ''' Runs the gfrm集計明細 dialog for the selection's date span (basic item 1) and, unless the store
    ''' code is 99999, for its single store (basic item 3). A cancel returns False and stops
    ''' Fncデータ取得実行. Otherwise the result rows are added as type 11 into codes 27, 10 and 11.
    ''' </summary>
    Private Function FncALL_Data_Get() As Boolean


        Dim RtnStatus As Boolean = True

        With gfrm集計明細

            Call .subPara_new()

            .gintDataTableNo = 1                 ' データテーブルNo
            .gintBaraType = 0                   '1:表示のみ 0:データ取得のみ
            .gblnFrmDisp = True                  ' 集計明細リストフォーム表示 True:有り False:無し
            .gintTanaDate = 0                   ' 棚卸期間日付区分

            .gPara基本(3).intGroup = 0                                          ' 基本項目(店舗)のグループNo
            .gPara基本(1).blnWhereFlag = True                                   ' BLNWhereFlag = True 

            .gPara基本(1).lngFrom = mudtKIKAKU(mintKIKAKU_CO).intstrDate        '開始
            .gPara基本(1).lngTo = mudtKIKAKU(mintKIKAKU_CO).intENDDate         '終了

            ' A store code of 99999 leaves blnWhereFlag of basic item 3 unset and its range
            ' unfilled.
            If mudtKIKAKU(mintKIKAKU_CO).intTenpo <> 99999 Then

                .gPara基本(3).blnWhereFlag = True                        ' BLNWhereFlag = True 

                .gPara基本(3).lngFrom = mudtKIKAKU(mintKIKAKU_CO).intTenpo  '開始
                .gPara基本(3).lngTo = mudtKIKAKU(mintKIKAKU_CO).intTenpo    '終了

            End If

            .gPara取得(51).blnGetFlag = True                               ' 理由名称
            .gPara取得(39).blnGetFlag = True                               ' 区分名称


            .gPara明細(1).blnGetFlag = True                              ' レジ№ 
            .gPara明細(4).blnGetFlag = True                              ' 客区分
            .gPara明細(6).blnGetFlag = True                              ' 分類

            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

            ' ShowDialog blocks until the dialog closes, so gblnCancel and gudtOutTable_1 are read
            ' only after the run has finished.
            .ShowDialog()

            If .gblnCancel = True Then
                RtnStatus = False
            Else

                ' An empty result adds nothing to codes 27, 10 and 11.
                If .gudtOutTable_1.Rows.Count > 0 Then
                    Call subDataTable_To_dtbMain_Syori(11, .gudtOutTable_1)         '-- [[売上情報]]
                End If
            End If

        End With

        Return RtnStatus
    End Function
    ''' <summary>
    ''' Same run as FncALL_Data_Get, but with gblnKIKAKU_KMF on and the selection's store and 企画
    ''' code passed in. The result rows are added as type 12 into codes 28, 15 and 16, and a cancel
    ''' returns False.
    ''' </summary>
    Private Function FncKIKAKU_Data_Get() As Boolean

        Dim RtnStatus As Boolean = True

        With gfrm集計明細

            Call .subPara_new()
            .gintDataTableNo = 1                 ' データテーブルNo
            .gintBaraType = 0                   '1:表示のみ 0:データ取得のみ
            .gblnFrmDisp = True                  ' 集計明細リストフォーム表示 True:有り False:無し
            .gintTanaDate = 0                   ' 棚卸期間日付区分

            .gblnKIKAKU_KMF = True

            .gintKIKAKU_TENPO = mudtKIKAKU(mintKIKAKU_CO).intTenpo
            .gintKIKAKU_CD = mudtKIKAKU(mintKIKAKU_CO).intKIKAKU

            .gPara基本(3).intGroup = 0                                          ' 基本項目(店舗)のグループNo
            .gPara基本(1).blnWhereFlag = True                                   ' BLNWhereFlag = True 

            .gPara基本(1).lngFrom = mudtKIKAKU(mintKIKAKU_CO).intstrDate        '開始
            .gPara基本(1).lngTo = mudtKIKAKU(mintKIKAKU_CO).intENDDate         '終了

            If mudtKIKAKU(mintKIKAKU_CO).intTenpo <> 99999 Then
                .gPara基本(3).blnWhereFlag = True                        ' BLNWhereFlag = True 
                .gPara基本(3).lngFrom = mudtKIKAKU(mintKIKAKU_CO).intTenpo  '開始
                .gPara基本(3).lngTo = mudtKIKAKU(mintKIKAKU_CO).intTenpo    '終了
            End If

            .gPara取得(51).blnGetFlag = True                               ' 理由名称
            .gPara取得(39).blnGetFlag = True                               ' 区分名称
            .gPara明細(1).blnGetFlag = True                              ' レジ№
            .gPara明細(4).blnGetFlag = True                              ' 客区分
            .gPara明細(6).blnGetFlag = True                              ' 分類

            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

            .ShowDialog()

            If .gblnCancel = True Then
                RtnStatus = False
            Else

                If .gudtOutTable_1.Rows.Count > 0 Then
                    Call subDataTable_To_dtbMain_Syori(12, .gudtOutTable_1)         '-- [[売上情報]]
                End If
            End If

        End With
        Return RtnStatus
    End Function

    ''' <summary>
    ''' Each ratio reads only codes filled by the fetch steps (4, 8, 10, 11, 15, 16, 26, 27, 28) and
    ''' never another ratio, so these lines can be reordered freely. Codes 5, 21 and 22 are percentages:
    ''' with code 4 = 150 and code 26 = 3,000 code 5 gets 150 / 3000 * 100 = 5.
    ''' </summary>
    Private Sub Sub内部計算()


        Call subData_To_dtbMain_Syori(5, FncSub内部計算_Sub(4, 26) * 100)

        ' Code 12 is code 10 divided by code 11; 50,000 and 40 give 1,250.
        Call subData_To_dtbMain_Syori(12, FncSub内部計算_Sub(10, 11))

        Call subData_To_dtbMain_Syori(13, FncSub内部計算_Sub(10, 27))

        Call subData_To_dtbMain_Syori(14, FncSub内部計算_Sub(27, 11))

        Call subData_To_dtbMain_Syori(17, FncSub内部計算_Sub(15, 16))

        Call subData_To_dtbMain_Syori(18, FncSub内部計算_Sub(15, 28))

        Call subData_To_dtbMain_Syori(19, FncSub内部計算_Sub(28, 16))

        ' Code 16 at 60 against code 4 at 150 gives code 21 = 60 / 150 * 100 = 40.
        Call subData_To_dtbMain_Syori(21, FncSub内部計算_Sub(16, 4) * 100)

        Call subData_To_dtbMain_Syori(22, FncSub内部計算_Sub(15, 10) * 100)

        ' Code 23 is code 8 divided by code 16; with either at zero or below it gets 0.
        Call subData_To_dtbMain_Syori(23, FncSub内部計算_Sub(8, 16))

    End Sub


    ''' <summary>
    ''' Returns the value of intCodeU divided by the value of intcodeD in the current column. It
    ''' returns 0 when either is zero or negative, which also rules out division by zero. For
    ''' example, 150 and 3,000 give 0.05, while 150 and 0 give 0.
    ''' </summary>
    Private Function FncSub内部計算_Sub(ByVal intCodeU As Integer, ByVal intcodeD As Integer) As Decimal

        Dim decURI As Decimal
        Dim decHEN As Decimal
        Dim decRes As Decimal = 0

        decURI = fncDataGet(intCodeU)
        decHEN = fncDataGet(intcodeD)

        If decURI <= 0 Or decHEN <= 0 Then

        Else
            decRes = decURI / decHEN
        End If

        Return decRes
    End Function
    ''' <summary>
    ''' Reads the current selection's column; it gives 0 when the code has no row or when
    ''' mintKIKAKU_CO is outside 1 to 8.
    ''' </summary>
    Private Function fncDataGet(ByVal intCode As Integer) As Decimal

        Dim objKey(0) As Object
        Dim RowFind As DataRow

        fncDataGet = 0

        objKey(0) = intCode         'コード
        RowFind = gdtbMain_Disp.Rows.Find(objKey)
        If RowFind Is Nothing Then
        Else
            Select Case mintKIKAKU_CO
                Case 1
                    fncDataGet = RowFind("DEC1")

                Case 2
                    fncDataGet = RowFind("DEC2")

                Case 3
                    fncDataGet = RowFind("DEC3")

                Case 4
                    fncDataGet = RowFind("DEC4")

                Case 5
                    fncDataGet = RowFind("DEC5")

                Case 6
                    fncDataGet = RowFind("DEC6")

                Case 7
                    fncDataGet = RowFind("DEC7")

                Case 8
                    fncDataGet = RowFind("DEC8")

            End Select
        End If

        Return fncDataGet
    End Function

    ''' <summary>
    ''' Copies codes 2 to 5, 8, 10 to 19, 21 to 23, 25 and 26 to the same codes in gdtbMain_DispPR.
    ''' Codes 1, 6, 7, 9, 20, 24 and 27 to 30 keep the fresh rows made at the start of the fetch.
    ''' </summary>
    Private Sub subPrint_Table_Format()

        subPrint_Table_Format_Go(2, 2)
        subPrint_Table_Format_Go(3, 3)
        subPrint_Table_Format_Go(4, 4)
        subPrint_Table_Format_Go(5, 5)

        subPrint_Table_Format_Go(8, 8)

        subPrint_Table_Format_Go(10, 10)       '企画売上/売上金額
        subPrint_Table_Format_Go(11, 11)       '企画売上/客数
        subPrint_Table_Format_Go(12, 12)

        subPrint_Table_Format_Go(13, 13)
        subPrint_Table_Format_Go(14, 14)
        subPrint_Table_Format_Go(15, 15)

        subPrint_Table_Format_Go(16, 16)
        subPrint_Table_Format_Go(17, 17)
        subPrint_Table_Format_Go(18, 18)

        subPrint_Table_Format_Go(19, 19)

        subPrint_Table_Format_Go(21, 21)
        subPrint_Table_Format_Go(22, 22)

        subPrint_Table_Format_Go(23, 23)

        subPrint_Table_Format_Go(25, 25)       '企画売上/登録顧客数	
        subPrint_Table_Format_Go(26, 26)       '企画売上/有効顧客数	


    End Sub
    ''' <summary>
    ''' Copies all eight DEC columns of source code intSou into the print row for code intOuT,
    ''' whatever the number of selections. If either row is missing, nothing is copied.
    ''' </summary>
    Private Sub subPrint_Table_Format_Go(ByVal intOuT As Integer, ByVal intSou As Integer)

        Dim objKey(0) As Object
        Dim objKey_OUT(0) As Object
        Dim RowFind As DataRow
        Dim RowFind_PR As DataRow

        objKey(0) = intSou         'コード
        objKey_OUT(0) = intOuT  '→

        RowFind = gdtbMain_Disp.Rows.Find(objKey)
        If RowFind Is Nothing Then
        Else

            RowFind_PR = gdtbMain_DispPR.Rows.Find(objKey_OUT)
            If RowFind_PR Is Nothing Then
            Else

                ' CODE is rewritten with the value it already holds, since Find matched on it.
                RowFind_PR.Item("CODE") = intOuT
                RowFind_PR.Item("DEC1") = RowFind.Item("DEC1")
                RowFind_PR.Item("DEC2") = RowFind.Item("DEC2")
                RowFind_PR.Item("DEC3") = RowFind.Item("DEC3")
                RowFind_PR.Item("DEC4") = RowFind.Item("DEC4")
                RowFind_PR.Item("DEC5") = RowFind.Item("DEC5")
                RowFind_PR.Item("DEC6") = RowFind.Item("DEC6")
                RowFind_PR.Item("DEC7") = RowFind.Item("DEC7")
                RowFind_PR.Item("DEC8") = RowFind.Item("DEC8")

            End If
        End If

    End Sub


End Class
