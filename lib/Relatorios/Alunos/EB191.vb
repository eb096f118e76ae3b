' Layout family Relatorios.Alunos.EB191: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB191

    ''' <summary>
    ''' Defines the Telerik report "EB191", with a nested Formula holding one student's contact
    ''' sheet. That sheet covers the student's own details, then the same set of fields repeated for
    ''' the mother and the father. SetToReport passes the list of Formula to Conteudo.Recebe under
    ''' "formulas".
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB191"
            DocumentName = "EB191"
        End Sub

        Public Sub SetToReport(formulas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB191.Relatorio.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "formulas", formulas)
        End Sub

        Public Class Formula

            Public Property CodPostal As String
            Public Property Concelho As Object
            Public Property DataNascimento As String
            Public Property Email As String
            ''' <summary>
            ''' Object, so the photo can be of any type, or Nothing.
            ''' </summary>
            Public Property Foto As Object
            Public Property Localidade As String
            ''' <summary>
            ''' Mae_ and Pai_ prefix the same four fields (Nome, Email, Tlf, Tlmvl) for each parent.
            ''' </summary>
            Public Property Mae_Email As String
            Public Property Mae_Nome As String
            Public Property Mae_Tlf As String
            Public Property Mae_Tlmvl As String
            Public Property Morada As String
            Public Property Naturalidade As Object
            Public Property Nome As String
            ''' <summary>
            ''' Integer, unlike the String Numero of EB192, so an unset value reads as 0.
            ''' </summary>
            Public Property Numero As Integer
            Public Property NumeroDocIdent As String
            Public Property Pai_Email As String
            Public Property Pai_Nome As String
            Public Property Pai_Tlf As String
            Public Property Pai_Tlmvl As String
            Public Property Tlf As String
            Public Property Tlmvl As String
        End Class
    End Class

End Namespace
