' Layout Relatorios.Alunos.EB032: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB032
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB032"
            DocumentName = "EB032"
        End Sub
    End Class

End Namespace
