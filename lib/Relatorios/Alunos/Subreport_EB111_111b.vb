' Layout Relatorios.Alunos.Subreport_EB111_111b: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Subreport whose constructor takes the EB205_PlanoTurma.Construtor data, an isProfissional
    ''' flag, a title, periodoText, nAta and assuntosTratados. SetToReport then supplies one
    ''' EB111_111b.Formula. Every value is passed to Relatorios.Conteudo.Recebe under its parameter
    ''' name, and nothing goes through AcrescentaDados.
    ''' </summary>
    Public Class Subreport_EB111_111b
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_EB111_111b"
            DocumentName = "Subreport_EB111_111b"
        End Sub

        ''' <summary>
        ''' titulo, periodoText, nAta and assuntosTratados are all strings, so swapping two
        ''' arguments compiles without complaint.
        ''' </summary>
        Public Sub New(dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor, isProfissional As Boolean, titulo As String, periodoText As String, nAta As String, assuntosTratados As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
            Global.Relatorios.Conteudo.Recebe(Me, "isProfissional", isProfissional)
            Global.Relatorios.Conteudo.Recebe(Me, "titulo", titulo)
            Global.Relatorios.Conteudo.Recebe(Me, "periodoText", periodoText)
            Global.Relatorios.Conteudo.Recebe(Me, "nAta", nAta)
            Global.Relatorios.Conteudo.Recebe(Me, "assuntosTratados", assuntosTratados)
        End Sub

        Public Sub SetToReport(formula As Global.Relatorios.Alunos.EB111_111b.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub
    End Class

End Namespace
