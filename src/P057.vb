' Produces a company record sheet ("Ficha da empresa") for one chosen company or for all of the
' school's companies, as per-company Crystal Reports exports or as a single spreadsheet. The
' constructor wires the button click to Print(), which opens a chooser dialog. The dialog's
' callback, ConfiguraImpressao, copies school settings, configuration and the user's choices into
' fields, then calls GeraMapa. GeraMapa loads the companies and does the per-company work inside a
' progress-bar task. MostraResultados, attached to the bar's Terminou event, packages the output.
' Because these steps share state through fields, ConfiguraImpressao must run before GeraMapa, and
' it clears the lists at the start of each run.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarMais.Core
Imports System.Web
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs

Public Class P057
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True sends the result as a file download through SendFile; False publishes it as a
    ''' Msg.ImprimeRelatorio on the bus instead. MostraResultados reads it.
    ''' </summary>
    Private _send As Boolean = True

    Public Sub New(ByVal nomeMenu As String)
        MyBase.NomeOriginalBotao = "P057"
        ' The visible button text comes from EscolaService, looked up from the menu name and the
        ' "P057" code (passed twice). NomeReduzidoRelatorio returns this text.
        Me.ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, MyBase.NomeOriginalBotao, MyBase.NomeOriginalBotao)
        MyBase.ButtonToolTip = "Ficha da empresa"
        MyBase.SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Sets _send only for this call, then restores the default True, so later clicks routed
    ''' through SetActionToPrintClick send a download again.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
        Me._send = True
    End Sub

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

    ''' <summary>
    ''' Builds a new dictionary on every read, mapping each ReportDataNeeded value to False. This
    ''' report loads its own data through EmpresaService instead.
    ''' </summary>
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

    ''' <summary>
    ''' Holds the last produced bytes: .xlsx, a zip of documents or a merged PDF, depending on the
    ''' options chosen. PDF exposes it.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

#Region "Dados para Relatório"

    ''' <summary>
    ''' Filled in ConfiguraImpressao and read by GeraRelatorio while it runs inside the progress-bar
    ''' task. _ListaPDFS collects one exported stream per company.
    ''' </summary>
    Dim _ListaPDFS As New List(Of System.IO.Stream)
    Dim _LogotiposRelatoriosDataTable As New DataTable
    Dim _EscolaNomeEscolaImpressao As String = ""
    Dim _NomeEmpresaNosRelatorios As String = ""
    Dim _MostraLicencaNosRelatorios As Boolean = False
    Dim _LicenciadoNosRelatorios As String = ""

#End Region

    Private Sub Print()
        'Selecciona todas as Empresas ou só a seleccionada
        Dim p = New JEscolherAluno_Todos_SeleccionadoProfissional
        ' The dialog's PodeImprimir callback is ConfiguraImpressao, which receives the chosen
        ' scope and output format.
        p.PopulateForm("Empresa selecionada", "Todas as empresas", True, True, False)
        p.PodeImprimir = AddressOf ConfiguraImpressao
        p.ShowDialog()
    End Sub

    ''' <summary>
    ''' _LEmp is the list of companies to process. _IDEmpresa is used only when _TodasEmpresas is
    ''' False. _ImpWord and _ImpExcel choose the output format.
    ''' </summary>
    Dim _LEmp As New List(Of DTOListaEmpresas)
    Dim sEmp As New EmpresaService
    Dim _IDEscola As Integer = 0
    Dim _IDEmpresa As Integer = 0
    Dim _TodasEmpresas As Boolean = False
    Dim _ImpExcel As Boolean = False
    Dim _ImpWord As Boolean = False
    Private Sub ConfiguraImpressao(TodasEmpresas As Boolean, ImpWord As Boolean, ImpExcel As Boolean, AssinaturaServicosAdministracaoEscolar As Boolean, nomeReduzido As Boolean)

        ' Clears the streams and companies from any previous run, so they are not merged into this
        ' run's output.
        Me._ListaPDFS.Clear()
        _LEmp.Clear()
        Dim Session As SessionHelper = SessionHelper.GetFromSession()
        Dim App As ApplicationHelper = ApplicationHelper.GetFromApplication
        'Logotipo-----------------------
        Me._LogotiposRelatoriosDataTable = App.Escola_Profissional.LogotiposRelatoriosDataTable
        'Logotipo-----------------------
        Me._EscolaNomeEscolaImpressao = FazTexto(App.Escola_Profissional.NomeImpressao)
        Me._LicenciadoNosRelatorios = FazTexto(App.Config_profissional.LicenciadoNosRelatorios)
        Me._NomeEmpresaNosRelatorios = App.Config_profissional.NomeEmpresaNosRelatorios
        Me._MostraLicencaNosRelatorios = App.Config_profissional.MostraLicencaNosRelatorios

        ' The selected company is read from the session even when all companies are chosen.
        ' GeraMapa ignores it in that case.
        _IDEmpresa = Session.ReportProfissional.Reporting_FK_EmpresaSeleccionada
        _IDEscola = App.Escola.ID
        _TodasEmpresas = TodasEmpresas
        _ImpExcel = ImpExcel
        _ImpWord = ImpWord
        GeraMapa()

    End Sub

    Dim PBar As TaskBar.ProgrBar
    Dim _ErroBarraProgresso As String = ""
    Dim _DTExcel As New DataTable
    Private ServicoUtil As New UtilService
    ''' <summary>
    ''' Any exception thrown before or while the task is started lands in the outer Catch. There,
    ''' MostraResultados is called directly so the error text is still shown. Exceptions thrown
    ''' inside the task go to the inner Catch instead.
    ''' </summary>
    Private Sub GeraMapa()

        _ErroBarraProgresso = ""

        Try


            If _TodasEmpresas Then
                'Todas as empresas
                _LEmp = sEmp.DaListaEmpresas(_IDEscola)
            Else
                'Só uma empresa
                _LEmp = sEmp.DaEmpresa(_IDEmpresa)
            End If


            ' One extra step is added for the final "Finalizado" report. For example, with 3
            ' companies the bar runs from 1 to 4: companies report 1, 2 and 3 (shown as "2 de 3",
            ' and so on), and the end reports 4.
            Dim nrPessoas = _LEmp.Count + 1

            ' A GUID suffix gives each run's bar a distinct name.
            PBar = New TaskBar.ProgrBar("P057" & Guid.NewGuid.ToString(), True, True)

            PBar.SetTitle(NomeExtensoRelatorio)
            PBar.SetMinMaxProgressBar(1, nrPessoas)

            ' MostraResultados turns the collected rows or streams into the delivered file. The
            ' other two handlers do nothing.
            AddHandler PBar.Terminou, AddressOf MostraResultados
            AddHandler PBar.ProgressBarValueChanged, AddressOf ProgressBarValueChanged
            AddHandler PBar.DataReceived, AddressOf DataReceived

            Dim j As Integer = 0

            ' On any exception, the message is kept in _ErroBarraProgresso and the bar is still
            ' moved to its last value, so MostraResultados shows the error instead of output.
            PBar.RunTask(Sub()
                             Try
                                 'Preencher as empresas
                                 If _ImpExcel Then
                                     Me._DTExcel = New DataTable()
                                     _DTExcel.Columns.Add("Entidade - DESIGNAÇÃO SOCIAL", GetType(String))
                                     _DTExcel.Columns.Add("Entidade - NIPC", GetType(String))
                                     _DTExcel.Columns.Add("Entidade - Morada", GetType(String))
                                     _DTExcel.Columns.Add("Entidade - Cód. Postal", GetType(String))
                                     _DTExcel.Columns.Add("Entidade - Telefone", GetType(String))
                                     _DTExcel.Columns.Add("Entidade - E-mail", GetType(String))
                                     _DTExcel.Columns.Add("Entidade - NATUREZA JURÍDICA", GetType(String))
                                     _DTExcel.Columns.Add("Entidade - ATIVIDADE PRINCIPAL", GetType(String))
                                     _DTExcel.Columns.Add("Entidade - CAE", GetType(String))
                                     _DTExcel.Columns.Add("Representante Entidade - NOME", GetType(String))
                                     _DTExcel.Columns.Add("Representante - CARGO", GetType(String))
                                     _DTExcel.Columns.Add("OBSERVAÇÕES", GetType(String))
                                     For Each item In _LEmp
                                         j += 1
                                         PBar.ReportProgress(j, Nothing, "A adicionar empresa: " & j & " de " & nrPessoas - 1)
                                         ' The postal column joins CP4, CP3 and Localidade as
                                         ' "CP4-CP3 Localidade", for example "4700-123 Braga".
                                         _DTExcel.Rows.Add(item.DesignacaoSocial, item.NIF, item.Morada, item.CP4 & "-" & item.CP3 & " " & item.Localidade, item.Telefone, item.Email, item.NaturezaJuridica, item.ActividadePrincipal, item.CAE, item.RepresentanteEmpresa, item.CargoRepresentante, item.Observacoes)
                                     Next
                                     PBar.ReportProgress(nrPessoas, Nothing, "Finalizado")
                                 Else
                                     For Each empresa In _LEmp
                                         j += 1
                                         PBar.ReportProgress(j, Nothing, "A gerar o relatório: " & j & " de " & nrPessoas - 1)
                                         ' Each company gets its own exported document. A Nothing
                                         ' result is skipped, so it never reaches the merge step.
                                         Dim ListaDadosAdicionar As System.IO.Stream = GeraRelatorio(empresa)
                                         If ListaDadosAdicionar IsNot Nothing Then
                                             Me._ListaPDFS.Add(ListaDadosAdicionar)
                                         End If

                                     Next
                                     PBar.ReportProgress(nrPessoas, Nothing, "Finalizado")
                                 End If
                             Catch ex As Exception
                                 _ErroBarraProgresso = ex.ToString()
                                 PBar.ReportProgress(nrPessoas, Nothing, "Finalizado")
                             End Try

                         End Sub)

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString()
            MostraResultados()
        End Try

    End Sub

    ''' <summary>
    ''' Fills one P057_Ficha_Empresa for a single company and exports it. Word takes precedence over
    ''' Excel, and PDF is the default. The report is disposed when the Using block ends; the
    ''' returned stream belongs to the caller and is disposed later in MostraResultados.
    ''' </summary>
    Private Function GeraRelatorio(Emp As DTOListaEmpresas) As System.IO.Stream

        Dim result As System.IO.Stream = Nothing
        Using report As P057_Ficha_Empresa = New P057_Ficha_Empresa()

            ' Both subreports read the logo table. Subreport 0 also gets the school name, and
            ' subreport 1 gets the model code and the licensing fields.
            report.Subreports(0).Database.Tables(0).SetDataSource(Me._LogotiposRelatoriosDataTable)
            report.Subreports(1).Database.Tables(0).SetDataSource(Me._LogotiposRelatoriosDataTable)

            report.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & Me._EscolaNomeEscolaImpressao & "'"

            ' Each formula is set to a Crystal string literal by wrapping the value in single
            ' quotes. Free-text fields go through FazTexto first, while NIF, CAE and the CP codes
            ' are inserted as they are.
            report.DataDefinition.FormulaFields("DesignacaoSocialEmpresa").Text = "'" & FazTexto(Emp.DesignacaoSocial) & "'"
            report.DataDefinition.FormulaFields("NIPC").Text = "'" & Emp.NIF & "'"
            report.DataDefinition.FormulaFields("Morada").Text = "'" & FazTexto(Emp.Morada) & "'"
            report.DataDefinition.FormulaFields("Cod_Postal").Text = "'" & Emp.CP4 & "-" & Emp.CP3 & " " & FazTexto(Emp.Localidade) & "'"
            report.DataDefinition.FormulaFields("NumTelefone").Text = "'" & FazTexto(Emp.Telefone) & "'"
            report.DataDefinition.FormulaFields("Email").Text = "'" & FazTexto(Emp.Email) & "'"
            report.DataDefinition.FormulaFields("NaturezaJuridica").Text = "'" & FazTexto(Emp.NaturezaJuridica) & "'"
            report.DataDefinition.FormulaFields("ActividadePrincipal").Text = "'" & FazTexto(Emp.ActividadePrincipal) & "'"
            report.DataDefinition.FormulaFields("CAE").Text = "'" & Emp.CAE & "'"
            report.DataDefinition.FormulaFields("Representante_Nome").Text = "'" & FazTexto(Emp.RepresentanteEmpresa) & "'"
            report.DataDefinition.FormulaFields("Representante_Cargo").Text = "'" & FazTexto(Emp.CargoRepresentante) & "'"
            report.DataDefinition.FormulaFields("Observacoes").Text = "'" & FazTexto(Emp.Observacoes) & "'"

            report.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P057'"
            report.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & Me._LicenciadoNosRelatorios & "'"
            report.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(Me._NomeEmpresaNosRelatorios) & "'"
            ' No quotes here, so the formula receives the Boolean's text (True or False) as a
            ' boolean literal rather than a string.
            report.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & Me._MostraLicencaNosRelatorios & ""


            If _ImpWord Then
                result = report.ExportToStream(ExportFormatType.WordForWindows)
            ElseIf _ImpExcel Then
                result = report.ExportToStream(ExportFormatType.Excel)
            Else
                result = report.ExportToStream(ExportFormatType.PortableDocFormat)
            End If

            Return result

        End Using

    End Function

    ''' <summary>
    ''' An error message takes priority over output. With Excel chosen, the table is saved as a
    ''' single .xlsx file. Otherwise at least one stream is required: Word streams are zipped as
    ''' .doc entries, and PDFs are merged into one document.
    ''' </summary>
    Private Sub MostraResultados()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
        Else
            If _ImpExcel Then
                _pdf = _DTExcel.ExportToNewXLSXByteArrayExcel(False, "")
                If _send Then Me.SendFile(_pdf, "Empresas.xlsx", InovarMais.Core.Shared.DownloadContentType.Excel) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Empresas", ".xlsx", InovarMais.Core.Shared.DownloadContentType.Excel))
            Else
                ' An empty list, for example when there are no companies, gives a warning and
                ' leaves _pdf as it was.
                If Me._ListaPDFS.Count = 0 Then
                    Me.Cursor = Cursors.Default
                    MyMsg.W("Não existem dados para Imprimir.", "Impressões")
                    Exit Sub
                Else
                    Me.Cursor = Cursors.WaitCursor
                    If _ImpWord Then
                        _pdf = Zip.CompressStreamsToByteArray(Me._ListaPDFS, ".doc")
                        If _send Then Me.SendFile(_pdf, "Ficha_Empresa.zip", InovarMais.Core.Shared.DownloadContentType.Word) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Ficha_Empresa", ".zip", InovarMais.Core.Shared.DownloadContentType.Word))
                    ElseIf _ImpExcel Then
                        _pdf = Zip.CompressStreamsToByteArray(Me._ListaPDFS, ".xls")
                        If _send Then Me.SendFile(_pdf, "Ficha_Empresa.zip", InovarMais.Core.Shared.DownloadContentType.Excel) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Ficha_Empresa", ".zip", InovarMais.Core.Shared.DownloadContentType.Excel))
                    Else
                        _pdf = Utils.JuntarVariosPDFsNumSo(Me, Me._ListaPDFS, False)
                        If _send Then Me.SendFile(_pdf, "Ficha_Empresa.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Ficha_Empresa", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
                    End If
                    ' Each stream is disposed once it has been packaged. The list itself is only
                    ' cleared at the next ConfiguraImpressao.
                    For Each memoryStream In Me._ListaPDFS
                        memoryStream.Dispose()
                    Next
                    Me.Cursor = Cursors.Default
                End If
            End If
        End If

    End Sub

    Private Sub ProgressBarValueChanged(ByVal sender As Object, ByVal e As TaskBar.MProgressValueEventArgs)
    End Sub

    Private Sub DataReceived(ByVal sender As Object, ByVal e As TaskBar.MDataReceivedEventArgs)
    End Sub

End Class
