' Prints the EB131 protocol between the school and an empresa. Print requires an empresa and a
' protocol in the session and opens a dialog whose SelecionouOpcoes callback is Imprime, so
' printing runs only with the choices that callback delivers: which party is first, the output
' type and the file extension. Imprime joins empresa data, postal code data, school data from the
' application and the clauses from ImpressoesService.GetMapaEB131 into one Formula, adds the
' school logo and publishes in the chosen format into _pdf.
Imports Relatorios.Alunos.EB131
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarServices.EnsinoBasico

Public Class EB131
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf() As Byte
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB131")
        Me.ButtonToolTip = "Protocolo com Empresas"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property


    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {} ' em todos
        End Get
    End Property
    ''' <summary>
    ''' Quais os dados necessários a recolher
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim load As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                load(item) = False
            Next

            Return load
        End Get
    End Property
    '************************************************************ BOTÓES ************************************************************
    Private Sub Print()
        Dim sessao = SessionHelper.GetFromSession
        ' Both ids must be non-zero before the dialog is built with them; each missing one gets
        ' its own warning, and the empresa is checked first.
        If sessao.Report.FK_Empresa = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouAEmpresa)
            Exit Sub
        End If

        If sessao.Report.FK_EmpresaProtocolo = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOProtocolo)
            Exit Sub
        End If
        Dim form As New JEscolhe_PrimeiroOutorganteEmpresa_PDFouDOC(sessao.Report.FK_Empresa, sessao.Report.FK_EmpresaProtocolo)
        ' Printing is handed to the dialog: Imprime is reached only through this delegate, which
        ' also supplies the output type and extension.
        form.SelecionouOpcoes = AddressOf Imprime
        form.ShowDialog()
    End Sub

    Private Sub Imprime(pkEmpresa As Integer, pkProtocolo As Integer, PrimeiroOutorEmpresa As Boolean, tipo As [Shared].DownloadContentType, extensao As String)
        Dim relatorioDto As New DTOReport
        Dim sessao = SessionHelper.GetFromSession
        Dim applicaion = ApplicationHelper.GetFromApplication
        ' Starts empty and is passed to GetMapaEB131 before its entries are copied into formula,
        ' so whatever it holds at that point comes from that call.
        Dim apresentacao As New Dictionary(Of String, String)
        'Colocar aqui os textos a apresentar da pesquisa efetuada:
        Dim anoturmaService As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim designacaoAno = anoturmaService.VerificaAnoTurmaPelaTurma(sessao.Report.FK_Turma)
        Dim empresa As New Empresa(pkEmpresa)
        Dim cp = (New InovarServices.GLOBAL_.UtilService).DaDadosCodigoPostal(empresa.Fk_CodigoPostal)
        ' Example: CP4 4700, CP3 123 and Localidade Braga give 4700-123 Braga, which fills the
        ' empresa's party text.
        Dim localCPEmpresa = cp.CP4 & "-" & cp.CP3 & " " & cp.Localidade


        Using datatable = (New InovarServices.EnsinoBasico.ImpressoesService).GetMapaEB131(pkEmpresa, pkProtocolo, apresentacao)
            Using Report As New Global.Relatorios.Alunos.EB131.Relatorio
                Dim uService As New InovarServices.GLOBAL_.UtilService
                Dim formula As New Formula
                'Os dados
                uService.SetValuesOfDictionaryTo(apresentacao.ToDictionary(Function(key) key.Key, Function(value) CObj(value.Value)), formula)

                Dim NomeEscola = applicaion.Escola.NomeImpressao
                Dim Morada As String = applicaion.Escola.Morada & " - " & applicaion.Escola.CodigoPostal
                Dim empresaStr As String = empresa.DesignacaoSocial
                ' The NIPC is appended only when Nif has a value other than 0, so a
                ' DesignacaoSocial of X with Nif 0 stays just X.
                If empresa.NifHasValue AndAlso empresa.Nif <> 0 Then
                    empresaStr &= ", NIPC " & empresa.Nif
                End If

                ' The flag only swaps which party is first; both texts use the same wording
                ' pattern, the empresa with localCPEmpresa and its representative, the school with
                ' its address, postal code and management body.
                If PrimeiroOutorEmpresa Then
                    formula.PrimeiroOutorgante = String.Format("Primeiro Outorgante: Entidade de Acolhimento: {0}, sita no(a) {1}, {2}, representada por {3}, {4}.", empresaStr, empresa.Morada, localCPEmpresa, empresa.RepresentanteEmpresa, empresa.CargoRepresentante)
                    formula.SegundoOutorgante = String.Format("Segundo Outorgante: Escola: {0}, sita no(a) {1}, {2}, representada por {3}, {4}.", NomeEscola, applicaion.Escola.Morada, applicaion.Escola.CodigoPostal, applicaion.Escola.NomeOrgaoGestao, applicaion.Escola.TipoOrgaoGestao)
                Else
                    formula.PrimeiroOutorgante = String.Format("Primeiro Outorgante: Escola: {0}, sita no(a) {1}, {2}, representada por {3}, {4}.", NomeEscola, applicaion.Escola.Morada, applicaion.Escola.CodigoPostal, applicaion.Escola.NomeOrgaoGestao, applicaion.Escola.TipoOrgaoGestao)
                    formula.SegundoOutorgante = String.Format("Segundo Outorgante: Entidade de Acolhimento: {0}, sita no(a) {1}, {2}, representada por {3}, {4}.", empresaStr, empresa.Morada, localCPEmpresa, empresa.RepresentanteEmpresa, empresa.CargoRepresentante)
                End If

                formula.NomeEscola = NomeEscola
                ' A fixed blank date pattern is printed instead of a date value.
                formula.Data = "___ /___ /_____"
                formula.MoradaEscola = Morada

                formula.Cod_PostalEscola = applicaion.Escola.CodigoPostal
                formula.RepresentanteEscola = applicaion.Escola.NomeOrgaoGestao
                formula.Cargo_RepresentanteEscola = applicaion.Escola.TipoOrgaoGestao
                formula.Localidade = applicaion.Escola.Concelho & " - " & applicaion.Escola.Freguesia


                ' Each clause row becomes a Formula.Dados item; both Using blocks dispose the
                ' table and the report after publishing.
                Dim lista = datatable.ToTypedList(Of Formula.Dados)()

                formula.Clausulas = lista
                Report.SetToReport(formula, applicaion.Escola.Logotipo.ToImage)
                ' tipo and extensao come from the dialog, so unlike the other report buttons the
                ' format is not fixed to PDF, though the published bytes are still stored in _pdf.
                Me._pdf = PublishWithFileName(Report, Me._send, tipo, extensao, Me.NomeReduzidoRelatorio)
            End Using
        End Using
    End Sub
End Class
