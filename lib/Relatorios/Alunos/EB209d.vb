' Layout Relatorios.Alunos.EB209d: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB209d
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB209d"
            DocumentName = "EB209d"
        End Sub

        ''' <summary>
        ''' The Formula type comes from Subreport_DL542018. It and the three strings are passed
        ''' under keys equal to their parameter names, after Me.New() has set Name and DocumentName
        ''' to "EB209d".
        ''' </summary>
        Public Sub New(f As Global.Relatorios.Alunos.Subreport_DL542018.Formula, anoLetivoTexto As String, nomeTurma As String, idRelatorio As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "f", f)
            Global.Relatorios.Conteudo.Recebe(Me, "anoLetivoTexto", anoLetivoTexto)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeTurma", nomeTurma)
            Global.Relatorios.Conteudo.Recebe(Me, "idRelatorio", idRelatorio)
        End Sub
    End Class

End Namespace
