' Provides the AO27b class grades sheet by reusing AO_27a_2025 and overriding only GetRelatorio.
' That method assembles an AN27_2025 report from the class data, header and grade rows it
' receives, plus the class observations and footer data.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports System.Collections.Generic
Imports System.Linq
Imports InovarServices.Common
Imports InovarServices.GLOBAL_
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Text
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Handlers.Uploads
Imports Relatorios.Alunos.AN27_2025.Formula


Public Class AO_27b_2025
    Inherits AO_27a_2025

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "AO27b")
        Me.ButtonToolTip = "Pauta C EJ (com CR)"
    End Sub

    Protected Overrides Function GetRelatorio(dto As MyData, cabecalhoRelatorio As Nota, lista As List(Of Nota), legenda As List(Of String)) As Telerik.Reporting.Report
        Dim escolasvc = New GLOBAL_.EscolaService
        Dim turmasvc = New InovarServices.EnsinoBasico.TurmaService
        Dim turmaService As New TurmaServiceNovoLayout
        ' Observations are stored one per term, so term 1 reads index 0. dto.Periodo must
        ' therefore lie between 1 and the number of entries.
        Dim observacao = turmaService.DaListaObservacoesTurma(dto.PK_Turma)(dto.Periodo - 1)
        
        Dim footerDataPautaFrequencia = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)
        
        Dim legenda_mfd_faltas_am = "MFD - Média Final da Disciplina; EXA - Classificação do Exame; EXAR - Classificação do Exame de Recurso; MF - Média Final; FT - Faltas Totais; FI - Faltas Injustificadas"
        ' Years 70, 72, 74, 77 and 80 all select the synthesis-value layout.
        Dim isSinteseValor = UiExtensions.IsIn(turmasvc.DaIDAnoPeloIDTurma(dto.PK_Turma), 70, 72)
        If UiExtensions.IsIn(turmasvc.DaIDAnoPeloIDTurma(dto.PK_Turma), 74, 77, 80) Then isSinteseValor = True 
        
        ' The fixed final-grade and absence legend is passed separately from the supplied legend
        ' items, which are joined with "; ".
        Dim relAtas = New Relatorios.Alunos.AN27_2025(Me.NomeReduzidoRelatorio, dto.MySession.AnoLectivo.Texto, turmasvc.DaNomeAnoTurma(dto.PK_Turma), escolasvc.DaNomeEscolaPelaTurma(dto.PK_Turma), turmasvc.DaDesignacaoTurma(dto.PK_Turma), legenda_mfd_faltas_am, footerDataPautaFrequencia.DT, footerDataPautaFrequencia.TituloDocente, footerDataPautaFrequencia.NomeOrgaoGestao, footerDataPautaFrequencia.EscondeDiretor, footerDataPautaFrequencia.EscondeDT, "", String.Join("; ", legenda), observacao, "PAUTA DE AVALIAÇÃO", isSinteseValor)
        relAtas.AddRows(lista)
        relAtas.SetCabecalhoDaTabela(cabecalhoRelatorio)

        relAtas.SetToReport()

        Return relAtas
    End Function
End Class
