' Layout Relatorios.Alunos.EB209j: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB209j
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB209j"
            DocumentName = "EB209j"
        End Sub
    End Class

End Namespace
