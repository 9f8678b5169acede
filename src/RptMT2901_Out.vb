''' <summary>
''' Builds an ActiveReports listing from the global table gdtbMain_DispPR, with one detail line per
''' table row. The constructor loads the embedded layout and binds its sections and controls by
''' position. DataInitialize then fills the page and group headers from global values and from the
''' condition array mudtKIKAKU, registers the unbound fields and sets the progress total. The engine
''' calls FetchData repeatedly; each call reads the row at mintI and uses its CODE to hide the line,
''' print only a name, or print up to eight formatted values. Detail_Format shades detail lines in
''' alternation using the counter i, which DataInitialize resets.
''' </summary>
Public Class RptMT2901_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Zero-based cursor into gdtbMain_DispPR. FetchData reads the row at this index and then
    ''' advances it, so it also counts the rows consumed so far.
    ''' </summary>
    Dim mintI As Integer = 0
    ''' <summary>
    ''' Counter that decides the stripe colour in Detail_Format. The loop in FetchData declares its
    ''' own local i, which hides this field, so that loop never disturbs the striping.
    ''' </summary>
    Dim i As Integer = 1
    Dim mintGyo As Integer
    Dim mintDataMax As Integer

    ''' <summary>
    ''' Evaluated when the report instance is created, before DataInitialize runs. The global table
    ''' must already be filled at construction time, and rows added later are never fetched.
    ''' </summary>
    Dim mintDetailMax As Integer = gdtbMain_DispPR.Rows.Count

    Dim mintMaxPage As Integer
    Dim mintPage As Integer

    Dim mbln1LinePrint As Boolean

    Dim mintSeq As Integer                '条件SEQ
    Dim mintTenpo As Integer              '条件店舗
    Dim mintInitFlag As Integer           '初期化フラグ

    ''' <summary>
    ''' Row being printed, set by FetchData and read there and by the fncDataFormat calls it makes.
    ''' </summary>
    Dim Row_M As System.Data.DataRow

    Private Sub RptMT2901_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize

        ' When the global flag is 1, txtTotalPage becomes a running summary over the whole report.
        ' The page-number box and Label5 are hidden, and Label6 is moved to a fixed left position.
        If gintIniTotalPage = 1 Then
            Me.Label6.Left = 9.66
            Me.txtTotalPage.SummaryRunning = Me.txtTotalPage.SummaryRunning.All
            Me.txtPage.Visible = False
            Me.Label5.Visible = False
        End If

        ' Fills the per-condition header labels before the fields are registered and the header
        ' text below is set.
        Call sub検索条件設定処理()

        ' Registers the unbound fields by name. FetchData and the assignments below write to these
        ' same names, so a name that is renamed here must also be renamed there.
        Fields.Add("PGMID")
        Fields.Add("VER")
        Fields.Add("SEQ")
        Fields.Add("DATE")
        Fields.Add("TITLE")
        Fields.Add("NAME")
        Fields.Add("DATA1")
        Fields.Add("DATA2")
        Fields.Add("DATA3")
        Fields.Add("DATA4")
        Fields.Add("DATA5")
        Fields.Add("DATA6")
        Fields.Add("DATA7")
        Fields.Add("DATA8")

        ' Starts the stripe counter at 0, so the first detail line gets White (0 Mod 2 = 0) and
        ' the second gets WhiteSmoke.
        i = 0

        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True

        ' ============================================================
        ' メインタイトル用文字列の編集
        ' ============================================================
        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER

        ' "#######0" prints the sequence with no grouping and no padding, so 42 gives "42" and 0
        ' gives "0".
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' The Japanese characters in the pattern are literal text around the date and time parts,
        ' so the field holds the whole caption along with the current time.
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")
        Me.Fields("TITLE").Value = gHeaderTitle

        Dim intI As Integer

        ' Element 2 of the shared header-item array provides both column-heading captions for this
        ' report.
        intI = 2
        lblH001.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1
        lblH002.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2

        ' Element 0 of the progress counter gets the total row count. FetchData writes the running
        ' count to element 1.
        gcntFP.mcntFPintPbar(0) = mintDetailMax

    End Sub


    Private Sub RptMT2901_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData
        ' Ends the data once the cursor passes the last index. With an empty table, mintDetailMax
        ' - 1 is -1, so the first call already returns EOF and no detail line prints.
        If mintI > mintDetailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If

        ' All eight value labels are hidden first because their visibility carries over from the
        ' previous row. Rows that do not turn them back on must not show stale values.
        lblData1.Visible = False
        lblData2.Visible = False
        lblData3.Visible = False
        lblData4.Visible = False
        lblData5.Visible = False
        lblData6.Visible = False
        lblData7.Visible = False
        lblData8.Visible = False

        Row_M = gdtbMain_DispPR.Rows(mintI)

        ' CODE is converted with CInt, so a row whose CODE is DBNull or not numeric raises
        ' InvalidCastException here.
        Select Case CInt(Row_M.Item("CODE"))
            Case 27, 28, 29, 30
                ' Codes 27 to 30 produce no visible line. The row is still consumed, because the
                ' cursor advance below runs for every branch.
                Detail.Visible = False
            Case Else
                Detail.Visible = True
                ' The NAME field is taken from mstrName using index 1 and the row's CODE, and it
                ' is set for every visible row.
                Fields("NAME").Value = mstrName(1, Row_M.Item("CODE"))

                Select Case CInt(Row_M.Item("CODE"))
                    ' For these codes only the name is printed. The value labels stay hidden from
                    ' the reset above, although the DATA fields keep whatever the previous row
                    ' left in them.
                    Case 1, 6, 7, 9, 20, 24
                        ' 通常行

                    Case Else
                        ' Shows one value per condition, reading DEC1 to DECn in the same order as
                        ' the header labels. A mintKIKAKU_Max above 8 has no effect past the
                        ' eighth, because the Select has no matching case.
                        For i As Integer = 1 To mintKIKAKU_Max
                            Select Case i
                                Case 1
                                    lblData1.Visible = True
                                    ' CODE is passed as an Object to an Integer parameter, so it
                                    ' is converted implicitly. The DEC column is converted to
                                    ' Decimal in the same way.
                                    Fields("DATA1").Value = fncDataFormat(Row_M.Item("CODE"), Row_M.Item("DEC1"))
                                Case 2
                                    lblData2.Visible = True
                                    Fields("DATA2").Value = fncDataFormat(Row_M.Item("CODE"), Row_M.Item("DEC2"))
                                Case 3
                                    lblData3.Visible = True
                                    Fields("DATA3").Value = fncDataFormat(Row_M.Item("CODE"), Row_M.Item("DEC3"))
                                Case 4
                                    lblData4.Visible = True
                                    Fields("DATA4").Value = fncDataFormat(Row_M.Item("CODE"), Row_M.Item("DEC4"))
                                Case 5
                                    lblData5.Visible = True
                                    Fields("DATA5").Value = fncDataFormat(Row_M.Item("CODE"), Row_M.Item("DEC5"))
                                Case 6
                                    lblData6.Visible = True
                                    Fields("DATA6").Value = fncDataFormat(Row_M.Item("CODE"), Row_M.Item("DEC6"))
                                Case 7
                                    lblData7.Visible = True
                                    Fields("DATA7").Value = fncDataFormat(Row_M.Item("CODE"), Row_M.Item("DEC7"))
                                Case 8
                                    lblData8.Visible = True
                                    Fields("DATA8").Value = fncDataFormat(Row_M.Item("CODE"), Row_M.Item("DEC8"))
                            End Select
                        Next

                End Select

        End Select


        ' Advances the cursor and reports it as the current progress count, then calls the
        ' progress display routine with argument 6.
        mintI = mintI + 1
        gcntFP.mcntFPintPbar(1) = mintI
        gcntFP.cntsubFP_Disp(6)
        ' Setting EOF to False tells the engine that this call produced a record to print.
        eArgs.EOF = False

    End Sub
    ''' <summary>
    ''' Chooses a display pattern by row code. For example, 1234.4 becomes "1,234" under the default
    ''' case and "1,234.40" under codes 12 to 14 or 17 to 19.
    ''' </summary>
    Private Function fncDataFormat(ByVal intType As Integer, ByVal decData As Decimal) As String
        Dim strWork As String = ""

        Select Case intType
            Case 2, 3
                ' Masks the digits into slash-separated groups, so 12345678 becomes "1234/56/78".
                ' Digits beyond eight are placed into the leading group.
                strWork = Format(decData, "0000/00/00")

            Case 5, 21, 22
                ' For percentage codes, zero prints as an empty cell instead of "0.00%". Any other
                ' value, such as 12.5, prints as "12.50%".
                If decData = 0 Then
                    strWork = ""
                Else
                    strWork = Format(decData, "#,##0.00") + "%"
                End If

            Case 12 To 14, 17 To 19

                strWork = Format(decData, "#,##0.00")

            Case Else

                strWork = Format(decData, "#,##0")
        End Select
        Return strWork

    End Function

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format

        ' Alternates between the two colours on each formatted detail line, based only on the
        ' parity of the counter and not on row data.
        If i Mod 2 = 0 Then
            Me.Detail.BackColor = System.Drawing.Color.White
        Else
            Me.Detail.BackColor = System.Drawing.Color.WhiteSmoke
        End If

        i += 1

    End Sub

    Public Sub New()
        MyBase.New()
        ' The layout must be loaded and the controls bound before any event handler touches labels
        ' such as lblH1 or lblData1.
        InitializeReport()
    End Sub

    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents GrpHead As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter

    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private lbl13 As DataDynamics.ActiveReports.Label
    Private lblH7 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private lblH3 As DataDynamics.ActiveReports.Label
    Private lblH2 As DataDynamics.ActiveReports.Label
    Private lblH1 As DataDynamics.ActiveReports.Label
    Private lblH8 As DataDynamics.ActiveReports.Label
    Private lblH001 As DataDynamics.ActiveReports.Label
    Private lblh17 As DataDynamics.ActiveReports.Label
    Private lblh16 As DataDynamics.ActiveReports.Label
    Private lblh15 As DataDynamics.ActiveReports.Label
    Private lblh14 As DataDynamics.ActiveReports.Label
    Private lblh13 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblh18 As DataDynamics.ActiveReports.Label
    Private lblH002 As DataDynamics.ActiveReports.Label
    Private lblData7 As DataDynamics.ActiveReports.Label
    Private lblData6 As DataDynamics.ActiveReports.Label
    Private lblData5 As DataDynamics.ActiveReports.Label
    Private lblData4 As DataDynamics.ActiveReports.Label
    Private lblData3 As DataDynamics.ActiveReports.Label
    Private lblData2 As DataDynamics.ActiveReports.Label
    Private lblData1 As DataDynamics.ActiveReports.Label
    Private Label12 As DataDynamics.ActiveReports.Label
    Private lblData8 As DataDynamics.ActiveReports.Label

    Public Sub InitializeReport()
        ' Loads the layout from the embedded resource "MT2901.RptMT2901_Out.rpx". Sections are
        ' looked up by name, but the controls below are bound by index, so their order in the
        ' layout must match these assignments exactly.
        Me.LoadLayout(Me.GetType, "MT2901.RptMT2901_Out.rpx")
        Me.PageHeader = Me.Sections("PageHeader")
        Me.GrpHead = Me.Sections("GrpHead")
        Me.Detail = Me.Sections("Detail")
        Me.GroupFooter1 = Me.Sections("GroupFooter1")
        Me.PageFooter = Me.Sections("PageFooter")
        Me.Label1 = Me.PageHeader.Controls(0)
        Me.Label3 = Me.PageHeader.Controls(1)
        Me.Label4 = Me.PageHeader.Controls(2)
        Me.txtSEQ = Me.PageHeader.Controls(3)
        Me.txtVer = Me.PageHeader.Controls(4)
        Me.txtPGMID = Me.PageHeader.Controls(5)
        Me.txtHead = Me.PageHeader.Controls(6)
        Me.lblDATE = Me.PageHeader.Controls(7)
        Me.txtPage = Me.PageHeader.Controls(8)
        Me.txtTotalPage = Me.PageHeader.Controls(9)
        Me.Label5 = Me.PageHeader.Controls(10)
        Me.Label6 = Me.PageHeader.Controls(11)
        Me.Line1 = Me.GrpHead.Controls(0)
        Me.lbl1 = Me.GrpHead.Controls(1)
        Me.lbl2 = Me.GrpHead.Controls(2)
        Me.lbl3 = Me.GrpHead.Controls(3)
        Me.lbl4 = Me.GrpHead.Controls(4)
        Me.lbl5 = Me.GrpHead.Controls(5)
        Me.lbl6 = Me.GrpHead.Controls(6)
        Me.lbl1Kara = Me.GrpHead.Controls(7)
        Me.lbl2Kara = Me.GrpHead.Controls(8)
        Me.lbl4Kara = Me.GrpHead.Controls(9)
        Me.lbl3Kara = Me.GrpHead.Controls(10)
        Me.lbl1From = Me.GrpHead.Controls(11)
        Me.lbl1To = Me.GrpHead.Controls(12)
        Me.lbl2From = Me.GrpHead.Controls(13)
        Me.lbl2To = Me.GrpHead.Controls(14)
        Me.lbl3From = Me.GrpHead.Controls(15)
        Me.lbl4From = Me.GrpHead.Controls(16)
        Me.lbl3To = Me.GrpHead.Controls(17)
        Me.lbl4To = Me.GrpHead.Controls(18)
        Me.lbl5Kara = Me.GrpHead.Controls(19)
        Me.lbl6Kara = Me.GrpHead.Controls(20)
        Me.lbl5From = Me.GrpHead.Controls(21)
        Me.lbl6From = Me.GrpHead.Controls(22)
        Me.lbl5To = Me.GrpHead.Controls(23)
        Me.lbl6To = Me.GrpHead.Controls(24)
        Me.lbl7 = Me.GrpHead.Controls(25)
        Me.lbl8 = Me.GrpHead.Controls(26)
        Me.lbl7Kara = Me.GrpHead.Controls(27)
        Me.lbl8Kara = Me.GrpHead.Controls(28)
        Me.lbl7From = Me.GrpHead.Controls(29)
        Me.lbl8From = Me.GrpHead.Controls(30)
        Me.lbl7To = Me.GrpHead.Controls(31)
        Me.lbl8To = Me.GrpHead.Controls(32)
        Me.lbl9 = Me.GrpHead.Controls(33)
        Me.lbl10 = Me.GrpHead.Controls(34)
        Me.lbl9Kara = Me.GrpHead.Controls(35)
        Me.lbl9From = Me.GrpHead.Controls(36)
        Me.lbl10From = Me.GrpHead.Controls(37)
        Me.lbl9To = Me.GrpHead.Controls(38)
        Me.lbl10To = Me.GrpHead.Controls(39)
        Me.lbl10Kara = Me.GrpHead.Controls(40)
        Me.LineHead = Me.GrpHead.Controls(41)
        Me.lbl12 = Me.GrpHead.Controls(42)
        Me.lbl11 = Me.GrpHead.Controls(43)
        Me.lbl13 = Me.GrpHead.Controls(44)
        Me.lblH7 = Me.GrpHead.Controls(45)
        Me.lblH6 = Me.GrpHead.Controls(46)
        Me.lblH5 = Me.GrpHead.Controls(47)
        Me.lblH4 = Me.GrpHead.Controls(48)
        Me.lblH3 = Me.GrpHead.Controls(49)
        Me.lblH2 = Me.GrpHead.Controls(50)
        Me.lblH1 = Me.GrpHead.Controls(51)
        Me.lblH8 = Me.GrpHead.Controls(52)
        Me.lblH001 = Me.GrpHead.Controls(53)
        Me.lblh17 = Me.GrpHead.Controls(54)
        Me.lblh16 = Me.GrpHead.Controls(55)
        Me.lblh15 = Me.GrpHead.Controls(56)
        Me.lblh14 = Me.GrpHead.Controls(57)
        Me.lblh13 = Me.GrpHead.Controls(58)
        Me.lblH12 = Me.GrpHead.Controls(59)
        Me.lblH11 = Me.GrpHead.Controls(60)
        Me.lblh18 = Me.GrpHead.Controls(61)
        Me.lblH002 = Me.GrpHead.Controls(62)
        ' Detail controls are bound by position, so lblData7 is at index 0 and lblData1 at index
        ' 6. Reordering the layout would swap which value appears in which column.
        Me.lblData7 = Me.Detail.Controls(0)
        Me.lblData6 = Me.Detail.Controls(1)
        Me.lblData5 = Me.Detail.Controls(2)
        Me.lblData4 = Me.Detail.Controls(3)
        Me.lblData3 = Me.Detail.Controls(4)
        Me.lblData2 = Me.Detail.Controls(5)
        Me.lblData1 = Me.Detail.Controls(6)
        Me.Label12 = Me.Detail.Controls(7)
        Me.lblData8 = Me.Detail.Controls(8)
    End Sub

    ''' <summary>
    ''' 条件設定時のコードを表示する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub sub検索条件設定処理()
        ' Shadows the class-level stripe counter i, so this loop leaves it untouched before
        ' DataInitialize resets it.
        Dim i As Integer


        ' Each condition up to the eighth turns on and fills a pair of header labels: its name,
        ' and its strTenpoNM text. Pairs beyond mintKIKAKU_Max keep the visibility set in the
        ' layout. When mintKIKAKU_Max is 0 or less, the loop body never runs.
        For i = 1 To mintKIKAKU_Max
            Select Case i
                Case 1
                    lblH1.Visible = True
                    lblH1.Text = mudtKIKAKU(i).strNM

                    lblH11.Visible = True
                    lblH11.Text = mudtKIKAKU(i).strTenpoNM

                Case 2
                    lblH2.Visible = True
                    lblH2.Text = mudtKIKAKU(i).strNM

                    lblH12.Visible = True
                    lblH12.Text = mudtKIKAKU(i).strTenpoNM

                Case 3
                    lblH3.Visible = True
                    lblH3.Text = mudtKIKAKU(i).strNM

                    lblh13.Visible = True
                    lblh13.Text = mudtKIKAKU(i).strTenpoNM

                Case 4
                    lblH4.Visible = True
                    lblH4.Text = mudtKIKAKU(i).strNM

                    lblh14.Visible = True
                    lblh14.Text = mudtKIKAKU(i).strTenpoNM

                Case 5
                    lblH5.Visible = True
                    lblH5.Text = mudtKIKAKU(i).strNM

                    lblh15.Visible = True
                    lblh15.Text = mudtKIKAKU(i).strTenpoNM

                Case 6
                    lblH6.Visible = True
                    lblH6.Text = mudtKIKAKU(i).strNM

                    lblh16.Visible = True
                    lblh16.Text = mudtKIKAKU(i).strTenpoNM

                Case 7
                    lblH7.Visible = True
                    lblH7.Text = mudtKIKAKU(i).strNM

                    lblh17.Visible = True
                    lblh17.Text = mudtKIKAKU(i).strTenpoNM

                Case 8
                    lblH8.Visible = True
                    lblH8.Text = mudtKIKAKU(i).strNM

                    lblh18.Visible = True
                    lblh18.Text = mudtKIKAKU(i).strTenpoNM
            End Select
        Next

    End Sub

    Private Sub sub検索条件設定処理_NotUse()
    End Sub

End Class
