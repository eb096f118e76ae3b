' Layout family Relatorios.Alunos.EB109: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB109

    ''' <summary>
    ''' DataReuniao, HorasReuniao, Texto and ListaDados are typed Object, so the compiler accepts
    ''' any value in them, while the other members must be String.
    ''' </summary>
    Public Class Formula

        Public Property CargoDireccao As String
        Public Property DataPorExtenso As String
        Public Property DataReuniao As Object
        Public Property Freguesia As String
        Public Property HorasReuniao As Object
        Public Property IDRelatorio As String
        Public Property ListaDados As Object
        Public Property Sala As String
        Public Property Texto As Object
        Public Property TipoConvocatoria As String
        Public Property Turma As String

        ''' <summary>A point of the agenda: its number and text.</summary>
        Public Class Dados
            Public Property NumeroPonto As String
            Public Property DescricaoPonto As String
        End Class
    End Class

    ''' <summary>
    ''' Has only the parameterless constructor, so all data, IDRelatorio included, arrives through
    ''' SetToReport under the key "f".
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB109"
            DocumentName = "EB109"
        End Sub

        Public Sub SetToReport(f As Global.Relatorios.Alunos.EB109.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "f", f)
        End Sub
    End Class

End Namespace
