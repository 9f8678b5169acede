' STAND-IN for the DataDynamics.ActiveReports report engine, a third-party renderer that no package
' registry serves; it is not rebuilt. It holds only what RptMT2901_Out.vb and mFrmRptPrint call: a
' layout read from an embedded XML file (inches), sections and controls by name and index, fields,
' and Run, which raises DataInitialize, then FetchData until EOF (with the Detail's Format before each
' detail is laid out) and lays the sections out on pages (Document.vb).
Imports System.Xml.Linq

''' <summary>A report: its sections come from LoadLayout; Run makes Document.</summary>
Public Class ActiveReport
    Implements IDisposable

    ''' <summary>Set EOF to False in FetchData to hand on one more record.</summary>
    Public Class FetchEventArgs
        Inherits EventArgs
        Public Property EOF As Boolean = True
    End Class

    Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
    Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

    Public ReadOnly Property Sections As New SectionCollection
    Public ReadOnly Property Fields As New FieldCollection
    Public Property Document As New Document
    Public Property PageWidth As Single = 11.69F
    Public Property PageHeight As Single = 8.27F
    Public Property Margin As Single = 0.4F

    ''' <summary>Reads the layout from the resource strName of the assembly of tType.</summary>
    Public Sub LoadLayout(ByVal tType As Type, ByVal strName As String)
        Dim xdoc As XDocument
        Using stm = tType.Assembly.GetManifestResourceStream(strName)
            If stm Is Nothing Then Throw New ArgumentException("layout resource not found: " & strName)
            xdoc = XDocument.Load(stm)
        End Using
        Dim root = xdoc.Root
        PageWidth = fncSingle(root, "PageWidth", PageWidth)
        PageHeight = fncSingle(root, "PageHeight", PageHeight)
        Margin = fncSingle(root, "Margin", Margin)
        Sections.Clear()
        For Each xs In root.Elements("Section")
            Dim sec As Section
            Select Case CStr(xs.Attribute("Type"))
                Case "PageHeader" : sec = New PageHeader
                Case "GroupHeader" : sec = New GroupHeader
                Case "GroupFooter" : sec = New GroupFooter
                Case "PageFooter" : sec = New PageFooter
                Case Else : sec = New Detail
            End Select
            sec.Name = CStr(xs.Attribute("Name"))
            sec.Height = fncSingle(xs, "Height", 0)
            sec.Visible = CStr(xs.Attribute("Visible")) <> "0"
            For Each xc In xs.Elements()
                Dim ctl As ARControl
                Select Case xc.Name.LocalName
                    Case "Line"
                        ctl = New Line With {.X2 = fncSingle(xc, "X2", 0), .Y2 = fncSingle(xc, "Y2", 0)}
                        ctl.Left = fncSingle(xc, "X1", 0)
                        ctl.Top = fncSingle(xc, "Y1", 0)
                    Case "TextBox"
                        Dim txt As New TextBox
                        txt.SummaryType = If(CStr(xc.Attribute("SummaryType")) = "PageCount", SummaryType.PageCount, SummaryType.None)
                        If xc.Attribute("SummaryRunning") IsNot Nothing Then txt.SummaryRunning = [Enum].Parse(GetType(SummaryRunning), CStr(xc.Attribute("SummaryRunning")))
                        ctl = txt
                    Case Else
                        ctl = New Label
                End Select
                ctl.Name = CStr(xc.Attribute("Name"))
                If Not TypeOf ctl Is Line Then
                    ctl.Left = fncSingle(xc, "Left", 0)
                    ctl.Top = fncSingle(xc, "Top", 0)
                End If
                ctl.Width = fncSingle(xc, "Width", 0)
                ctl.Height = fncSingle(xc, "Height", 0)
                ctl.Text = If(CStr(xc.Attribute("Text")), "")
                ctl.DataField = If(CStr(xc.Attribute("DataField")), "")
                ctl.FontSize = fncSingle(xc, "FontSize", 9)
                ctl.Bold = CStr(xc.Attribute("Bold")) = "1"
                ctl.Border = CStr(xc.Attribute("Border")) = "1"
                ctl.Alignment = If(CStr(xc.Attribute("Align")), "Left")
                ctl.Visible = CStr(xc.Attribute("Visible")) <> "0"
                sec.Controls.Add(ctl)
            Next
            Sections.Add(sec)
        Next
    End Sub

    Private Shared Function fncSingle(ByVal x As XElement, ByVal strName As String, ByVal sngDefault As Single) As Single
        Dim a = x.Attribute(strName)
        Return If(a Is Nothing, sngDefault, Single.Parse(a.Value, Globalization.CultureInfo.InvariantCulture))
    End Function

    ''' <summary>Runs the report into Document.</summary>
    Public Sub Run()
        Document = New Document With {.PageWidth = PageWidth, .PageHeight = PageHeight}
        RaiseEvent DataInitialize(Me, EventArgs.Empty)
        Dim pag As Page = Nothing
        Dim y As Single
        Do
            Dim e As New FetchEventArgs
            RaiseEvent FetchData(Me, e)
            If e.EOF Then Exit Do
            For Each sec As Section In Sections
                If TypeOf sec Is Detail Then
                    sec.OnFormat()
                    If sec.Visible Then
                        If pag Is Nothing OrElse y + sec.Height > fncBodyBottom() Then pag = fncNewPage(y)
                        y = fncLayout(sec, pag, y)
                    End If
                End If
            Next
        Loop
        If pag Is Nothing Then pag = fncNewPage(y)
        For Each sec As Section In Sections
            If TypeOf sec Is GroupFooter AndAlso sec.Visible Then
                sec.OnFormat()
                If y + sec.Height > fncBodyBottom() Then pag = fncNewPage(y)
                y = fncLayout(sec, pag, y)
            End If
        Next
        For p As Integer = 0 To Document.Pages.Count - 1
            For Each itm In Document.Pages(p).Items
                Select Case itm.Summary
                    Case 1 : itm.Text = CStr(p + 1)
                    Case 2 : itm.Text = CStr(Document.Pages.Count)
                End Select
            Next
        Next
    End Sub

    Private Function fncBodyBottom() As Single
        Dim sngFooter As Single = 0
        For Each sec As Section In Sections
            If TypeOf sec Is PageFooter AndAlso sec.Visible Then sngFooter += sec.Height
        Next
        Return PageHeight - Margin - sngFooter
    End Function

    ''' <summary>Starts a page: page header, the group header on the first page, page footer.</summary>
    Private Function fncNewPage(ByRef y As Single) As Page
        Dim pag As New Page
        Dim blnFirst As Boolean = Document.Pages.Count = 0
        Document.Pages.Add(pag)
        y = Margin
        For Each sec As Section In Sections
            If sec.Visible AndAlso (TypeOf sec Is PageHeader OrElse (blnFirst AndAlso TypeOf sec Is GroupHeader)) Then
                sec.OnFormat()
                y = fncLayout(sec, pag, y)
            End If
        Next
        Dim yFoot As Single = fncBodyBottom()
        For Each sec As Section In Sections
            If TypeOf sec Is PageFooter AndAlso sec.Visible Then
                sec.OnFormat()
                yFoot = fncLayout(sec, pag, yFoot)
            End If
        Next
        Return pag
    End Function

    ''' <summary>Places the visible controls of a section at y; bound controls take their field's value.</summary>
    Private Function fncLayout(ByVal sec As Section, ByVal pag As Page, ByVal y As Single) As Single
        If sec.BackColor <> Color.Empty AndAlso sec.BackColor <> Color.Transparent Then
            pag.Items.Add(New PageItem With {.Kind = 2, .Rect = New RectangleF(Margin, y, PageWidth - 2 * Margin, sec.Height), .Color = sec.BackColor})
        End If
        For Each ctl As ARControl In sec.Controls
            If Not ctl.Visible Then Continue For
            Dim itm As New PageItem With {.Rect = New RectangleF(Margin + ctl.Left, y + ctl.Top, ctl.Width, ctl.Height),
                                          .FontSize = ctl.FontSize, .Bold = ctl.Bold, .Border = ctl.Border, .Alignment = ctl.Alignment, .Color = Color.Black}
            If TypeOf ctl Is Line Then
                Dim lin As Line = ctl
                itm.Kind = 1
                itm.Rect = RectangleF.FromLTRB(Margin + lin.Left, y + lin.Top, Margin + lin.X2, y + lin.Y2)
            ElseIf TypeOf ctl Is TextBox AndAlso CType(ctl, TextBox).SummaryType = SummaryType.PageCount Then
                itm.Summary = If(CType(ctl, TextBox).SummaryRunning = SummaryRunning.None, 1, 2)
            ElseIf ctl.DataField <> "" AndAlso Fields.Contains(ctl.DataField) Then
                itm.Text = If(Fields(ctl.DataField).Value, "").ToString
            Else
                itm.Text = ctl.Text
            End If
            pag.Items.Add(itm)
        Next
        Return y + sec.Height
    End Function

    ''' <summary>
    ''' Empty body: disposing does nothing in this stub, whereas the ActiveReports report releases
    ''' its resources on Dispose.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

''' <summary>A named value that bound controls show.</summary>
Public Class Field
    Public Property Name As String
    Public Property Value As Object
End Class

Public Class FieldCollection
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, Field)
    Protected Overrides Function GetKeyForItem(item As Field) As String
        Return item.Name
    End Function
    Public Overloads Sub Add(ByVal strName As String)
        If Not Contains(strName) Then Add(New Field With {.Name = strName})
    End Sub
End Class

Public Class SectionCollection
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, Section)
    Protected Overrides Function GetKeyForItem(item As Section) As String
        Return item.Name
    End Function
End Class

''' <summary>A band of the report; Format is raised before it is laid out.</summary>
Public Class Section
    Public Property Name As String
    Public Property Height As Single
    Public Property Visible As Boolean = True
    Public Property BackColor As Color = Color.Empty
    Public ReadOnly Property Controls As New List(Of ARControl)
    Public Event Format(ByVal sender As Object, ByVal e As EventArgs)
    Friend Sub OnFormat()
        RaiseEvent Format(Me, EventArgs.Empty)
    End Sub
End Class

Public Class PageHeader
    Inherits Section
End Class
Public Class GroupHeader
    Inherits Section
End Class
Public Class Detail
    Inherits Section
End Class
Public Class GroupFooter
    Inherits Section
End Class
Public Class PageFooter
    Inherits Section
End Class

Public Enum SummaryType
    None
    PageCount
End Enum

Public Enum SummaryRunning
    None
    Group
    All
End Enum

''' <summary>A control of a section; positions and sizes in inches.</summary>
Public Class ARControl
    Public Property Name As String
    Public Property Left As Single
    Public Property Top As Single
    Public Property Width As Single
    Public Property Height As Single
    Public Property Visible As Boolean = True
    Public Property Text As String = ""
    Public Property DataField As String = ""
    Public Property FontSize As Single = 9
    Public Property Bold As Boolean
    Public Property Border As Boolean
    Public Property Alignment As String = "Left"
End Class

Public Class Label
    Inherits ARControl
End Class

''' <summary>With SummaryType PageCount: the page number (SummaryRunning None) or the page count.</summary>
Public Class TextBox
    Inherits ARControl
    Public Property SummaryType As SummaryType
    Public Property SummaryRunning As SummaryRunning
End Class

''' <summary>A line from (Left, Top) to (X2, Y2).</summary>
Public Class Line
    Inherits ARControl
    Public Property X2 As Single
    Public Property Y2 As Single
End Class
