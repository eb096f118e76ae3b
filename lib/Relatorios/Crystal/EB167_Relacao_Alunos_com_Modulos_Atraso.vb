' Layout InovarAlunos.Relatorios.Crystal.EB167_Relacao_Alunos_com_Modulos_Atraso: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' Adds no members beyond ReportClass, so all of its setup happens in the constructor.
    ''' </summary>
    Public Class EB167_Relacao_Alunos_com_Modulos_Atraso
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "EB167_Relacao_Alunos_com_Modulos_Atraso"
            ' Each entry is a new ReportDocument identified only by its name, and the entries are
            ' added in this order.
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
