' Fetches the regulation clauses of the current school and publishes them as a PDF report. The
' report carries the school logo, the locality and a blank date line. Print loads the clause list
' and warns and stops when the list is empty; otherwise Imprime maps each clause into the report
' formula and publishes it. _send selects the publish mode, and _pdf keeps the result for the PDF
' property.
Imports InovarMais.Core.Shared.Classes
Imports InovarMais.Core.Extensions.Text
Imports InovarMais.Core.Extensions.Control
Imports InovarMais.Core.Extensions.Data
Imports InovarServices.EnsinoBasico
Imports EnsinoBasico.Relatorios.Alunos
Imports InovarServices.GLOBAL_
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions.Images
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.GLOBAL_.Utils
Imports Telerik.Reporting.Processing
Imports EnsinoBasico.Relatorios.Alunos.EB212

Public Class EB212
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Changed only through Print(send); a plain button click publishes with the default True.
    ''' </summary>
    Dim _send As Boolean = True
    Dim _pdf As Byte() = Nothing

    Sub New()
        ' The button text comes from the certification helper, and a click is wired to the private
        ' Print.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB212")
        Me.ButtonToolTip = "Regulamento"
        Me.SetActionToPrintClick(New Action(AddressOf Print))
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the caller's publish flag and then runs the same path as a click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() _
        Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Todos}
        End Get
    End Property
    ''' <summary>
    ''' Every ReportDataNeeded value is False, so no optional data is requested.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) _
       Implements IAmReportButton.NeededData
        Get
            Dim Return1 As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each level As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                Return1(CType(level, ReportDataNeeded)) = False
            Next

            Return Return1
        End Get

    End Property

    ''' <summary>
    ''' The school ID comes from the application object. An empty clause list resets the cursor and
    ''' shows a warning before any report object is created.
    ''' </summary>
    Private Sub Print()
        Dim s = SessionHelper.GetFromSession
        Dim a = ApplicationHelper.GetFromApplication

        Dim dadosRegulamento = New EscolaService().DaListaRegulamentosCEFECT(a.Escola.ID)

        If Not dadosRegulamento.Any Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para Imprimir.", "Impressões")
            Exit Sub
        End If

        Imprime(s.Report.FK_Empresa, s.Report.FK_EmpresaProtocolo, dadosRegulamento)

    End Sub

    ''' <summary>
    ''' Builds the formula inside a Using block so the report object is disposed after publishing,
    ''' while _pdf keeps the bytes.
    ''' </summary>
    Private Sub Imprime(pkEmpresa As Integer, pkProtocolo As Integer,
                        regulamentoData As List(Of DTORegulamentoCEFECT))
        Dim p1 = New DTOReport()

        Dim session As SessionHelper = SessionHelper.GetFromSession()
        Dim App As ApplicationHelper = ApplicationHelper.GetFromApplication()

        Dim dic As New Dictionary(Of String, String)

        Dim TurmaEx = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim AnoTurma = TurmaEx.VerificaAnoTurmaPelaTurma(session.Report.FK_Turma)

        Using report1 = New Relatorios.Alunos.EB212.Relatorio()

            Dim utilService As New InovarServices.GLOBAL_.UtilService
            Dim formula As New Relatorios.Alunos.EB212.Formula
            utilService.SetValuesOfDictionaryTo(Of Relatorios.Alunos.EB212.Formula)(
                dic.ToDictionary(Function(key) key.Key, Function(value) CObj(value.Value)), formula)

            Dim Escola As String = App.Escola.NomeImpressao.ToCrystal()
            Dim Morada As String = (App.Escola.Morada + " - " + App.Escola.CodigoPostal).ToCrystal()

            ' The date is left as a blank line to be filled in by hand.
            formula.Data = "___ /___ /_____"
            formula.Localidade = App.Escola.Concelho + " - " + App.Escola.Freguesia

            ' Each clause keeps the order returned by the service and copies Clausula, Descricao
            ' and Titulo.
            formula.Regulamentos = regulamentoData.Select(Function(x) New Relatorios.Alunos.EB212.Formula.Dados With {
                                                               .Clausula = x.Clausula,
                                                               .Descricao = x.Descricao,
                                                               .Titulo = x.Titulo}).ToList()

            ' The formula and the school logo must be set on the report before PublishWithFileName
            ' renders it.
            report1.SetToReport(formula, App.Escola.Logotipo.ToImage)
            _pdf = PublishWithFileName(report1, _send, DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio)

        End Using
    End Sub


End Class
