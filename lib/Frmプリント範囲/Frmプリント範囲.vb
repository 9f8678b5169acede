''' <summary>The range screen and the master list that the program's forms share.</summary>
Public Module mFrmプリント範囲
    ''' <summary>
    ''' Each of these is a single shared instance. sub自由選択 reuses gFrmMs_Get for every pick, so each
    ''' call refills the same dialog rather than building a new one.
    ''' </summary>
    Public gFrmプリント範囲 As New Frmプリント範囲
    Public gFrmMs_Get As New FrmMs_Get
End Module

''' <summary>
''' プリント範囲: the range screen. Every item of gudt項目Data whose Flag is 1 gets its label and
''' From (and, with ToTxtFlag 1, To) box; check groups 1..2 and radio groups 1..3 whose Flag is 1 get a
''' group box. A box's code is its item number; Got gives 100 + the free-selection number for the boxes
''' that have one (101 店舗, 102 部門, 104 メーカー, 105 季節). Function keys raise Frmプリント範囲_Out.
''' </summary>
Public Class Frmプリント範囲
    Inherits Form

    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Disp_New_Go()
    ''' <summary>
    ''' Carries the function key number 1..24. It is raised after the form's own handling of keys 3,
    ''' 12 and 13.
    ''' </summary>
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    ''' <summary>
    ''' TxtIn, Lost and Txtchg carry the box's Tag, which is the item number 1..23. Got instead
    ''' carries the mintGotCode value for that item.
    ''' </summary>
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
    Public Event Frmプリント範囲_Got(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    ''' <summary>
    ''' Each radio event carries the choice number n and is raised only for the button that became
    ''' checked. The two check events fire on both checking and unchecking.
    ''' </summary>
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

    Public WithEvents CntHP As New cntHaedPanel.cntHeadPanel
    Public WithEvents CntFP As New cntFkeyPanel.cntFkeyPanel
    ''' <summary>
    ''' Index 0 is unused. subFkey_Function copies entries 1..24 to the key panel.
    ''' </summary>
    Public Fkey(24) As Boolean                  'F1～F24 の使用区分(subFkey_Function で反映)
    Public mblnChk_Cancel As Boolean            'True なら次の1回の入力チェックをしない
    Public mblnERR_On As Boolean                '入力エラー中
    Public glngIni担当者 As Long
    Public gobjCommDB As clsCommDB
    Public mcnnMate As NpgsqlConnection
    Public mstr画面定義_File As String
    Public gudtCommandData() As udtCommandData
    Public gudtチェックボックス項目Data() As udtボックス項目Data
    Public gudtラジオボックス項目Data() As udtボックス項目Data
    Public gudt項目Data() As udt項目Data

    ''' <summary>
    ''' Slot 0 of these arrays stays empty. The index equals the item number, the boxes' Tag, and
    ''' the index into gudt項目Data and mintGotCode.
    ''' </summary>
    Private mlbl(23) As Label
    Private mtxtFrom(23) As NnsTextBox.NnsTextBox
    Private mtxtTo(23) As NnsTextBox.NnsTextBox
    Public lbl店舗 As Label, lbl日付 As Label, lblレポート As Label
    Public txt店舗From As NnsTextBox.NnsTextBox, txt店舗To As NnsTextBox.NnsTextBox, txt日付From As NnsTextBox.NnsTextBox, txt日付To As NnsTextBox.NnsTextBox
    Public txtレポートFrom As NnsTextBox.NnsTextBox, txtレポートTo As NnsTextBox.NnsTextBox, txt年月日From As NnsTextBox.NnsTextBox
    Public txt部門From As NnsTextBox.NnsTextBox, txtメーカーFrom As NnsTextBox.NnsTextBox, txt期FromTo As NnsTextBox.NnsTextBox
    ''' <summary>
    ''' Position i holds the Got code for item i. Most positions equal i; only items 1, 6, 8 and 19
    ''' are remapped. For example, entering txt部門From (Tag 6) raises Got(102), and entering
    ''' txt日付From (Tag 3) raises Got(3).
    ''' </summary>
    Private Shared ReadOnly mintGotCode() As Integer = {0, 101, 2, 3, 4, 5, 102, 7, 104, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 105, 20, 21, 22, 23}

    ''' <summary>
    ''' Builds all 23 label/From/To sets hidden and disabled. Their text, size and visibility come
    ''' only in Load, so gudt項目Data must be filled before the form is shown.
    ''' </summary>
    Public Sub New()
        Text = "プリント範囲"
        ClientSize = New Size(1013, 708)
        StartPosition = FormStartPosition.CenterScreen
        ControlBox = False
        ' Lets Frmプリント範囲_KeyDown see function keys before the focused text box does.
        KeyPreview = True
        CntFP.Location = New Point(0, 608)
        Controls.Add(CntHP)
        Controls.Add(CntFP)
        For i As Integer = 1 To 23
            mlbl(i) = New Label With {.AutoSize = False, .TextAlign = ContentAlignment.MiddleRight, .Visible = False}
            ' Tag = i lets the shared handlers below recover the item number from any box.
            mtxtFrom(i) = New NnsTextBox.NnsTextBox With {.Name = "txtFrom" & i, .Tag = i, .Visible = False, .Enabled = False}
            mtxtTo(i) = New NnsTextBox.NnsTextBox With {.Name = "txtTo" & i, .Tag = i, .Visible = False, .Enabled = False}
            For Each txt In {mtxtFrom(i), mtxtTo(i)}
                AddHandler txt.Enter, AddressOf txt_Enter
                AddHandler txt.Leave, AddressOf txt_Leave
                AddHandler txt.TextChanged, AddressOf txt_TextChanged
                AddHandler txt.KeyDown, AddressOf txt_KeyDown
            Next
            Controls.AddRange({mlbl(i), mtxtFrom(i), mtxtTo(i)})
        Next
        ' These named fields are aliases of array entries, so both names reach the same control.
        lbl店舗 = mlbl(1) : txt店舗From = mtxtFrom(1) : txt店舗To = mtxtTo(1)
        lbl日付 = mlbl(3) : txt日付From = mtxtFrom(3) : txt日付To = mtxtTo(3)
        lblレポート = mlbl(14) : txtレポートFrom = mtxtFrom(14) : txtレポートTo = mtxtTo(14)
        txt部門From = mtxtFrom(6) : txtメーカーFrom = mtxtFrom(8) : txt期FromTo = mtxtFrom(19) : txt年月日From = mtxtFrom(20)
    End Sub

    ''' <summary>Fkey を各キーの使用区分にしてキーを表示し直す。</summary>
    Public Sub subFkey_Function()
        For i As Integer = 1 To 24
            CntFP.mcntFPintF_FUNC(i) = Fkey(i)
        Next
        CntFP.cntsubFP_Disp(1)
    End Sub

#Region "画面の組立て"

    Private Sub Frmプリント範囲_Load(sender As Object, e As EventArgs) Handles Me.Load
        For i As Integer = 1 To 23
            With gudt項目Data(i)
                ' An item is shown only when its Flag is exactly 1; any other value hides and
                ' disables both boxes and the label.
                Dim blnOn As Boolean = (.mintFlag = 1)
                mlbl(i).Text = .mstrName
                ' The label sits 150 px left of the From box and is 145 px wide, leaving a 5 px
                ' gap.
                mlbl(i).SetBounds(.mintPosX - 150, .mintPosY, 145, 20)
                mtxtFrom(i).MaxByte = .mintNnsMaxByte
                ' Width grows 8 px per byte plus 16. For example, MaxByte 4 gives 48 px.
                mtxtFrom(i).SetBounds(.mintPosX, .mintPosY, .mintNnsMaxByte * 8 + 16, 20)
                mtxtTo(i).MaxByte = .mintNnsMaxByte
                ' The To box starts 24 px after the From box ends. With MaxByte 4, From spans
                ' PosX..PosX+48 and To starts at PosX+72.
                mtxtTo(i).SetBounds(.mintPosX + .mintNnsMaxByte * 8 + 40, .mintPosY, .mintNnsMaxByte * 8 + 16, 20)
                ' From and To get adjacent tab stops. For example, mintIndex 3 gives 16 and 17, so
                ' Enter moves From→To→next item.
                mtxtFrom(i).TabIndex = .mintIndex * 2 + 10
                mtxtTo(i).TabIndex = .mintIndex * 2 + 11
                mlbl(i).Visible = blnOn
                mtxtFrom(i).Visible = blnOn : mtxtFrom(i).Enabled = blnOn
                ' To is shown only for an active item with ToTxtFlag 1, and its Enabled state
                ' follows its visibility.
                mtxtTo(i).Visible = blnOn AndAlso .mintToTxtFlag = 1 : mtxtTo(i).Enabled = mtxtTo(i).Visible
            End With
        Next
        ' Runs after layout so fncFormat can use each item's mintNoteFlag.
        subInit_Value()
        ' Element 0 of each group array is skipped; groups are numbered from 1.
        For g As Integer = 1 To gudtチェックボックス項目Data.Length - 1
            subGroup_Add(gudtチェックボックス項目Data, g, False)
        Next
        For g As Integer = 1 To gudtラジオボックス項目Data.Length - 1
            subGroup_Add(gudtラジオボックス項目Data, g, True)
        Next
    End Sub

    ''' <summary>各ボックスを項目の初期値(InitFrom/InitTo、日付は 0000/00/00 形式)に戻す。</summary>
    Private Sub subInit_Value()
        ' Suppresses the check in txt_Leave while every box is rewritten, so no error is raised
        ' mid-reset.
        mblnChk_Cancel = True
        For i As Integer = 1 To 23
            With gudt項目Data(i)
                ' Item 16 holds text initial values (mstrInitFrom/To); every other item is numeric
                ' and formatted.
                If i = 16 Then
                    mtxtFrom(i).Text = .mstrInitFrom
                    mtxtTo(i).Text = .mstrInitTo
                Else
                    mtxtFrom(i).Text = fncFormat(i, .mlngInitFrom)
                    mtxtTo(i).Text = fncFormat(i, .mlngInitTo)
                End If
            End With
        Next
        mblnChk_Cancel = False
        ' Clears the error flag but not the message line; the F3 path clears that separately.
        mblnERR_On = False
    End Sub

    Private Function fncFormat(ByVal i As Integer, ByVal lngValue As Long) As String
        ' NoteFlag 2 inserts slashes into the number. For example, 12345678 becomes "1234/56/78";
        ' other items get plain digits.
        If gudt項目Data(i).mintNoteFlag = 2 Then Return Format(lngValue, "0000/00/00")
        Return CStr(lngValue)
    End Function

    ''' <summary>Flag 1 のグループを、Flag の立った選択肢と _Chk の状態で置く。</summary>
    Private Sub subGroup_Add(ByVal udtData() As udtボックス項目Data, ByVal g As Integer, ByVal blnRadio As Boolean)
        ' Groups whose Flag is not 1 are skipped entirely, so no box or event exists for them.
        If udtData(g).mintFlag <> 1 Then Exit Sub
        Dim gbx As New GroupBox With {.Name = If(blnRadio, "gbxRbn", "gbxChk") & g, .Text = udtData(g).mstrGbxNm}
        gbx.SetBounds(udtData(g).mintLocationX, udtData(g).mintLocationY, udtData(g).mintSizeWidth, udtData(g).mintSizeHeight)
        ' Up to 8 choices per group; each one is read by name through fncBox.
        For n As Integer = 1 To 8
            If fncBox(udtData(g), n, "Flag") Then
                Dim chk As ButtonBase
                If blnRadio Then
                    Dim rbn As New RadioButton With {.Checked = fncBox(udtData(g), n, "_Chk")}
                    ' Checked is set in the initializer before the handler is attached, so the
                    ' initial state raises no event.
                    AddHandler rbn.CheckedChanged, AddressOf box_CheckedChanged
                    chk = rbn
                Else
                    Dim cbx As New CheckBox With {.Checked = fncBox(udtData(g), n, "_Chk")}
                    AddHandler cbx.CheckedChanged, AddressOf box_CheckedChanged
                    chk = cbx
                End If
                chk.Name = gbx.Name & "_" & n
                chk.Text = fncBox(udtData(g), n, "")
                ' The Tag holds {group, choice, 1 for radio / 0 for check}, which
                ' box_CheckedChanged reads back.
                chk.Tag = {g, n, If(blnRadio, 1, 0)}
                ' Every choice is 130×22 and positioned relative to the group box.
                chk.SetBounds(fncBox(udtData(g), n, "_X"), fncBox(udtData(g), n, "_Y"), 130, 22)
                gbx.Controls.Add(chk)
            End If
        Next
        Controls.Add(gbx)
    End Sub

    ''' <summary>選択肢 n の欄(Flag, _X, _Y, 空白は名称, _Chk)を読む。</summary>
    Private Function fncBox(ByVal udt As udtボックス項目Data, ByVal n As Integer, ByVal strField As String) As Object
        ' Builds the field name from the choice number. For n = 3, "Flag" gives mblnchkNm3Flag,
        ' "_Chk" gives mblnchkNm3_Chk, "" gives mstrchkNm3, and "_X" gives mintchkNm3_X.
        Dim strName As String = If(strField = "Flag", "mblnchkNm" & n & "Flag", If(strField = "_Chk", "mblnchkNm" & n & "_Chk",
                                If(strField = "", "mstrchkNm" & n, "mintchkNm" & n & strField)))
        ' GetField returns Nothing for a name that is not a public field, and GetValue then
        ' throws. Callers convert the returned Object by late binding.
        Return GetType(udtボックス項目Data).GetField(strName).GetValue(udt)
    End Function

    Private Sub box_CheckedChanged(sender As Object, e As EventArgs)
        Dim chk As ButtonBase = sender
        Dim intTag() As Integer = chk.Tag
        Dim blnChecked As Boolean = If(TypeOf chk Is RadioButton, CType(chk, RadioButton).Checked, CType(chk, CheckBox).Checked)
        Dim udtData() As udtボックス項目Data = If(intTag(2) = 1, gudtラジオボックス項目Data, gudtチェックボックス項目Data)
        Dim obj As ValueType = udtData(intTag(0))      'ValueType: VB copies an Object box before SetValue
        GetType(udtボックス項目Data).GetField("mblnchkNm" & intTag(1) & "_Chk").SetValue(obj, blnChecked)
        ' Writes the changed copy back into the array, so later reads of _Chk see the current
        ' state.
        udtData(intTag(0)) = obj
        If intTag(2) = 1 Then
            ' Switching radios raises CheckedChanged for both the old and the new button. Both
            ' update _Chk, but only the newly checked one raises an event.
            If Not blnChecked Then Exit Sub
            ' Radio groups above 3 still update their data but raise no event.
            Select Case intTag(0)
                Case 1 : RaiseEvent Frmプリント範囲_Rbn1Chg(intTag(1))
                Case 2 : RaiseEvent Frmプリント範囲_Rbn2Chg(intTag(1))
                Case 3 : RaiseEvent Frmプリント範囲_Rbn3Chg(intTag(1))
            End Select
        ElseIf intTag(0) = 1 Then
            RaiseEvent Frmプリント範囲_Chk1Chg(intTag(1))
        Else
            RaiseEvent Frmプリント範囲_Chk2chg(intTag(1))
        End If
    End Sub

    Private Sub Frmプリント範囲_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Raised after the form is on screen, always in this order: ShownGo, then Disp_New_Go.
        RaiseEvent Frmプリント範囲_ShownGo()
        RaiseEvent Frmプリント範囲_Disp_New_Go()
    End Sub

#End Region

#Region "入力とチェック"

    Private Sub txt_Enter(sender As Object, e As EventArgs)
        RaiseEvent Frmプリント範囲_Got(mintGotCode(CType(sender, Control).Tag))
    End Sub

    Private Sub txt_TextChanged(sender As Object, e As EventArgs)
        RaiseEvent Frmプリント範囲_Txtchg(CType(sender, Control).Tag)
    End Sub

    Private Sub txt_KeyDown(sender As Object, e As KeyEventArgs)
        ' Enter raises TxtIn, then moves forward in tab order among the form's direct children,
        ' wrapping at the end. Leaving the box then runs the check in txt_Leave.
        If e.KeyCode = Keys.Enter Then
            RaiseEvent Frmプリント範囲_TxtIn(CType(sender, Control).Tag)
            SelectNextControl(sender, True, True, False, True)
            ' Stops the Enter key from reaching the text box.
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub txt_Leave(sender As Object, e As EventArgs)
        Dim i As Integer = CType(sender, Control).Tag
        ' The check runs unless mblnChk_Cancel is set. Lost is raised either way, after the check,
        ' so handlers can read mblnERR_On.
        If Not mblnChk_Cancel Then
            fncChk(i)
        End If
        RaiseEvent Frmプリント範囲_Lost(i)
    End Sub

    ''' <summary>
    ''' 項目 i のボックスをチェックする: 数値(日付は yyyymmdd か yyyy/MM/dd)、InitFrom～InitTo の内、From が To
    ''' を越えないこと(16 品番は文字の大小だけ)。誤りは mblnERR_On とメッセージ行に項目の説明、正しければ消す。
    ''' </summary>
    Private Function fncChk(ByVal i As Integer) As Boolean
        Dim blnOK As Boolean = True
        With gudt項目Data(i)
            If i = 16 Then
                ' Item 16 is compared as ordinal text and has no range check; only From ≤ To
                ' matters. For example, "A10" ≤ "A9" passes.
                blnOK = Not mtxtTo(i).Visible OrElse String.CompareOrdinal(mtxtFrom(i).Text.Trim, mtxtTo(i).Text.Trim) <= 0
            Else
                Dim lngValue(1) As Long
                ' A hidden To box is not checked.
                Dim txts() As NnsTextBox.NnsTextBox = If(mtxtTo(i).Visible, {mtxtFrom(i), mtxtTo(i)}, {mtxtFrom(i)})
                For n As Integer = 0 To txts.Length - 1
                    ' Removing slashes lets a formatted date "1234/56/78" be read back as
                    ' 12345678.
                    Dim strText As String = Replace(txts(n).Text.Trim, "/", "")
                    ' Empty, non-digit or over-15-character input fails. The length limit keeps
                    ' CLng within the Long range.
                    If strText = "" OrElse Not strText.All(AddressOf Char.IsDigit) OrElse strText.Length > 15 Then
                        blnOK = False
                    Else
                        lngValue(n) = CLng(strText)
                        ' The initial From/To values double as the allowed bounds.
                        If lngValue(n) < .mlngInitFrom OrElse lngValue(n) > .mlngInitTo Then blnOK = False
                        ' Reformats a box only while everything checked so far is valid.
                        If blnOK Then txts(n).Text = fncFormat(i, lngValue(n))
                    End If
                Next
                ' Order is compared only when both boxes are valid. For example, From 5 and To 3
                ' fails.
                If blnOK AndAlso txts.Length = 2 AndAlso lngValue(0) > lngValue(1) Then blnOK = False
            End If
            mblnERR_On = Not blnOK
            ' On failure the item's mstrMemo1 is shown; on success the message is cleared.
            CntFP.mcntFPstrMsg = If(blnOK, "", .mstrMemo1.Trim)
        End With
        CntFP.cntsubFP_Disp(5)
        Return blnOK
    End Function

    ''' <summary>表示中の全項目をチェックする(最初の誤りで止まる)。</summary>
    Private Function fncChk_All() As Boolean
        For i As Integer = 1 To 23
            ' Stops at the first failing item, so the message line and mblnERR_On describe that
            ' item.
            If mtxtFrom(i).Visible AndAlso Not fncChk(i) Then Return False
        Next
        Return True
    End Function

#End Region

#Region "ファンクションキー"

    Private Sub Frmプリント範囲_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 Then
            ' F1..F12 map to 1..12, and Shift adds 12. For example, Shift+F1 gives 13, the 担当者
            ' key.
            CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
            ' Keeps the focused text box from also acting on the key.
            e.Handled = True
        End If
    End Sub

    ''' <summary>3 中止は入力を初期値に戻し、12 実行は全項目をチェックし、13 担当者は担当者を変える。その後 Out を起こす。</summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Select Case e
            Case 3
                subInit_Value()
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
            Case 12
                ' Out(12) follows whatever the outcome; listeners can read mblnERR_On, which a
                ' failing fncChk leaves True.
                fncChk_All()
            Case 13
                sub担当者入力()
        End Select
        ' Raised for every key, including 3, 12 and 13 after their own handling.
        RaiseEvent Frmプリント範囲_Out(e)
    End Sub

    ''' <summary>担当者番号を聞き、担当者マスタにあれば glngIni担当者 とヘッダー 8 に置く。無ければ断る。</summary>
    Private Sub sub担当者入力()
        ' Offers the current number padded to 5 digits. For example, 42 is shown as "00042".
        Dim strIn As String = InputBox("担当者番号を入力してください。", "担当者", Format(glngIni担当者, "00000")).Trim
        ' An empty answer, which is also what Cancel returns, leaves the current 担当者 unchanged.
        If strIn = "" Then Exit Sub
        ' Digit and length checks come before CLng, so the conversion cannot overflow. Rows.Find
        ' needs gdtbTanto to have a primary key.
        If Not strIn.All(AddressOf Char.IsDigit) OrElse strIn.Length > 9 OrElse gdtbTanto.Rows.Find(CLng(strIn)) Is Nothing Then
            MsgBox("担当者 " & strIn & " は登録されていません。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        glngIni担当者 = CLng(strIn)
        ' Header slot 8 shows the new number.
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
        CntHP.mcntHP_Disp()
    End Sub

#End Region

#Region "自由選択"

    Public Sub Sub店舗自由選択()
        ' Lists every store row sorted by CD, with CD as the code column.
        sub自由選択(1, gdtbTenpo.Select("", "CD"), "CD")
    End Sub

    Public Sub Sub部門自由選択()
        ' Lists the sname rows whose MAIN equals item 6's mintHome, sorted by SUB, with SUB as the
        ' code.
        sub自由選択(6, gdtbsname.Select("MAIN = " & gudt項目Data(6).mintHome, "SUB"), "SUB")
    End Sub

    Public Sub Subメーカー自由選択()
        sub自由選択(8, gdtbsname.Select("MAIN = " & gudt項目Data(8).mintHome, "SUB"), "SUB")
    End Sub

    Public Sub Sub季節自由選択()
        sub自由選択(19, gdtbsname.Select("MAIN = " & gudt項目Data(19).mintHome, "SUB"), "SUB")
    End Sub

    ''' <summary>マスタの一覧を gFrmMs_Get で見せ、選ばれたコードを項目 i のボックスに置く。</summary>
    Private Sub sub自由選択(ByVal i As Integer, ByVal dtrList() As DataRow, ByVal strCD As String)
        ' The dialog title is the item label with "*" and ":" removed.
        Dim strCode As String = gFrmMs_Get.fnc選択(mlbl(i).Text.Replace("*", "").Replace(":", "").Trim, dtrList, strCD)
        If strCode = "" Then Exit Sub
        ' The same code goes into From and To, so the range covers that one code. To is set even
        ' when it is hidden.
        mtxtFrom(i).Text = strCode
        mtxtTo(i).Text = strCode
    End Sub

#End Region

End Class

''' <summary>マスタ一覧: codes and names to pick one from (double click, Enter or OK).</summary>
Public Class FrmMs_Get
    Inherits Form

    Public mcnnMate As NpgsqlConnection
    Private dgvList As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
                                              .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False, .RowHeadersVisible = False}
    ''' <summary>
    ''' DialogResult OK makes the button close the modal dialog.
    ''' </summary>
    Private WithEvents btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

    Public Sub New()
        ClientSize = New Size(360, 420)
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(dgvList)
        Controls.Add(btnOK)
        AcceptButton = btnOK
        ' A double click accepts the current row the same way OK does.
        AddHandler dgvList.CellDoubleClick, Sub() DialogResult = DialogResult.OK
    End Sub

    ' The grid would take Enter to move to the next row; here it picks the current one.
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' Keys other than Enter keep the default handling.
        If keyData <> Keys.Enter Then Return MyBase.ProcessCmdKey(msg, keyData)
        DialogResult = DialogResult.OK
        Return True
    End Function

    ''' <summary>一覧を見せ、選ばれた行のコードを返す(取消は "")。</summary>
    Public Function fnc選択(ByVal strTitle As String, ByVal dtrList() As DataRow, ByVal strCD As String) As String
        Text = strTitle & " 選択"
        ' A new table on each call replaces the previous list.
        Dim dtb As New DataTable
        dtb.Columns.Add("コード", GetType(Long))
        dtb.Columns.Add("名称", GetType(String))
        For Each dtr In dtrList
            ' Each row needs the strCD column and an NM column.
            dtb.Rows.Add(dtr(strCD), dtr("NM"))
        Next
        dgvList.DataSource = dtb
        ' Returns "" when the dialog closes without OK or when no row is current.
        If ShowDialog() <> DialogResult.OK OrElse dgvList.CurrentRow Is Nothing Then Return ""
        ' The code is returned as text. For example, the Long 7 becomes "7".
        Return CStr(dgvList.CurrentRow.Cells(0).Value)
    End Function
End Class
