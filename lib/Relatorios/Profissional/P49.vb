' Layout Relatorios.Profissional.P49: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' The constructor takes a Construtor header, and AddSource takes a row table under the key
    ''' "dt".
    ''' </summary>
    Public Class P49
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P49"
            DocumentName = "P49"
        End Sub

        Public Sub New(constru As Global.Relatorios.Profissional.P49.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "constru", constru)
        End Sub

        Public Sub AddSource(dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        ''' <summary>
        ''' P49_SegundaPagina and P49a also take P49.Construtor in their constructors, so a change
        ''' here reaches all three reports.
        ''' </summary>
        Public Class Construtor

            Public Property AnoInicioFim As Object
            Public Property AnoLetivo As String
            Public Property CargoDireccao As String
            Public Property DataProfessor As String
            ''' <summary>
            ''' EscondeDataImpressao and EscondeDiretor start False.
            ''' </summary>
            Public Property EscondeDataImpressao As Boolean
            Public Property EscondeDiretor As Boolean
            Public Property NomeCurso As String
            Public Property NomeDisciplina As String
            Public Property NomeMod As String
            Public Property NomeModulo As String
            Public Property NomeTurma As String
        End Class
    End Class

End Namespace
