' Produces a PDF of the class directors' attendance hours for the current professional school
' year. Print loads the data through ImpressoesService using the year, the school ID and the
' AnoCurricular123 setting. It chooses the heading texts by the school's NIF, binds everything to
' a Crystal report and exports it. Print(send) and _pdf work the same way as in P075: send to the
' browser or publish on the bus, and keep the bytes for the PDF property.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Reporting
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Drawing.Color
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL
Imports InovarServices.CrystalReportsExtensions


Public Class P076
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

#Region "Classes de Serviço"
    ''' <summary>
    ''' True sends the file to the browser and False publishes it on the bus. Print(send) changes it
    ''' for one run only.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Last exported PDF bytes, Nothing before the first print.
    ''' </summary>
    Dim _pdf() As Byte
    Dim ServicoImpressoes As New ImpressoesService
    ''' <summary>
    ''' Default heading texts for the report. They are instance fields overwritten in Print and
    ''' never restored, so once replaced they stay replaced for later prints on this button.
    ''' </summary>
    Dim _TituloDT As String = "DIRETOR(A) DE TURMA"
    Dim _TituloDT2 As String = "Diretores de Turma"
#End Region

    ''' <summary>
    ''' Sets the delivery mode, runs the export, then restores True for normal button clicks.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    Public Sub New(ByVal nomeMenu As String)
        MyBase.New()

        'Catalogação da Função
        NomeOriginalBotao = "P076"

        'Atribuição do Nome e da descrição
        Me.ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P076")
        Me.ButtonToolTip = "Horário de atendimento dos diretores de turma"

        'Atribuição da Acção do Botão
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "IAmReportButton"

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

    ''' <summary>
    ''' Every ReportDataNeeded value is reported as False, since Print reads everything from the
    ''' session and application.
    ''' </summary>
    Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim Dic As New Generic.Dictionary(Of ReportDataNeeded, Boolean)

            For Each Item As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                Dic(Item) = False
            Next

            Return Dic
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


#End Region

    Private Sub Print()

        Dim Dt As New DataTable
        Dim Aplicacao As ApplicationHelperEscola = ApplicationHelper.GetFromApplication.Escola
        Dim Sessao As SessionHelperAnoLectivoProfissional = SessionHelper.GetFromSession().AnoLectivoProfissional

        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        ' The table is loaded for the whole school year of the session, the school's ID and the
        ' AnoCurricular123 configuration value.
        Dt = ServicoImpressoes.ImprimirMapa076(Sessao.AnoLectivoInteiro, Aplicacao.ID, ApplicationHelper.GetFromApplication().Config_profissional.AnoCurricular123)
        ' Schools whose NIF is in this list get the educational-advisor titles instead of the
        ' class-director ones.
        If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial.Contains(ApplicationHelper.GetFromApplication.Escola_Profissional.NIF) Then
            _TituloDT = "ORIENTADOR(A) EDUCATIVO(A)"
            _TituloDT2 = "Orientadores Educativos"
        End If

        Using Rel As New P076_Horario_Atendimento_DT()
            ' The main table gets the schedule rows, and both subreports get the school logos.
            Rel.Database.Tables(0).SetDataSource(Dt)
            Rel.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)
            Rel.Subreports(1).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)
            Rel.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao) & "'"
            Rel.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoTexto & "'"
            Rel.DataDefinition.FormulaFields("TituloDT").Text = "'" & _TituloDT & "'"
            Rel.DataDefinition.FormulaFields("TituloDT2").Text = "'" & _TituloDT2 & "'"
            Rel.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P076'"
            Rel.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios) & "'"
            Rel.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' Passed without quotes, so the formula receives the configuration value as bare text.
            Rel.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = ApplicationHelper.GetFromApplication.Config_profissional.MostraLicencaNosRelatorios & ""


            ' The bytes are kept in _pdf before delivery, so the PDF property can return them
            ' after either path.
            _pdf = Rel.ExportToStream(InovarMais.Core.Shared.DownloadContentType.PDF.ToCrystalFormat).ToByteArray
            If _send Then SendFile(_pdf, "Horario_Atendimento.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Horario_Atendimento", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
        End Using

        Cursor = Gizmox.WebGUI.Forms.Cursors.Default

    End Sub



End Class
