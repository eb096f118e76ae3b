''' <summary>
''' The date dialog of the professional reports: JInsereData with a caption (the label of the date asked for).
''' </summary>
Public Class JInsereData_Profissional
    Inherits JInsereData

    Public Overloads Sub PopulateForm(titulo As String, data As String, obrigatoria As Boolean)
        Me.Text = titulo
        MyBase.PopulateForm(obrigatoria, data)
    End Sub

End Class
