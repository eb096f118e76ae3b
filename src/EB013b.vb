' Supplies the fourth-level assessment sheet for first-cycle classes by specialising EB013: it
' changes only the button labels, the teaching level, where subjects come from and how the data
' tables are built. Both data methods choose a source the same way. Without an organisation
' period, they derive dates from the period number and date list and call ImpressoesService.
' Otherwise they defer to the inherited ListarB, whose last argument separates the plain sheet
' (False) from the one with absence totals (True).
Imports InovarDal.DALIDENT
Imports InovarMais.Core.DB
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.Semestres.Relatorios

Imports System.Data


Public Class EB013b
    Inherits EB013

    Public Sub New()
        ' The label is built by passing the inherited ToString text and the report code through
        ' the certification helper.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString(), "EB013b")
        ButtonToolTip = "Pauta de Avaliação (4º nível)"
    End Sub

    Public Overrides ReadOnly Property NiveisEnsino As NivelEnsino()
        Get
            ' Restricts the level list to the first cycle alone.
            Return {
                    NivelEnsino.PrimeiroCiclo
                }
        End Get
    End Property

    Public Overrides Function GetDisciplinas(pkTurma As Integer, periodo As Integer) As List(Of InovarServices.DALDTOs.DTODisciplina)
        ' This override replaces the inherited subject list with the fourth-level list meant for
        ' printing, for the given class and period.
        Return New InovarServices.EnsinoBasico.TurmaService().GetDisciplinasAlunos4NivelParaImpressao(pkTurma, periodo)
    End Function

    Public Overrides Function GetDataSource(
                      pkTurma As Integer, periodo As Integer, lDisciplinas As List(Of InovarServices.DALDTOs.DTODisciplina),
                      formatoNome As InovarServices.FormatoNomeAluno, comAverbamento As Boolean, MostraCFPauta As Boolean, faltasPorPeriodo As Boolean,
                      momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo,
                                              anoLetivo As Integer, numPautaTurmaProcesso As Boolean, ordenarPautaAlfabeticamente As Boolean,
                                              totalAulasFaltasPorPeriodo As Boolean, listaDatasPeriodos As List(Of Date)) As DataTable
        If IsNothing(momento) Then
            ' Start, end and maximum final-situation dates are derived from the period number, the
            ' supplied dates and the per-period totals flag, then passed to the service with the
            ' other options.
            Dim dadosPeriodos As Impressao.DadosPeriodoParaPautas = Impressao.Helper.BuildDatasPeriodos(periodo, listaDatasPeriodos, totalAulasFaltasPorPeriodo)
            Return New ImpressoesService().ImprimirMapa013b(pkTurma, periodo, dadosPeriodos.DataInicio, dadosPeriodos.DataTermo, dadosPeriodos.DataMaxSituacaoEF, lDisciplinas, numPautaTurmaProcesso, anoLetivo, ordenarPautaAlfabeticamente, formatoNome, comAverbamento, MostraCFPauta)
        Else
            ' False selects the layout without absence totals; GetDataSourceTotaisFaltas passes
            ' True in the same position.
            Return ListarB(pkTurma, momento, lDisciplinas, numPautaTurmaProcesso, anoLetivo, ordenarPautaAlfabeticamente, formatoNome, comAverbamento, MostraCFPauta, False)
        End If
    End Function

    Public Overrides Function GetDataSourceTotaisFaltas(pkTurma As Integer, periodo As Integer, lDisciplinas As List(Of InovarServices.DALDTOs.DTODisciplina),
                      formatoNome As InovarServices.FormatoNomeAluno, comAverbamento As Boolean, MostraCFPauta As Boolean, faltasPorPeriodo As Boolean,
                      momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo,
                                              anoLetivo As Integer, numPautaTurmaProcesso As Boolean, ordenarPautaAlfabeticamente As Boolean, totalAulasFaltasPorPeriodo As Boolean,
                                                        listaDatasPeriodos As List(Of Date)) As DataTable
        If IsNothing(momento) Then
            Dim dadosPeriodos As Impressao.DadosPeriodoParaPautas = Impressao.Helper.BuildDatasPeriodos(periodo, listaDatasPeriodos, totalAulasFaltasPorPeriodo)
            ' Uses the same date derivation as GetDataSource, but calls the service variant that
            ' adds total absences.
            Return New ImpressoesService().ImprimirMapa013bComFaltasTotais(pkTurma, periodo, dadosPeriodos.DataInicio, dadosPeriodos.DataTermo, dadosPeriodos.DataMaxSituacaoEF, lDisciplinas, numPautaTurmaProcesso, anoLetivo, ordenarPautaAlfabeticamente, formatoNome, comAverbamento, MostraCFPauta)
        Else
            Return ListarB(pkTurma, momento, lDisciplinas, numPautaTurmaProcesso, anoLetivo, ordenarPautaAlfabeticamente, formatoNome, comAverbamento, MostraCFPauta, True)
        End If
    End Function

End Class
