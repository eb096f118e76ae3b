' Layout Relatorios.Alunos.EB229: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB229
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB229"
            DocumentName = "EB229"
        End Sub

        ''' <summary>
        ''' Typed Object like SetToReport below, so the compiler checks neither argument against
        ''' Construtor or Dados.
        ''' </summary>
        Public Sub New(construtorRelatorio As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtorRelatorio", construtorRelatorio)
        End Sub

        Public Sub SetToReport(listaDados As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "listaDados", listaDados)
        End Sub

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
            ''' <summary>
            ''' Holds Escola, the enum's first member (0), when never set.
            ''' </summary>
            Public Property NumeroAluno As Global.Relatorios.Alunos.Enums.NumeroAluno
            Public Property Turma As String
        End Class

        Public Class Dados

            Public Property NomeAluno As String
            Public Property NumeroOrdemTurma As String
            Public Property Valor3 As Object
            Public Property Valor4 As Object
            Public Property Valor5 As Object

            Public Sub New()
            End Sub

            ''' <summary>
            ''' Parameters map one to one, in order, onto the five properties. The parameterless
            ''' constructor above keeps initializer syntax available.
            ''' </summary>
            Public Sub New(nomeAluno As String, numeroOrdemTurma As String, valor3 As Object, valor4 As Object, valor5 As Object)
                Me.NomeAluno = nomeAluno
                Me.NumeroOrdemTurma = numeroOrdemTurma
                Me.Valor3 = valor3
                Me.Valor4 = valor4
                Me.Valor5 = valor5
            End Sub
        End Class
    End Class

End Namespace
