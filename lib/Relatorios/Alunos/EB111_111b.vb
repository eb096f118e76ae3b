' Layout family Relatorios.Alunos.EB111_111b: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB111_111b

    ''' <summary>
    ''' EmduasPaginas is the only Boolean and defaults to False; the two list members are Object, so
    ''' the compiler does not bind them to MembroCT or OrdemTrabalho.
    ''' </summary>
    Public Class Formula

        Public Property Ano As String
        Public Property AnoLetivo As String
        Public Property AssuntosTratados As String
        Public Property CargoDireccao As String
        Public Property DiadoMes As String
        Public Property EmduasPaginas As Boolean
        Public Property HoraAta As String
        Public Property ListaMembrosConselhoTurma As Object
        Public Property ListaOT As Object
        Public Property Mes As String
        Public Property NAta As String
        Public Property NomeCurso As String
        Public Property NomeEscola As String
        Public Property Periodo As String
        Public Property PresidenteEscola As String
        Public Property Secretario As String
        Public Property Turma As String

        Public Class MembroCT

            Public Property Disciplina As String
            Public Property Docente As String
        End Class

        Public Class OrdemTrabalho

            Public Property DescricaoPonto As String
            Public Property NumeroPonto As String
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB111_111b"
            DocumentName = "EB111_111b"
        End Sub

        ''' <summary>
        ''' Passes two values to Recebe in order, eB111_111b then valor2, each under a key equal to
        ''' its parameter name; the first is Object, so any value is accepted.
        ''' </summary>
        Public Sub New(eB111_111b As Object, valor2 As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "eB111_111b", eB111_111b)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        Public Sub SetToReport(formula As Global.Relatorios.Alunos.EB111_111b.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub
    End Class

    ''' <summary>
    ''' Its single member, EB111_111b, takes the default underlying Integer value 0, so an
    ''' unassigned TipoRelatorio variable already equals TipoRelatorio.EB111_111b.
    ''' </summary>
    Public Enum TipoRelatorio
        EB111_111b
    End Enum

End Namespace
