''' <summary>
''' ファンクションキーパネル: the message line and progress bar, keys F1..F12 and below them the
''' shifted keys F13..F24, each with a two-line name and colours. Only an enabled key
''' (mcntFPintF_FUNC) can be pressed; a press or cntFkey_Down_Chk raises cntFkey_Down with its number.
''' </summary>
Public Class cntFkeyPanel
    Inherits UserControl

    Public mcntFPintF_FUNC(24) As Boolean       '使用区分
    Public mcntFPstrL_NAME(24) As String        '表示名(上段)
    Public mcntFPstrB_NAME(24) As String        '表示名(下段)
    Public mcntFPcolBColor(24) As Color         '背景色
    Public mcntFPcolFColor(24) As Color         '文字色
    Public mcntFPstrMsg As String = ""          'メッセージ
    Public mcntFPintPbar(1) As Integer          '0 最大値、1 表示値

    Public Event cntFkey_Down(ByVal e As Integer)

    Private mbtn(24) As Button
    Private mlblMsg As New Label With {.Name = "lblMsg", .AutoSize = False, .BackColor = Color.White, .ForeColor = Color.Red}
    Private mpbr As New ProgressBar With {.Name = "pbrFP"}

    Public Sub New()
        Size = New Size(1016, 100)
        mlblMsg.SetBounds(2, 2, 760, 20)
        mpbr.SetBounds(766, 2, 246, 20)
        Controls.Add(mlblMsg)
        Controls.Add(mpbr)
        For i As Integer = 1 To 24
            mbtn(i) = New Button With {.Name = "btnF" & i, .Tag = i, .TabStop = False}
            mbtn(i).SetBounds(2 + ((i - 1) Mod 12) * 84, If(i <= 12, 24, 62), 82, 36)
            AddHandler mbtn(i).Click, AddressOf btn_Click
            Controls.Add(mbtn(i))
        Next
        mcntFP_Init()
    End Sub

    ''' <summary>全キーを未使用・空白にし、メッセージと進捗を消す。</summary>
    Public Sub mcntFP_Init()
        For i As Integer = 0 To 24
            mcntFPintF_FUNC(i) = False
            mcntFPstrL_NAME(i) = ""
            mcntFPstrB_NAME(i) = ""
            mcntFPcolBColor(i) = SystemColors.Control
            mcntFPcolFColor(i) = SystemColors.ControlText
        Next
        mcntFPstrMsg = ""
        mcntFPintPbar(0) = 0
        mcntFPintPbar(1) = 0
    End Sub

    ''' <summary>1 キー、5 メッセージ、6 進捗を表示し直す。</summary>
    Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        Select Case intMode
            Case 1
                For i As Integer = 1 To 24
                    mbtn(i).Text = mcntFPstrL_NAME(i) & vbCrLf & mcntFPstrB_NAME(i)
                    mbtn(i).BackColor = mcntFPcolBColor(i)
                    mbtn(i).ForeColor = mcntFPcolFColor(i)
                    mbtn(i).Visible = (mcntFPstrL_NAME(i) & mcntFPstrB_NAME(i)).Trim <> ""
                    mbtn(i).Enabled = mcntFPintF_FUNC(i)
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
                mlblMsg.Refresh()
            Case 6
                mpbr.Maximum = Math.Max(mcntFPintPbar(0), 0)
                mpbr.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbr.Maximum)
                mpbr.Refresh()
        End Select
    End Sub

    ''' <summary>キー intKey が使用中なら cntFkey_Down を起こす。</summary>
    Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
        If intKey >= 1 AndAlso intKey <= 24 AndAlso mcntFPintF_FUNC(intKey) Then
            RaiseEvent cntFkey_Down(intKey)
        End If
    End Sub

    Private Sub btn_Click(sender As Object, e As EventArgs)
        cntFkey_Down_Chk(CInt(CType(sender, Button).Tag))
    End Sub
End Class
