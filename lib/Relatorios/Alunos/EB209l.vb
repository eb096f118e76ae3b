' Layout Relatorios.Alunos.EB209l: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Construtor and Configuracao reach the report through Recebe in the constructor. Formula rows
    ''' arrive later through AddSource, which calls AcrescentaDados instead of Recebe, under the key
    ''' "formulas".
    ''' </summary>
    Public Class EB209l
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB209l"
            DocumentName = "EB209l"
        End Sub

        Public Sub New(construtor As Global.Relatorios.Alunos.EB209l.Construtor, configuracao As Global.Relatorios.Alunos.EB209l.Configuracao)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
            Global.Relatorios.Conteudo.Recebe(Me, "configuracao", configuracao)
        End Sub

        Public Sub AddSource(formulas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB209l.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formulas", formulas)
        End Sub

        Public Class Configuracao

            Public Property MostraMorada As Boolean
            Public Property MostraLogotipoRodape As Boolean
            ''' <summary>
            ''' When unset, this enum holds its first member, Escola (value 0), and both Boolean
            ''' flags hold False.
            ''' </summary>
            Public Property NumeroAluno As Global.Relatorios.Alunos.Enums.NumeroAluno
        End Class

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
            Public Property NomeAluno As String
            Public Property NProcesso As String
            Public Property Periodo As String
            Public Property Turma As String
        End Class

        Public Class Formula

            Public Property Avaliacao As Object
            Public Property Disciplina As Object
            ''' <summary>
            ''' All three members are Object, so one row can carry any value or Nothing in each
            ''' column.
            ''' </summary>
            Public Property Observacoes As Object
        End Class
    End Class

End Namespace
