' Layout family Relatorios.Alunos.EB154: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB154

    ''' <summary>
    ''' Passed to the constructor of Relatorio in this namespace.
    ''' NumAlunosComOcorrenciasDisciplinares, Ano and Turma are Object; the rest are strings.
    ''' </summary>
    Public Class Construtor

        Public Property Ano As Object
        Public Property AnoLetivo As String
        Public Property Escola As String
        Public Property IDRelatorio As String
        Public Property NumAlunosComOcorrenciasDisciplinares As Object
        Public Property Observacoes As String
        Public Property Turma As Object
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB154"
            DocumentName = "EB154"
        End Sub

        Public Sub New(d As Global.Relatorios.Alunos.EB154.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "d", d)
        End Sub

        ''' <summary>
        ''' Relatorio has three data methods, each with its own key: this one uses
        ''' "processosDisciplinares", AddSub1Source uses "pemasDisciplinares" and AddSub2Source uses
        ''' "alunosEnvolvidos". All three take Object, so no type is checked at compile time.
        ''' </summary>
        Public Sub AddSource(processosDisciplinares As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "processosDisciplinares", processosDisciplinares)
        End Sub

        ''' <summary>
        ''' The key "pemasDisciplinares" is spelled as it stands; changing it changes what
        ''' Conteudo.AcrescentaDados is given.
        ''' </summary>
        Public Sub AddSub1Source(pemasDisciplinares As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "pemasDisciplinares", pemasDisciplinares)
        End Sub

        Public Sub AddSub2Source(alunosEnvolvidos As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "alunosEnvolvidos", alunosEnvolvidos)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
