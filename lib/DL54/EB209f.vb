Imports Telerik.Reporting

Namespace DL54.Reports

    ''' <summary>
    ''' The report of a DL 54 process (technical-pedagogical report, individual plans): the heading
    ''' of the school year and management body, the signature, the identification of needs and the
    ''' measures of the process as its rows.
    ''' </summary>
    Public Class EB209f
        Inherits Report

        ''' <summary>What every report of a batch shares.</summary>
        Public Class MyData
            ''' <summary>
            ''' GetReport reads only IDRelatorio, AnoLetivoTexto, OrgaoGestao, the two signature
            ''' fields, FonteTamanho and MostraLogotipoRodape from this object.
            ''' </summary>
            Public Property TipoReport As Integer
            Public Property IDRelatorio As String
            Public Property AnoLetivo As Integer
            Public Property AnoLetivoTexto As String
            Public Property OrgaoGestao As String
            Public Property AssinaturaCargo As String
            Public Property AssinaturaNome As String
            Public Property FonteTamanho As Integer
            Public Property MostraLogotipoRodape As Boolean

            Public Sub New(tipoReport As Integer, idRelatorio As String, anoLetivo As Integer, anoLetivoTexto As String, orgaoGestao As String,
                           assinaturaCargo As String, assinaturaNome As String, fonteTamanho As Integer, mostraLogotipoRodape As Boolean)
                Me.TipoReport = tipoReport
                Me.IDRelatorio = idRelatorio
                Me.AnoLetivo = anoLetivo
                Me.AnoLetivoTexto = anoLetivoTexto
                Me.OrgaoGestao = orgaoGestao
                Me.AssinaturaCargo = assinaturaCargo
                Me.AssinaturaNome = assinaturaNome
                Me.FonteTamanho = fonteTamanho
                Me.MostraLogotipoRodape = mostraLogotipoRodape
            End Sub
        End Class

        ''' <summary>
        ''' Both names start as "EB209f"; GetReport replaces DocumentName with conf.IDRelatorio only
        ''' when that is not empty.
        ''' </summary>
        Public Sub New()
            Name = "EB209f"
            DocumentName = "EB209f"
        End Sub

        ''' <summary>The report of the process, or Nothing when the process does not exist or has no measures.</summary>
        Public Shared Function GetReport(conf As MyData, idProcesso As Integer) As EB209f
            ' porDisciplina True keeps each measure's subjects for the Disciplinas column, and
            ' apenasDecididas False loads the decided and undecided measures alike.
            Dim dados = DL54_Service.GetDadosReportIdentificacaoNecessidades(idProcesso, True, False)
            ' A process without measures gives no report rather than an empty one, so a caller
            ' building a batch must skip the Nothing results.
            If dados Is Nothing OrElse dados.Medidas.Count = 0 Then Return Nothing
            Dim r As New EB209f()
            If Not String.IsNullOrEmpty(conf.IDRelatorio) Then r.DocumentName = conf.IDRelatorio
            r.ReportParameters.Add("AnoLetivo", ReportParameterType.String, conf.AnoLetivoTexto)
            r.ReportParameters.Add("OrgaoGestao", ReportParameterType.String, conf.OrgaoGestao)
            ' Turma is Nothing when the process row has no id_matricula, so the class parameter
            ' falls back to an empty text.
            r.ReportParameters.Add("Turma", ReportParameterType.String, If(dados.Turma Is Nothing, "", dados.Turma.DadosTurma.NomeTurmaComAno))
            r.ReportParameters.Add("Fundamentacao", ReportParameterType.String, dados.Fundamentacao)
            r.ReportParameters.Add("EstrategiasDificuldades", ReportParameterType.String, dados.EstrategiasDificuldades)
            r.ReportParameters.Add("AssinaturaCargo", ReportParameterType.String, conf.AssinaturaCargo)
            r.ReportParameters.Add("AssinaturaNome", ReportParameterType.String, conf.AssinaturaNome)
            ' Passed as typed Integer and Boolean parameters, unlike the text fields above.
            r.ReportParameters.Add("FonteTamanho", ReportParameterType.Integer, conf.FonteTamanho)
            r.ReportParameters.Add("MostraLogotipoRodape", ReportParameterType.Boolean, conf.MostraLogotipoRodape)
            ' Rows are sorted by category key and then by order inside it, so each category's
            ' measures print together: measures (cat 2, ord 1), (cat 1, ord 3), (cat 1, ord 2)
            ' come out as (1,2), (1,3), (2,1). Each row carries only the category, description and
            ' subjects.
            r.DataSource = dados.Medidas.OrderBy(Function(m) m.IdCategoria).ThenBy(Function(m) m.Ordem).
                Select(Function(m) New With {.Categoria = m.Categoria, .Medida = m.Descricao, .Disciplinas = m.Disciplinas}).ToList()
            Return r
        End Function

    End Class

End Namespace
