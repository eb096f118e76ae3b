' Variant of the AO_27a sheet, labelled "Pauta C EJ (com CR)", that keeps the inherited flow and
' replaces only the report build: it uses the AN27CR layout with a CAP/CPE/CR/CF legend.
Imports Relatorios.Alunos
Imports InovarMais.Core
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_

Public Class AO_27b
  Inherits AO_27a


  Public Sub New()
    ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "AO27b")
    ButtonToolTip = "Pauta C EJ (com CR)"
  End Sub

  Protected Overrides Function GetRelatorio(dto As MyData, cabecalhoRelatorio As Relatorios.Alunos.AN27.Formula.Nota, lista As List(Of Relatorios.Alunos.AN27.Formula.Nota), legenda As List(Of String)) As Telerik.Reporting.Report
    Dim svcEscola = New EscolaService
    Dim svcTurma = New InovarServices.EnsinoBasico.TurmaService
    Dim l = (New TurmaServiceNovoLayout).DaListaObservacoesTurma(dto.PK_Turma)
    ' As in the base sheet, the fixed period 3 selects the third observation entry.
    Dim observacoesRelatorio = l(dto.Periodo - 1)

    Dim footer = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)
    ' Default legend and exam label used for year ids not listed below.
    Dim legendasComBreaksCPE As String = "CAP - Classificação final atribuída pelo professor; CPE - Classificação da prova escolar; CR - Classificação do recurso; CF - Classificação final; "
    Dim colocarCPE = "CPE"
    ' The year id picks both flags. Id 72 keeps the label "CPE" with substitution True; 77
    ' switches to "CE" with its legend and substitution True; any other id, e.g. 60, keeps "CPE"
    ' with substitution False. Both values go to the AN27CR constructor as its last two arguments.
    Dim fazerSubstituicaoDaOpcao = svcTurma.DaIDAnoPeloIDTurma(dto.PK_Turma).IsIn({70, 72})
    If Not svcTurma.DaIDAnoPeloIDTurma(dto.PK_Turma).IsIn({74, 77, 80}) Then
    Else
      legendasComBreaksCPE = "CAP - Classificação final atribuída pelo professor; CE - Classificação do exame; CR - Classificação do recurso; CF - Classificação final;"
      colocarCPE = "CE"
      fazerSubstituicaoDaOpcao = True
    End If
    Dim relAN27CR = New AN27CR(NomeReduzidoRelatorio, dto.MySession.AnoLectivo.Texto,
                                             svcTurma.DaNomeAnoTurma(dto.PK_Turma),
                                             svcEscola.DaNomeEscolaPelaTurma(dto.PK_Turma), svcTurma.DaDesignacaoTurma(dto.PK_Turma),
                                             legendasComBreaksCPE, footer.DT, footer.TituloDocente,
                                             footer.NomeOrgaoGestao, footer.EscondeDiretor, footer.EscondeDT, "", String.Join("; ", legenda), observacoesRelatorio, "PAUTA DE AVALIAÇÃO", colocarCPE, fazerSubstituicaoDaOpcao)
    relAN27CR.AddRows(lista)
    relAN27CR.SetCabecalhoDaTabela(cabecalhoRelatorio)
    relAN27CR.SetToReport()
    Return relAN27CR
  End Function

End Class
