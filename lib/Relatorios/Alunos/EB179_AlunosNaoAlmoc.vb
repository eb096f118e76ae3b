' Layout Relatorios.Alunos.EB179_AlunosNaoAlmoc: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB179_AlunosNaoAlmoc
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB179_AlunosNaoAlmoc"
            DocumentName = "EB179_AlunosNaoAlmoc"
        End Sub
    End Class

End Namespace
