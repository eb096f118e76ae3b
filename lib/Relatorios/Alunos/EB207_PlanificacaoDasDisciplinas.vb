' Layout Relatorios.Alunos.EB207_PlanificacaoDasDisciplinas: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Defines the Telerik report "EB207_PlanificacaoDasDisciplinas", plus the Construtor header
    ''' and Dados row types nested in it. The constructor passes the Construtor under "construtor".
    ''' SetToReport flattens a list of Dados through Linhas into a DataTable and appends it under
    ''' "Dados". Each Dados holds one subject and module with its own list of Planificacao entries.
    ''' Linhas turns that two-level shape into one table row per entry.
    ''' </summary>
    Public Class EB207_PlanificacaoDasDisciplinas
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB207_PlanificacaoDasDisciplinas"
            DocumentName = "EB207_PlanificacaoDasDisciplinas"
        End Sub

        Public Sub New(construtor As Global.Relatorios.Alunos.EB207_PlanificacaoDasDisciplinas.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        ''' <summary>One row per planned content of each subject.</summary>
        Public Sub SetToReport(d As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB207_PlanificacaoDasDisciplinas.Dados))
            ' Linhas runs first, so Conteudo receives a DataTable rather than the Dados list
            ' itself.
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "Dados", Linhas(d))
        End Sub

        ''' <summary>
        ''' Shared, so it uses no report state and can build the table without a report instance.
        ''' The table has five columns in a fixed order. Example: two Dados, the first with three
        ''' Planificacoes and the second with Planificacoes Nothing, give three rows, all carrying
        ''' the first item's Disciplina and Modulo.
        ''' </summary>
        Friend Shared Function Linhas(d As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB207_PlanificacaoDasDisciplinas.Dados)) As DataTable
            Dim dt As New DataTable("Planificacoes")
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Modulo", GetType(String))
            dt.Columns.Add("ConteudoProgramatico", GetType(String))
            ' The two Integer columns receive the Integer properties of Planificacao, so an unset
            ' count arrives as 0.
            dt.Columns.Add("NumeroTemposALecionar", GetType(Integer))
            dt.Columns.Add("OrdemDeLecionacao", GetType(Integer))
            ' A Nothing list yields an empty table that still has all five columns. The elements
            ' themselves must not be Nothing, since x.Planificacoes is read without a check.
            For Each x In If(d, New System.Collections.Generic.List(Of Dados))
                For Each p In If(x.Planificacoes, New System.Collections.Generic.List(Of Dados.Planificacao))
                    ' Rows.Add fills the columns by position, so this argument order must follow
                    ' the Columns.Add order above.
                    dt.Rows.Add(x.Disciplina, x.Modulo, p.ConteudoProgramatico, p.NumeroTemposALecionar, p.OrdemDeLecionacao)
                Next
            Next
            Return dt
        End Function

    Public Class Construtor

        Public Property AnoLetivo As String
        Public Property IDRelatorio As String
        Public Property NomeTurma As String
    End Class

    ''' <summary>
    ''' Nested in the report class, like Construtor, so Linhas can refer to it and to
    ''' Dados.Planificacao without qualification.
    ''' </summary>
    Public Class Dados

        Public Property Disciplina As String
        Public Property Modulo As String
        Public Property Planificacoes As System.Collections.Generic.List(Of Planificacao)

        Public Class Planificacao
            Public Property ConteudoProgramatico As String
            Public Property NumeroTemposALecionar As Integer
            Public Property OrdemDeLecionacao As Integer
        End Class
    End Class
    End Class

End Namespace
