' Prints the protocol document ("Protocolo com empresas") between the school and the company
' selected in the session. A dialog collects the options. VerificaImprimir checks that a protocol
' has been chosen when required, and Imprime builds the clause table, writes the two party
' paragraphs, fills a Crystal report and exports it as Word or PDF. Everything runs synchronously
' in Imprime, with no progress-bar task. The company and protocol IDs come from
' Session.ReportProfissional, and school data comes from ApplicationHelper.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarMais.Core
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs

Public Class P058
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Private _send As Boolean = True

    Public Sub New(ByVal nomeMenu As String)
        MyBase.NomeOriginalBotao = "P058"
        Me.ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, MyBase.NomeOriginalBotao, MyBase.NomeOriginalBotao)
        MyBase.ButtonToolTip = "Protocolo com empresas"
        MyBase.SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Sets _send only for this call, then restores the default True used by button clicks.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
        Me._send = True
    End Sub

    Private ServicoEmpresa As New EmpresaService
    Private ServicoUtil As New UtilService
    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return MyBase.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return MyBase.ButtonText
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each rdn As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))

                d(rdn) = False

            Next
            Return d
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.PROFISSIONAL}
        End Get
    End Property

    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    ''' <summary>
    ''' These are set by the dialog callback. An _IDProtocolo of 0 means every protocol of the
    ''' company is printed.
    ''' </summary>
    Dim _ImpWord As Boolean = False
    Dim _IDProtocolo As Integer = 0
    Dim _PrimeiroOutorEmpresa As Boolean = True
    Dim _FolhaEmBrancoSeparar As Boolean = False
    Private Sub Print()

        ' Resets the previous run's Word flag and protocol before the dialog runs its callback.
        _ImpWord = False
        _IDProtocolo = 0

        Dim p = New JEscolherDadosP058
        p.PopulateForm()
        p.PodeImprimir = AddressOf VerificaImprimir
        p.ShowDialog()

    End Sub

    ''' <summary>
    ''' When a specific protocol is requested, the session must hold a non-zero protocol ID;
    ''' otherwise the user is warned and nothing prints. When none is requested, _IDProtocolo stays
    ''' 0.
    ''' </summary>
    Private Sub VerificaImprimir(ProtocoloSelecionado As Boolean, ImpWord As Boolean, PrimeiroOutorEmpresa As Boolean, folhaEmBrancoSeparar As Boolean)
        _ImpWord = ImpWord
        _PrimeiroOutorEmpresa = PrimeiroOutorEmpresa
        _IDProtocolo = 0
        _FolhaEmBrancoSeparar = folhaEmBrancoSeparar

        If ProtocoloSelecionado Then
            Dim Session As SessionHelper = SessionHelper.GetFromSession()
            _IDProtocolo = Session.ReportProfissional.Reporting_FK_ProtocoloEmpresaSeleccionada
            If _IDProtocolo = 0 Then
                MyMsg.W("Não indicou o protocolo.", "Impressões")
                Exit Sub
            End If
        End If
        Imprime()
    End Sub

    Private Sub Imprime()

        Dim Dados As New DataTable
        Dim App As ApplicationHelper = ApplicationHelper.GetFromApplication
        Dim Session As SessionHelper = SessionHelper.GetFromSession
        Me.Cursor = Cursors.WaitCursor

        ' This is the report's main table. Descricao is filled from each item's Contrato.
        Dados.Columns.Add("Clausula", GetType(String))
        Dados.Columns.Add("Descricao", GetType(String))
        Dados.Columns.Add("Titulo", GetType(String))
        Dados.AcceptChanges()

        Dim idEmpresa As Integer = Session.ReportProfissional.Reporting_FK_EmpresaSeleccionada

        ' A company is required. The cursor is reset before each early exit so the wait cursor is
        ' not left on.
        If idEmpresa = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não selecionou a Empresa.", "Impressões")
            Exit Sub
        End If

        ' A non-zero protocol limits the clauses to that protocol; zero lists all of the company's
        ' protocols.
        If _IDProtocolo <> 0 Then
            For Each item In ServicoEmpresa.DaListaProtocolosEmpresaPeloIDProtocolo(idEmpresa, _IDProtocolo)
                Dados.Rows.Add(item.Clausula, item.Contrato, item.TituloClausula)
                Dados.AcceptChanges()
            Next
        Else
            For Each item In ServicoEmpresa.DaListaProtocolosEmpresa(idEmpresa)
                Dados.Rows.Add(item.Clausula, item.Contrato, item.TituloClausula)
                Dados.AcceptChanges()
            Next
        End If

        If Dados.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para Imprimir.", "Impressões")
            Exit Sub
        End If

        ' DaEmpresa returns a list, and its first entry is taken. This relies on the list holding
        ' at least one entry for a non-zero ID.
        Dim Empresa As DTOListaEmpresas = (New EmpresaService).DaEmpresa(idEmpresa)(0)
        Dim strLocalidade As String = Empresa.CP4 & "-" & Empresa.CP3 & " " & Empresa.Localidade

        Dim PrimeiroOutorrgante As String = ""
        Dim SegundoOutorgante As String = ""

        ' The flag decides which party is the company. The school and company paragraphs swap
        ' places between the two branches. The NIPC is appended only when it has more than 4
        ' characters, so a blank or very short value is left out.
        If _PrimeiroOutorEmpresa Then
            PrimeiroOutorrgante = "Primeiro Outorgante: Entidade de Acolhimento:  " & Empresa.DesignacaoSocial & ""
            If Empresa.NIF.Length > 4 Then
                PrimeiroOutorrgante = PrimeiroOutorrgante & ", NIPC " & Empresa.NIF
            End If
            PrimeiroOutorrgante = PrimeiroOutorrgante & ", sita em " & Empresa.Morada & " " & strLocalidade & ", " & "representada por " & Empresa.RepresentanteEmpresa & ", " & Empresa.CargoRepresentante & "."
            SegundoOutorgante = "Segundo Outorgante: Escola: " & App.Escola_Profissional.NomeImpressao & ", sita em " & App.Escola_Profissional.Morada & " " & App.Escola_Profissional.CodigoPostal _
                & ", " & "representada por " & App.Escola.NomeOrgaoGestao & ", " & App.Escola.TipoOrgaoGestao & "."
        Else
            PrimeiroOutorrgante = "Primeiro Outorgante: Escola: " & App.Escola_Profissional.NomeImpressao & ", sita em " & App.Escola_Profissional.Morada & " " & App.Escola_Profissional.CodigoPostal _
                & ", " & "representada por " & App.Escola.NomeOrgaoGestao & ", " & App.Escola.TipoOrgaoGestao & "."
            SegundoOutorgante = "Segundo Outorgante: Entidade de Acolhimento:  " & Empresa.DesignacaoSocial & ""
            If Empresa.NIF.Length > 4 Then
                SegundoOutorgante = SegundoOutorgante & ", NIPC " & Empresa.NIF
            End If
            SegundoOutorgante = SegundoOutorgante & ", sita em " & Empresa.Morada & " " & strLocalidade & ", " & "representada por " & Empresa.RepresentanteEmpresa & ", " & Empresa.CargoRepresentante & "."
        End If

        Using report As P058_Protocolo_Empresas = New P058_Protocolo_Empresas

            report.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(App.Escola_Profissional.NomeImpressao) & "'"

            ' The clause table feeds the main report. Both subreports get the logo table, as well
            ' as the header and licensing formulas set below.
            report.Database.Tables(0).SetDataSource(Dados)

            report.Subreports(0).Database.Tables(0).SetDataSource(App.Escola_Profissional.LogotiposRelatoriosDataTable)
            report.Subreports(1).Database.Tables(0).SetDataSource(App.Escola_Profissional.LogotiposRelatoriosDataTable)

            report.DataDefinition.FormulaFields("PrimeiroOutorgante").Text = "'" & FazTexto(PrimeiroOutorrgante) & "'"
            report.DataDefinition.FormulaFields("SegundoOutorgante").Text = "'" & FazTexto(SegundoOutorgante) & "'"
            report.DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(App.Escola_Profissional.NomeImpressao) & "'"
            report.DataDefinition.FormulaFields("MoradaEscola").Text = "'" & FazTexto(App.Escola_Profissional.Morada) & "'"
            report.DataDefinition.FormulaFields("Cod_Postal_Escola").Text = "'" & FazTexto(App.Escola_Profissional.CodigoPostal) & "'"
            report.DataDefinition.FormulaFields("RepresentanteEscola").Text = "'" & FazTexto(App.Escola.NomeOrgaoGestao) & "'"
            report.DataDefinition.FormulaFields("Cargo_RepresentanteEscola").Text = "'" & FazTexto(App.Escola.TipoOrgaoGestao) & "'"
            report.DataDefinition.FormulaFields("Localidade").Text = "'" & FazTexto(App.Escola_Profissional.EscolaConcelhoFreguesiaImprimir) & "'"
            ' The date is printed as a blank line so it can be written in by hand.
            report.DataDefinition.FormulaFields("Data").Text = "'___ /___ /_____'"

            report.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P058'"
            report.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(App.Config_profissional.LicenciadoNosRelatorios) & "'"
            report.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(App.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            report.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & App.Config_profissional.MostraLicencaNosRelatorios & ""

            ' _pdf always receives the exported bytes. The send path passes the report object
            ' itself, along with _FolhaEmBrancoSeparar, to SendFileWithFilename, while the bus
            ' message carries _pdf.
            Me._pdf = Export(report, If(_ImpWord, InovarMais.Core.Shared.DownloadContentType.Word, InovarMais.Core.Shared.DownloadContentType.PDF)).ToByteArray
            If Me._send Then SendFileWithFilename(report, "Protocolo_Empresas" & (If(_ImpWord, ".doc", ".pdf")), If(_ImpWord, InovarMais.Core.Shared.DownloadContentType.Word, InovarMais.Core.Shared.DownloadContentType.PDF), _FolhaEmBrancoSeparar) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, Me._pdf, "Protocolo_Empresas", If(_ImpWord, ".doc", ".pdf"), If(_ImpWord, InovarMais.Core.Shared.DownloadContentType.Word, InovarMais.Core.Shared.DownloadContentType.PDF)))

        End Using

        ' Reached only after the Using block, so the report has already been disposed when the
        ' cursor is restored.
        Me.Cursor = Cursors.Default

    End Sub

End Class
