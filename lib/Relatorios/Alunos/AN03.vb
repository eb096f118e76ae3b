' Layout family Relatorios.Alunos.AN03: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.AN03

    Public Class Formula

        Public Property Classe As Object
        Public Property Disciplina As String
        Public Property Escola As Object
        Public Property Notas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN03.Formula.Dados)
        Public Property Turma As Object

        Public Class Dados

            Public Property Avaliacao As Object
            Public Property Nome As Object
            Public Property Numero As Object
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN03"
            DocumentName = "AN03"
        End Sub

        Public Sub SetToReport(f As Global.Relatorios.Alunos.AN03.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "f", f)
        End Sub

        Public Enum Trimestre
            I
            II
            III
        End Enum
    End Class

End Namespace
