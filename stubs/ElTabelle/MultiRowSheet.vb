' STAND-IN for GrapeCity.Win.ElTabelle, a third-party grid that no package registry serves. Only what
' mFrmMT2901.designer.vb uses: a MultiRowSheet control holding its template data (the program keeps
' the sheet hidden and never fills it).

''' <summary>The template of a multi-row sheet, as the designer reads it from the form's resources.</summary>
<Serializable>
Public Class TemplateData
End Class

''' <summary>A multi-row grid control; this stand-in only keeps its template.</summary>
Public Class MultiRowSheet
    Inherits Control
    Implements System.ComponentModel.ISupportInitialize

    Public Property Data As TemplateData

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    End Sub
End Class
