' Layout Relatorios.Alunos.EB062: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report class for the EB062 layout. Its rows arrive as typed objects rather than a DataTable.
    ''' </summary>
    Public Class EB062
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB062"
            DocumentName = "EB062"
        End Sub

        ''' <summary>
        ''' The single Construtor goes to Recebe under "construtor".
        ''' </summary>
        Public Sub New(construtor As Global.Relatorios.Alunos.EB062.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        ''' <summary>
        ''' The rows are a List(Of Formula), one element per line, passed to AcrescentaDados under
        ''' "dadosReport".
        ''' </summary>
        Public Sub AddSource(dadosReport As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB062.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dadosReport", dadosReport)
        End Sub

        ''' <summary>
        ''' The properties ending in 2 are separate strings, and nothing ties them to the first
        ''' pair.
        ''' </summary>
        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property ContactoEE As String
            Public Property ContactoEE2 As String
            Public Property RepresentanteEncarregadoEducacao As String
            Public Property RepresentanteEncarregadoEducacao2 As String
            Public Property Turma As String
        End Class

        ''' <summary>
        ''' Numero and NProcesso are Integer and read 0 if a caller never sets them. The text fields
        ''' stay Nothing.
        ''' </summary>
        Public Class Formula

            Public Property Numero As Integer
            Public Property NProcesso As Integer
            Public Property NomeAluno As String
            Public Property EncarregadoEducacao As String
            Public Property Telefone As String
            Public Property Telemovel As String
            Public Property Email As String
            Public Property Morada As String
        End Class
    End Class

End Namespace
