' Layout family Relatorios.Alunos.S23a: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.S23a

    ''' <summary>
    ''' Holds a pupil's identification, parent and guardian contacts, course and Portaria fields for
    ''' the S23a report. The rest of Formula's fields are declared in S23a_Formula.vb, and the
    ''' compiler merges both declarations into one class. Relatorio takes the filled Formula in
    ''' SetToReport and an optional valor1 string in its constructor, and passes each to
    ''' Relatorios.Conteudo.Recebe under its parameter name.
    ''' </summary>
    Public Class Formula

        Public Property Aluno_CC As String
        Public Property Aluno_DataNascimento As String
        Public Property Aluno_MaeContacto As String
        Public Property Aluno_MaeNome As String
        Public Property Aluno_NaturConcelho As String
        Public Property Aluno_NaturFreguesia As String
        Public Property Aluno_Nome As String
        Public Property Aluno_PaiContacto As String
        Public Property Aluno_PaiNome As String
        Public Property Aluno_Processo As Integer
        Public Property EE_Nome As Object
        Public Property EE_Residencia As Object
        Public Property EE_Tlf As Object
        Public Property EE_Tlmvl As Object
        Public Property NomeCurso As String
        Public Property Portaria As String

        ''' <summary>
        ''' Element type of the Disciplinas list declared in S23a_Formula.vb; it has no members of
        ''' its own.
        ''' </summary>
        Public Class Disciplina
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "S23a"
            DocumentName = "S23a"
        End Sub

        Public Sub New(valor1 As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub SetToReport(dados As Global.Relatorios.Alunos.S23a.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "dados", dados)
        End Sub
    End Class

End Namespace
