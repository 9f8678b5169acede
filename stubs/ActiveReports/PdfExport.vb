' STAND-IN (part of the DataDynamics.ActiveReports stand-in): writes a run report's pages as a PDF
' file, handing the PDF work to PDFsharp, with Debian's IPA Gothic font embedded for the Japanese text.
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

Namespace Export

    Public Class PdfExport

        ''' <summary>Writes every page of doc to strFile.</summary>
        Public Shared Sub Export(ByVal doc As Document, ByVal strFile As String)
            If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New IpaFontResolver
            Using pdf As New PdfDocument
                For Each pag In doc.Pages
                    Dim pp = pdf.AddPage()
                    pp.Width = XUnit.FromInch(doc.PageWidth)
                    pp.Height = XUnit.FromInch(doc.PageHeight)
                    Using gfx = XGraphics.FromPdfPage(pp)
                        For Each itm In pag.Items
                            Dim rct As New XRect(itm.Rect.X * 72, itm.Rect.Y * 72, itm.Rect.Width * 72, itm.Rect.Height * 72)
                            Select Case itm.Kind
                                Case 1
                                    gfx.DrawLine(XPens.Black, rct.Left, rct.Top, rct.Right, rct.Bottom)
                                Case 2
                                    gfx.DrawRectangle(New XSolidBrush(XColor.FromArgb(itm.Color.ToArgb())), rct)
                                Case Else
                                    If itm.Border Then gfx.DrawRectangle(XPens.Black, rct)
                                    If itm.Text = "" Then Continue For
                                    Dim fnt As New XFont(Page.FontName, itm.FontSize, If(itm.Bold, XFontStyleEx.Bold, XFontStyleEx.Regular),
                                                         New XPdfFontOptions(PdfFontEncoding.Unicode))
                                    Dim fmt As New XStringFormat With {.LineAlignment = XLineAlignment.Center,
                                        .Alignment = If(itm.Alignment = "Right", XStringAlignment.Far, If(itm.Alignment = "Center", XStringAlignment.Center, XStringAlignment.Near))}
                                    gfx.DrawString(itm.Text, fnt, XBrushes.Black, rct, fmt)
                            End Select
                        Next
                    End Using
                Next
                pdf.Save(strFile)
            End Using
        End Sub

        ''' <summary>Every face is IPA Gothic (fonts-ipafont-gothic); bold is simulated.</summary>
        Private Class IpaFontResolver
            Implements IFontResolver

            Public Function ResolveTypeface(familyName As String, isBold As Boolean, isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
                ' Whatever family, weight or slant is asked for, this stub resolves to the one IPA
                ' Gothic face read from a fixed file, with bold simulated; ActiveReports itself
                ' embeds the fonts that each report control names.
                Return New FontResolverInfo(Page.FontName, isBold, isItalic)
            End Function

            Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
                Return System.IO.File.ReadAllBytes("/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf")
            End Function
        End Class

    End Class

End Namespace
