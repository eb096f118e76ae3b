' Defines the P125 report button for the Profissional teaching level. The constructor names the
' button and wires a click to Print, which opens the JEscolherDadosP125 dialog. The dialog calls
' back GeraReport with the chosen month, format, start-of-year flag and notes. GeraReport reads
' session and application configuration, builds the InovarServices P125 data service, fills a
' P125_Moita report and publishes it. The send flag set by Print(send) and the bytes behind PDF
' are instance state shared across these steps, so PDF stays Nothing until GeraReport has run.
Imports Relatorios.Profissional
Imports InovarProfissionalDAL.DAL

#Region "Relatórios de Alunos"

#Region "Botões"
''' <summary>
''' Relatório de Acompanhamento Periódico
''' </summary>
Public Class P125
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton
    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P125"
        ' The visible text comes from EscolaService using the menu name and the code "P125", and
        ' NomeReduzidoRelatorio returns that same text.
        Me.ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P125")
        Me.ButtonToolTip = "Relatório de Acompanhamento Periódico"
        SetActionToPrintClick(AddressOf Print)
    End Sub
    ''' <summary>
    ''' Decides whether publishing sends the report; it starts True and keeps the last value given
    ''' to Print(send), so a later plain Print() reuses it.
    ''' </summary>
    Private _send As Boolean = True

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    ''' <summary>
    ''' Builds a new dictionary on each read with every ReportDataNeeded value mapped to False.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(item) = False
            Next
            Return result
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public Sub Print()
        ' Imprime is assigned before ShowDialog so the dialog can call GeraReport while open; the
        ' Using block disposes the form once ShowDialog returns.
        Using f = New JEscolherDadosP125
            f.PopulateForm()
            f.Imprime = AddressOf GeraReport
            f.ShowDialog()
        End Using
    End Sub
    Private _pdf As Byte()
    ''' <summary>
    ''' Holds the bytes from the most recent PublishWithFileName call.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property
    ''' <summary>
    ''' Needs a session with a current report class and academic year; both the global and the
    ''' per-year minute values are handed to the service.
    ''' </summary>
    Private Sub GeraReport(mes As Integer, formato As InovarMais.Core.Shared.DownloadContentType, inicioAnoLetivoAlunosFrequentar As Boolean, notas As String)
        Dim sh = SessionHelper.GetFromSession
        Dim ash = ApplicationHelper.GetFromApplication
        Dim idTurma = sh.Report.FK_Turma
        Dim anoLetivo = sh.AnoLectivoProfissional.AnoLectivoInteiro
        Dim anoCurricular123 = ash.Config_profissional.AnoCurricular123
        Dim minutosTempoLetivoPorAnoLectivo = ash.Config_profissional.ValorFormulaParaMinutosTempoLetivo
        Dim minutosTempoLectivo = ash.Config_profissional.GetValorFormulaParaMinutosTempoLectivo(anoLetivo)
        Dim idEscola = ash.Escola.ID
        Dim sumariosPorHoraInicioFim = ash.Config_profissional.SumariosPorHoraInicioFim
        Dim configTotalFaltasPorAnoLectivo = ash.Config_profissional.ConfigTotalFaltasPorAnoLectivo
        Dim configOrdemNAturalModulos = ash.Config_profissional.ConfigOrdemNAturalModulos
        Dim OrdenarPautaAlfabeticamente = ash.Config_profissional.OrdenarPautaAlfabeticamente
        Dim CalculaContagemPelasHoras = ash.Config.CalculaContagemPelasHoras
        Dim s As New InovarServices.Profissional.P125(idTurma, mes, inicioAnoLetivoAlunosFrequentar, anoLetivo, anoCurricular123, idEscola, minutosTempoLetivoPorAnoLectivo,
                                                      configTotalFaltasPorAnoLectivo, minutosTempoLectivo, sumariosPorHoraInicioFim, configOrdemNAturalModulos, OrdenarPautaAlfabeticamente, CalculaContagemPelasHoras)
        ' Header data also carries the free-text notes chosen in the dialog.
        Dim cabec = s.GetDadosCabecalho(notas)
        Dim tabela = s.GetDadosTabela()

        Dim r As New P125_Moita(cabec, tabela)

        ' Publishes under the short report name, sending or not according to _send.
        Me._pdf = Me.PublishWithFileName(r, Me._send, formato, "", Me.NomeReduzidoRelatorio)
    End Sub

End Class
#End Region

#End Region
