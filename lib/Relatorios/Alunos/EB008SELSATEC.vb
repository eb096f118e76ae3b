' Layout family Relatorios.Alunos.EB008SELSATEC: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB008SELSATEC

    Public Class Relatorio
        Inherits Telerik.Reporting.Report
        Implements Global.Relatorios.Alunos.IRelatoriosEB008

        Public Sub New()
            Name = "EB008SELSATEC"
            DocumentName = "EB008SELSATEC"
        End Sub

        Public Sub SetConstrutor(construtor As Global.Relatorios.Alunos.EB008.Construtor) Implements Global.Relatorios.Alunos.IRelatoriosEB008.SetConstrutor
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub
    End Class

End Namespace
