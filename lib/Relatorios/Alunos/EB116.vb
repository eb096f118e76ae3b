' Layout Relatorios.Alunos.EB116: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB116
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB116"
            DocumentName = "EB116"
        End Sub

        ''' <summary>
        ''' Chains to New(), so Name and DocumentName are EB116 before nomeReduzidoRelatorio reaches
        ''' Recebe.
        ''' </summary>
        Public Sub New(nomeReduzidoRelatorio As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
        End Sub

        ''' <summary>
        ''' Takes the whole list at once and passes it to Recebe under "aFormulas"; this report has
        ''' no AddSource.
        ''' </summary>
        Public Sub SetToReport(aFormulas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB116.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "aFormulas", aFormulas)
        End Sub

        Public Class Formula

            ''' <summary>
            ''' Cargo, Data, Professor and Tempo are Object; only Turma is typed as String.
            ''' </summary>
            Public Property Cargo As Object
            Public Property Data As Object
            Public Property Professor As Object
            Public Property Tempo As Object
            Public Property Turma As String
        End Class
    End Class

End Namespace
