' Builds a PDF report of student behaviour records at the professional-course level, for either
' one class or one teacher's classes. The interface Print(send) stores whether the result is
' downloaded or published, then the private Print opens a selection dialog whose PodeImprimir
' callback is GeraMapa. GeraMapa saves the chosen filters in fields and calls ImprimeMapa.
' ImprimeMapa loads school and configuration values, queries the rows and fills the Crystal
' Reports document before exporting it. The filter fields are shared between these steps, so
' GeraMapa must set them before ImprimeMapa reads them.
Imports InovarDestaques
Imports Gizmox.WebGUI.Forms
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]
Imports InovarMais.Core.Extensions
Imports InovarServices.CrystalReportsExtensions
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports EnsinoBasico.Msg
Imports InovarProfissionalDAL.DAL


Public Class P031
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Defaults to True, so a click on the button produces a download; calling the interface
    ''' Print(False) switches the output to a bus message instead.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private _AnoLectivoInteiro As Integer = 0
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    Private _MostraNomeAluno As Boolean = False
    ''' <summary>
    ''' _IDTurma and _IDProfessor act as alternative filters: GeraMapa sets one of them from the
    ''' session and leaves the other at zero.
    ''' </summary>
    Private _IDTurma As Integer = 0
    Private _ListaIDMatricula As New List(Of Integer)
    Private _IDProfessor As Integer = 0
    Private _AnoCurricular123 As Boolean = False


    Public Sub New(ByVal nomeMenu As String)
        NomeOriginalBotao = "P031"

        Me.ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        Me.ButtonToolTip = "Registo de Comportamentos dos Alunos por Docente"

        ' A button click goes to the parameterless Print, which leaves _send at whatever value it
        ' already holds.
        SetActionToPrintClick(AddressOf Print)

    End Sub

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send

        Me.Print()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is first added as False so the dictionary has an entry
            ' per enum member, and only TurmaEProfessoresProfissional is then flagged, matching
            ' the FK_Turma and FK_Professor values this report reads from the session.
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each d As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                data.Item(d) = False
            Next

            data.Item(ReportDataNeeded.TurmaEProfessoresProfissional) = True

            Return data

        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Cursos_Profissionais}
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()

        Dim form As JEscolherDadosP031 = New JEscolherDadosP031
        ' The dialog is seeded with the session's current class. Nothing is printed unless the
        ' dialog invokes PodeImprimir, which is wired to GeraMapa.
        form.PopulateForm(SessionHelper.GetFromSession.Report.FK_Turma)
        form.PodeImprimir = AddressOf GeraMapa

        form.ShowDialog()

    End Sub

    Private Sub GeraMapa(ByVal TodasTurmas As Boolean, ByVal ListaIDMatricula As List(Of Integer), MostraNomeAluno As Boolean)
        '  ---------  Gera o mapa ----
        '
        _MostraNomeAluno = MostraNomeAluno
        Dim _VarReport As SessionHelperReport = SessionHelper.GetFromSession.Report

        _ListaIDMatricula = ListaIDMatricula
        ' With TodasTurmas True, _IDTurma becomes 0 and _IDProfessor takes FK_Professor. With
        ' False, _IDTurma takes FK_Turma and _IDProfessor becomes 0, so the query is narrowed by
        ' exactly one of the two.
        _IDTurma = If(TodasTurmas, 0, _VarReport.FK_Turma)
        _IDProfessor = If(TodasTurmas, _VarReport.FK_Professor, 0)

        Call ImprimeMapa()

    End Sub

    Private Sub ImprimeMapa()
        '
        ' ------------- Imprime Mapa -----------------
        '
        Dim ObtemContextoWeb As ApplicationHelper = ApplicationHelper.GetFromApplication
        ' School year, logos and footer settings are read at print time from the session and
        ' application, so they reflect the state at the moment the user confirms the dialog.
        _AnoLectivoInteiro = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro

        _LogotiposRelatoriosDataTable = ObtemContextoWeb.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = ObtemContextoWeb.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = ObtemContextoWeb.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = ObtemContextoWeb.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = ObtemContextoWeb.Config_profissional.MostraLicencaNosRelatorios
        _AnoCurricular123 = ObtemContextoWeb.Config_profissional.AnoCurricular123

        ' ------------ Obtem Dados para o Mapa ------------
        Dim dtDados As New DataTable
        dtDados = ServicoImpressoes.ImprimirComportamentoDocente(_IDProfessor,
                                                          _AnoLectivoInteiro,
                                                          _ListaIDMatricula,
                                                          _IDTurma,
                                                          _AnoCurricular123
                                                          )

        ' An empty result stops here with a warning, before any report document is created, so
        ' nothing is sent or published.
        If dtDados.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem comportamentos para imprimir", "Impressões")
            Exit Sub
        End If

        ' ----------- Inicializa o documento com o extensor do Report --------------------
        '
        Using documento As New P031_Registo_Comportamentos_Por_Docente
            ' --- Não não se pode associar diretamente a TBDados.Fill(dtDados), pois perdem-se alguns campos! --
            documento.Database.Tables(0).SetDataSource(dtDados)

            '   --------- Atribui Informação dos Subtotais -------------
            '
            documento.Subreports.Item(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            ' Both subreports take the same logo table; subreport 0 then receives the school name
            ' and subreport 1 the footer fields.
            documento.Subreports.Item(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

            ' Formula text is Crystal formula syntax, so string values are wrapped in single
            ' quotes to become string literals.
            documento.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" + UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) + "'"
            documento.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" + _AnoLectivoTexto + "'"
            ' The Boolean is converted by Visual Basic to the text "True" or "False", which the
            ' formula reads as a Boolean literal.
            documento.DataDefinition.FormulaFields.Item("MostraNomeAluno").Text = _MostraNomeAluno
            documento.Subreports.Item(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P031'"
            documento.Subreports.Item(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" + UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) + "'"
            documento.Subreports.Item(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & _NomeEmpresaNosRelatorios & "'"
            documento.Subreports.Item(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = _MostraLicencaNosRelatorios

            ' ----------- Envia o Relatorio ------------------
            If Me._send = True Then
                ' The download file name is fixed. In the publish branch, the same PDF is exported
                ' as bytes and sent in an ImprimeRelatorio message tagged with this session's id.
                Dim contentType = DownloadContentType.Pdf
                Dim rptStream = documento.ExportToStream(contentType.ToCrystalFormat)
                SendFile(rptStream, "Registo_Comportamentos_Por_Docente.pdf", contentType)

            Else
                Bus.Publish(New ImprimeRelatorio(Me.SessionId, documento.ExportToStream(ExportFormatType.PortableDocFormat).ToByteArray(8192), "Registo_Comportamentos_Por_Docente", ".pdf", DownloadContentType.Pdf))

            End If
        End Using
        ' Runs after the Using block has disposed the report document.
        Me.Cursor = Cursors.Default

    End Sub


End Class
