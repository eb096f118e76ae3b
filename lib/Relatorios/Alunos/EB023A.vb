' Layout family Relatorios.Alunos.EB023A: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB023A

    ''' <summary>
    ''' Reuses EB023.Construtor and EB023.Formula under the same keys, "construtor" and "items".
    ''' Both layouts therefore receive identical data through identical calls.
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB023A"
            DocumentName = "EB023A"
        End Sub

        Public Sub New(construtor As Global.Relatorios.Alunos.EB023.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        Public Sub SetToReport(items As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB023.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "items", items)
        End Sub
    End Class

End Namespace
