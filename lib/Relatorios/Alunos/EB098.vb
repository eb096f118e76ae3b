' Layout Relatorios.Alunos.EB098: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report class whose inputs all go through Relatorios.Conteudo.Recebe, each keyed by a string
    ''' literal that matches the parameter name; the literal is what reaches Recebe, so renaming a
    ''' parameter does not rename its key.
    ''' </summary>
    Public Class EB098
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB098"
            DocumentName = "EB098"
        End Sub

        ''' <summary>
        ''' Runs the parameterless constructor first, because VB requires a chained Me.New to be the
        ''' first statement, so Name and DocumentName are already set when Recebe receives Me.
        ''' </summary>
        Public Sub New(cotrutorEB098 As Global.Relatorios.Alunos.EB098.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "cotrutorEB098", cotrutorEB098)
        End Sub

        Public Sub SetToReport(myFormulas As Global.Relatorios.Alunos.EB098.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "myFormulas", myFormulas)
        End Sub

        Public Class Construtor

            Public Property DataDeXaY As String
            Public Property IDRelatorio As String
            Public Property Professor As String
        End Class

        Public Class Formula

            ''' <summary>
            ''' Starts as an empty list, so on a new Formula it is never Nothing and callers can Add
            ''' rows straight away.
            ''' </summary>
            Public Property ListaDados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB098.Formula.Dados) = New System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB098.Formula.Dados)

            Public Class Dados

                Public Property Dia As Object
                Public Property DiaSemana As Object
                Public Property Disciplina As Object
                Public Property LinhaVermelha As Object
                Public Property Tempo As Object
                Public Property Turma As Object
            End Class
        End Class
    End Class

End Namespace
