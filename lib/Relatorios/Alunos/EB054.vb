' Layout Relatorios.Alunos.EB054: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report for layout EB054: the constructor passes a Construtor holding AnoLetivo to
    ''' Conteudo.Recebe, and AddSource passes Formula rows to Conteudo.AcrescentaDados under the key
    ''' valor1.
    ''' </summary>
    Public Class EB054
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB054"
            DocumentName = "EB054"
        End Sub

        Public Sub New(construtor As Global.Relatorios.Alunos.EB054.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        ''' <summary>
        ''' Takes a single Formula, not a list, so a caller with many rows calls this once per row.
        ''' </summary>
        Public Sub AddSource(valor1 As Global.Relatorios.Alunos.EB054.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Construtor

            Public Property AnoLetivo As String
        End Class

        Public Class Formula

            Public Property Cargo As String
            Public Property Data As String
            Public Property Docente As String
            ''' <summary>
            ''' NumSumario is the only Integer field and reads 0 when unset.
            ''' </summary>
            Public Property NumSumario As Integer
            Public Property Tempo As String
            Public Property TextoSumario As String
        End Class
    End Class

End Namespace
