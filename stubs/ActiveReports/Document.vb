' STAND-IN (part of the DataDynamics.ActiveReports stand-in): the pages a report run makes, drawn on
' any Graphics in inches, shown by Viewer and printed through System.Drawing.Printing.
Imports System.Drawing.Printing

''' <summary>The pages of a run report.</summary>
Public Class Document
    Public Property PageWidth As Single = 11.69F
    Public Property PageHeight As Single = 8.27F
    Public ReadOnly Property Pages As New List(Of Page)

    ''' <summary>Draws page intIndex at sngDpi units to the inch of g.</summary>
    Public Sub DrawPage(ByVal g As Graphics, ByVal intIndex As Integer, ByVal sngDpi As Single)
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        For Each itm In Pages(intIndex).Items
            Dim rct As New RectangleF(itm.Rect.X * sngDpi, itm.Rect.Y * sngDpi, itm.Rect.Width * sngDpi, itm.Rect.Height * sngDpi)
            Select Case itm.Kind
                Case 1
                    g.DrawLine(Pens.Black, rct.Left, rct.Top, rct.Right, rct.Bottom)
                Case 2
                    Using br As New SolidBrush(itm.Color)
                        g.FillRectangle(br, rct)
                    End Using
                Case Else
                    If itm.Border Then g.DrawRectangle(Pens.Black, rct.X, rct.Y, rct.Width, rct.Height)
                    Using fnt As New Font(Page.FontName, itm.FontSize, If(itm.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Point),
                          fmt As New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.NoClip)
                        fmt.Alignment = If(itm.Alignment = "Right", StringAlignment.Far, If(itm.Alignment = "Center", StringAlignment.Center, StringAlignment.Near))
                        fmt.LineAlignment = StringAlignment.Center
                        g.DrawString(itm.Text, fnt, Brushes.Black, rct, fmt)
                    End Using
            End Select
        Next
    End Sub

    ''' <summary>Prints every page on strPrinter (blank: the default printer), landscape when the page is wider than high.</summary>
    Public Sub Print(ByVal strPrinter As String)
        Using pd As New PrintDocument
            If strPrinter <> "" Then pd.PrinterSettings.PrinterName = strPrinter
            pd.DefaultPageSettings.Landscape = PageWidth > PageHeight
            pd.DocumentName = "Report"
            Dim intPage As Integer = 0
            AddHandler pd.PrintPage, Sub(sender, e)
                                         e.Graphics.PageUnit = GraphicsUnit.Point
                                         e.Graphics.TranslateTransform(-e.PageSettings.HardMarginX * 0.72F, -e.PageSettings.HardMarginY * 0.72F)
                                         DrawPage(e.Graphics, intPage, 72)
                                         intPage += 1
                                         e.HasMorePages = intPage < Pages.Count
                                     End Sub
            pd.Print()
        End Using
    End Sub
End Class

''' <summary>One page: text boxes, lines and filled rectangles, in inches.</summary>
Public Class Page
    Public Const FontName As String = "IPAGothic"
    Public ReadOnly Property Items As New List(Of PageItem)

End Class

''' <summary>Kind 0 text, 1 line (Rect from its top-left to its bottom-right), 2 filled rectangle.</summary>
Public Class PageItem
    Public Kind As Integer
    Public Rect As RectangleF
    Public Text As String = ""
    Public FontSize As Single = 9
    Public Bold As Boolean
    Public Border As Boolean
    Public Alignment As String = "Left"
    Public Color As Color
    Friend Summary As Integer
End Class

''' <summary>Shows the pages of a document one under the other.</summary>
Public Class Viewer
    Inherits Panel

    Public Sub New()
        AutoScroll = True
        BackColor = Color.Gray
    End Sub

    Public Property Document As Document
        Get
            Return mdoc
        End Get
        Set(value As Document)
            mdoc = value
            Controls.Clear()
            Dim y As Integer = 8
            For i As Integer = 0 To mdoc.Pages.Count - 1
                Dim bmp As New Bitmap(CInt(mdoc.PageWidth * 96), CInt(mdoc.PageHeight * 96))
                bmp.SetResolution(96, 96)
                Using g = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    mdoc.DrawPage(g, i, 96)
                End Using
                Controls.Add(New PictureBox With {.Image = bmp, .Size = bmp.Size, .Location = New Point(8, y)})
                y += bmp.Height + 8
            Next
        End Set
    End Property
    Private mdoc As Document
End Class
