''' <summary>入力テキストボックス: a TextBox whose length counts Shift_JIS bytes (MaxByte, 0 = no limit).</summary>
Public Class NnsTextBox
    Inherits TextBox

    Private Shared Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Public Property MaxByte As Integer

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        ' Rejects a typed character when the text, with the selection replaced by it, would exceed
        ' MaxByte Shift_JIS bytes; control keys pass.
        If MaxByte > 0 AndAlso Not Char.IsControl(e.KeyChar) AndAlso
           Shift_JIS.GetByteCount(Text.Remove(SelectionStart, SelectionLength) & e.KeyChar) > MaxByte Then
            e.Handled = True
        End If
        MyBase.OnKeyPress(e)
    End Sub
End Class
