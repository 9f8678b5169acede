''' <summary>
''' ヘッダーパネル: slot 0 the title, 1 the program name, 2 the version, 3..10 caption and value pairs
''' (店舗番号, 端末番号, 担当者 …), 11 the printer (the default printer after mcntHP_Init).
''' </summary>
Public Class cntHeadPanel
    Inherits UserControl

    ''' <summary>
    ''' Setting an entry shows nothing until mcntHP_Disp copies all twelve entries to the labels.
    ''' </summary>
    Public mcntHP_NAME(11) As String
    Private mlbl(11) As Label

    Public Sub New()
        BackColor = Color.FromArgb(0, 0, 128)
        Size = New Size(1012, 100)
        ' Labels 3..10 sit 90 apart from x 8: label 3 at 8, label 10 at 638, ending at 726, clear
        ' of label 11 at 740.
        For i As Integer = 0 To 11
            mlbl(i) = New Label With {.Name = "lblHP" & i, .ForeColor = Color.White, .AutoSize = False}
            Controls.Add(mlbl(i))
        Next
        mlbl(0).Font = New Font(Font.FontFamily, 18, FontStyle.Bold)
        mlbl(0).TextAlign = ContentAlignment.MiddleCenter
        mlbl(0).SetBounds(250, 8, 512, 40)
        mlbl(1).SetBounds(8, 8, 230, 20)
        mlbl(2).SetBounds(800, 8, 200, 20)
        mlbl(2).TextAlign = ContentAlignment.TopRight
        For i As Integer = 3 To 10
            mlbl(i).SetBounds(8 + (i - 3) * 90, 66, 88, 20)
        Next
        mlbl(11).SetBounds(740, 66, 264, 20)
        mlbl(11).TextAlign = ContentAlignment.TopRight
    End Sub

    ''' <summary>全欄を空にし、11 に既定のプリンター名を置く。</summary>
    Public Sub mcntHP_Init()
        For i As Integer = 0 To 11
            mcntHP_NAME(i) = ""
        Next
        ' Any exception while reading the default printer is ignored, leaving slot 11 empty.
        Try
            mcntHP_NAME(11) = New System.Drawing.Printing.PrinterSettings().PrinterName
        Catch ex As Exception
        End Try
    End Sub

    Public Sub mcntHP_Disp()
        For i As Integer = 0 To 11
            mlbl(i).Text = mcntHP_NAME(i)
        Next
    End Sub
End Class
