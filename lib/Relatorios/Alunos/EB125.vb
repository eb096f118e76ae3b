' Layout family Relatorios.Alunos.EB125: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB125

    ''' <summary>
    ''' Every member is Object, so the compiler accepts any value for each field of an entry.
    ''' </summary>
    Public Class Formula

        Public Property Aluno As Object
        Public Property Ano As Object
        Public Property Disciplina As Object
        Public Property Grupo As Object
        Public Property Inicio As Object
        Public Property NProcesso As Object
        Public Property TDados As Object
        Public Property Termo As Object
        Public Property TFaltas As Object
        Public Property Turma As Object
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB125"
            DocumentName = "EB125"
        End Sub

        ''' <summary>
        ''' Takes a typed List of Formula and passes it whole to Recebe under "listaImprimir"; this
        ''' is the report's only data input.
        ''' </summary>
        Public Sub SetToReport(listaImprimir As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB125.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "listaImprimir", listaImprimir)
        End Sub
    End Class

End Namespace
