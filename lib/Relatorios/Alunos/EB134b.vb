' Layout Relatorios.Alunos.EB134b: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB134b
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB134b"
            DocumentName = "EB134b"
        End Sub

        Public Sub New(dto As Global.Relatorios.Alunos.EB134b.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "dto", dto)
        End Sub

        Public Sub SetToReport(formulas As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "formulas", formulas)
        End Sub

        Public Class Construtor

            Public Property ChefeServicos As String
            Public Property Data As String
            Public Property DescricaoNivel As String
            Public Property Disciplina As String
            Public Property Escola As String
            Public Property Fase As String
            Public Property Hora As String
            Public Property IDRelatorio As String
            Public Property NomeChefeServicos As String
            Public Property NomeOrgaoGestao As String
            Public Property OrgaoGestao As String
            Public Property Sala As String
        End Class

        ''' <summary>One student called to the exam: his key, process number, name, class, the subject's code and the rooms he was called to.</summary>
        Public Class Formula
            Public Property IdAluno As Integer
            Public Property Processo As Integer
            Public Property Nome As String
            Public Property Turma As String
            Public Property Codigo As Integer
            Public Property Sala As String
        End Class
    End Class

End Namespace
