' Layout Relatorios.Alunos.EB114: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB114
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB114"
            DocumentName = "EB114"
        End Sub

        ''' <summary>
        ''' Chains to New(), then hands the Construtor to Recebe under "construtor", so header
        ''' values arrive separately from the rows.
        ''' </summary>
        Public Sub New(construtor As Global.Relatorios.Alunos.EB114.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        ''' <summary>
        ''' Sends the list through AcrescentaDados, not Recebe, under the key "aux_form"; each
        ''' Formula in it carries Disciplina, Professor, Tempo and Turma.
        ''' </summary>
        Public Sub AddSource(aux_form As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB114.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "aux_form", aux_form)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Construtor

            Public Property Data As Object
            Public Property IDRelatorio As String
        End Class

        Public Class Formula

            Public Property Disciplina As String
            Public Property Professor As Object
            Public Property Tempo As String
            Public Property Turma As String
        End Class
    End Class

End Namespace
