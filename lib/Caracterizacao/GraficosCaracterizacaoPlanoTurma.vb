Imports Telerik.Reporting

Namespace PlanoDeTurma

    Partial Public Class GraficosCaracterizacaoService

        ''' <summary>
        ''' The characterisation of the class as a section of the class plan (EB205): the same
        ''' figures as GenerateRptIsolado, with the plan's heading (title, class director and school).
        ''' </summary>
        Public Function GenerateRpt(anoLetivo As String, diretorTurma As Object, nomeEscola As Object, nomeTurma As Object, titulo As String) As Report
            Dim rpt = GenerateRptIsolado(anoLetivo, "CT", Convert.ToString(nomeTurma), False)
            rpt.DocumentName = If(String.IsNullOrEmpty(titulo), rpt.DocumentName, titulo)
            rpt.ReportParameters.Add("Titulo", ReportParameterType.String, titulo)
            rpt.ReportParameters.Add("DiretorTurma", ReportParameterType.String, Convert.ToString(diretorTurma))
            rpt.ReportParameters.Add("NomeEscola", ReportParameterType.String, Convert.ToString(nomeEscola))
            Return rpt
        End Function

    End Class

End Namespace
