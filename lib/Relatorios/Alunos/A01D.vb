' Layout family Relatorios.Alunos.A01D: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.A01D

    Public Class Construtor
    End Class

    ''' <summary>
    ''' Unlike A01C, this Formula declares its header properties itself and does not inherit
    ''' Construtor, and NomeEscola is Object here rather than String.
    ''' </summary>
    Public Class Formula

        Public Property Ano As String
        Public Property AnoLetivo As String
        Public Property IDRelatorio As String
        Public Property NomeEscola As Object
        Public Property NotasAluno As System.Collections.Generic.List(Of Global.Relatorios.Alunos.A01D.Formula.Notas)
        Public Property Periodo As String
        ''' <summary>
        ''' A single flag set by the caller; nothing in the class relates it to how many DisciplinaN
        ''' slots a row has filled.
        ''' </summary>
        Public Property TemMAisde9Disciplinas As Boolean
        Public Property Turma As String

        ''' <summary>
        ''' Same 16 DisciplinaN slots and student columns as A01C's Notas, but a distinct type, so
        ''' rows built for one family can't be put in the other's NotasAluno list.
        ''' </summary>
        Public Class Notas

            Public Property Disciplina1 As Object
            Public Property Disciplina2 As Object
            Public Property Disciplina3 As Object
            Public Property Disciplina4 As Object
            Public Property Disciplina5 As Object
            Public Property Disciplina6 As Object
            Public Property Disciplina7 As Object
            Public Property Disciplina8 As Object
            Public Property Disciplina9 As Object
            Public Property Disciplina10 As Object
            Public Property Disciplina11 As Object
            Public Property Disciplina12 As Object
            Public Property Disciplina13 As Object
            Public Property Disciplina14 As Object
            Public Property Disciplina15 As Object
            Public Property Disciplina16 As Object
            Public Property NomeAluno As Object
            Public Property NumeroMatricula As Object
            Public Property NumeroProcesso As Object
        End Class
    End Class

    Public Class RelatorioA01D
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "A01D"
            DocumentName = "A01D"
        End Sub

        ''' <summary>
        ''' The Formula goes to Recebe under the key "formula2"; this class has no constructor that
        ''' takes data, so this call is the only route by which values reach the report.
        ''' </summary>
        Public Sub SetToReport(formula2 As Global.Relatorios.Alunos.A01D.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula2", formula2)
        End Sub
    End Class

End Namespace
