' Layout Relatorios.Alunos.EB134: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB134
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB134"
            DocumentName = "EB134"
        End Sub

        Public Sub New(dto As Global.Relatorios.Alunos.EB134.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "dto", dto)
        End Sub

        Public Sub SetToReport(formulas As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "formulas", formulas)
        End Sub

        Public Class Construtor

            Public Property Ano As Integer
            Public Property Coordenador As String
            Public Property Data As String
            Public Property Disciplina As String
            Public Property Hora As String
            Public Property IDRelatorio As String
            Public Property NomeOrgaoGestao As String
            Public Property OrgaoGestao As String
            Public Property Sala As String
        End Class

        ''' <summary>One student called: his key, number in the class, process number, name, class and the rooms he was called to.</summary>
        Public Class Formula
            Public Property IdAluno As Integer
            Public Property Numero As Integer
            Public Property Processo As Integer
            Public Property Nome As String
            Public Property Turma As String
            Public Property Sala As String
        End Class
    End Class

End Namespace
