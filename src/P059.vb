' Produces a per-student request form for cancelling an enrolment, as a Crystal Reports PDF.
' `Print` reads the selected student and class from the session, stores them in `_IDAluno` and
' `_IDTurma`, and stops with a warning if either is 0. `Imprime` then gathers the guardian, class,
' birthplace, birth date and identity document details, and records access to those sensitive
' fields through `SaveRGPD` before building the report. It exports the PDF into `_pdf` and either
' downloads it or publishes it on the bus, depending on `_send`.
Imports Gizmox.WebGUI.Common
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarAlunos.Relatorios.Crystal
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports ServiceStack.OrmLite
Imports InovarDestaques
Imports Gizmox.WebGUI.Forms
Imports InovarProfissionalDAL.DAL
Imports MembershipRolesProfiles.RGPD
Imports InovarAlunos.Commons

''' <summary>
''' Besides the report-button contract, it is marked as handling sensitive data, matching the RGPD
''' log written in `SaveRGPD`.
''' </summary>
Public Class P059
    Inherits ButtonReport_Profissional
    Implements IAmReportButton, IHaveDadosSensiveis


    ''' <summary>
    ''' Set only for the duration of `Print(send)`. True downloads the file, False publishes it on
    ''' the bus.
    ''' </summary>
    Private _send As Boolean = True

    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P059"

        ButtonToolTip = "Requerimento para anulação de matrícula"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim toReturn As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each reportData As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                toReturn(reportData) = False
            Next
            ' Aluno and Turma are the only entries set to True, telling callers that a selected
            ' student and class must be present.
            toReturn(ReportDataNeeded.Aluno) = True
            toReturn(ReportDataNeeded.Turma) = True

            Return toReturn
        End Get
    End Property

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Dim _pdf As Byte()
    ''' <summary>
    ''' Filled from the session report selection in `Print`; 0 means nothing was selected.
    ''' </summary>
    Dim _IDAluno As Int32 = 0
    Dim _IDTurma As Int32 = 0

    Private Sub Print()
        ' Users flagged `E_INOVAR` get no report and no message.
        If SessionHelper.GetFromSession.User.E_INOVAR Then
            Return
        End If

        Dim currentSession = SessionHelper.GetFromSession
        _IDAluno = currentSession.Report.FK_Aluno
        _IDTurma = currentSession.Report.FK_Turma

        ' The student is checked first, so when both ids are 0 only the student warning appears.
        If _IDAluno = 0 Then
            MyMsg.W("Não existe nenhum aluno para imprimir.", "Impressões")
            Return
        End If

        If _IDTurma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        Imprime()
    End Sub

    Private Sub Imprime()
        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        Dim appHelper = ApplicationHelper.GetFromApplication()

        Dim EncEduc As String = ""
        Dim designacao As String = ""
        Dim ano As String = ""
        Dim ServicoUtil As New InovarProfissionalDAL.DAL.UtilService()
        Dim ObjServicoMatricula As New InovarProfissionalDAL.DAL.MatriculaService
        ' Finds the enrolment for this student and class; the matching `Matricula` supplies the
        ' guardian id used next.
        Dim idMatricula As Int32 = ObjServicoMatricula.DaIDMatriculaAluno(_IDAluno, _IDTurma, "")
        Dim ObjMatricula As New Matricula(idMatricula)
        Dim listaEncEducacao As List(Of String) = ObjServicoMatricula.DaDadosEncarregadoEducacao(ObjMatricula.EncarregadoEducacao)
        Dim Objturma As New Turma(_IDTurma)

        ' When the class exists, the year text comes from its `Fk_Ano` together with the
        ' `AnoCurricular123` setting. Otherwise year and designation stay empty.
        If Objturma.IsNew = False Then ano = UtilService.GetDescricaoAnoCurricular(Objturma.Fk_Ano, appHelper.Config_profissional.AnoCurricular123) : designacao = Objturma.Designacao

        ' The element at index 1 of the guardian data becomes `EncEduc`, which reaches the
        ' `NomeEE` field through `Genero`.
        If Not listaEncEducacao.Count = 0 Then
            EncEduc = listaEncEducacao(1)
        End If

        Dim Genero As String = EncEduc

        ' The access log is written before any report data is read or rendered, so it is stored
        ' even if a later step fails.
        SaveRGPD({_IDAluno}.ToList())

        Dim IA As New InovarProfissionalDAL.DALIDENT.IdentAluno(_IDAluno)

        Dim naturalidade As String = ""
        Dim concelho As String = ""
        Dim nascimento As String = ""

        ' The parish code comes from `Id_Naturalidade`, with a null id treated as 0. Its first
        ' four characters are looked up as the municipality code, and each code is resolved to a
        ' display name.
        If IA.Id_NaturalidadeHasValue Then
            Dim IdFreguesia = ServicoUtil.DaCodFreguesia(Utils.VerificaCampoNuloVemDaBaseDados(IA.Id_Naturalidade, 0))
            Dim concelho_temp = Mid(IdFreguesia, 1, 4)

            naturalidade = (New InovarDal.DALMISI.Freguesias_Misi(ServicoUtil.DaIDFreguesia(IdFreguesia)).Freguesia)
            concelho = (New InovarDal.DALMISI.Concelhos_Misi(ServicoUtil.DaIDConcelho(concelho_temp)).Concelho)
        End If

        ' `UCase` makes the comparison case-insensitive. A foreign birthplace with a country id
        ' becomes "natural de(a) " plus the country name; without a country id, the raw name is
        ' kept. Any other value, including empty, is formatted as parish and municipality.
        If UCase(naturalidade) = "ESTRANGEIRO" Then
            If IA.Id_NaturalidadePaisHasValue Then
                naturalidade = "natural de(a) " + ServicoUtil.GetNaturalidade(IA.Id_NaturalidadePais)
            End If
        Else
            naturalidade = "na freguesia de " & naturalidade & ", concelho de " & concelho & ""
        End If

        ' Uses the short date format of the current culture; it stays empty when no birth date is
        ' stored.
        If IA.NascimentoHasValue Then
            nascimento = IA.Nascimento.ToShortDateString
        End If

        Dim tipoDocIdent As String = ""

        ' The document type description is looked up only when a type id exists, so the
        ' `TipoDocumento` field can be empty.
        If IA.Id_TipoDocIdentHasValue Then
            tipoDocIdent = ServicoUtil.DaTipoIdentificacao(IA.Id_TipoDocIdent, False)
        End If

        Dim outroDocIdent As String = IA.OutroDocIdent

        Using Report As New P059_Requerimento

            ' Both subreports receive the same logo table.
            Report.Subreports.Item(0).Database.Tables(0).SetDataSource(appHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            Report.Subreports.Item(1).Database.Tables(0).SetDataSource(appHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            Report.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(appHelper.Escola_Profissional.NomeImpressao) & "'"

            Report.DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(appHelper.Escola_Profissional.NomeImpressao) & "'"

            '***************************    DESTINATARIO   ********************************************************

            Report.DataDefinition.FormulaFields.Item("NomeEE").Text = "'" & Genero & "'"
            Report.DataDefinition.FormulaFields.Item("NomeAluno").Text = "'" & UtilsProfissional.FazTexto(IA.Nome) & "'"
            Report.DataDefinition.FormulaFields.Item("AnoEscolarActual").Text = "'" & ano & "'"
            Report.DataDefinition.FormulaFields.Item("Turma").Text = "'" & UtilsProfissional.FazTexto(designacao) & "'"
            ' The process number fills both `NumAluno` and, further down, `NumProcesso`.
            Report.DataDefinition.FormulaFields.Item("NumAluno").Text = "'" & IA.NumeroProcesso & "'"

            Report.DataDefinition.FormulaFields.Item("Freguesia").Text = "'" & naturalidade & "'"
            Report.DataDefinition.FormulaFields.Item("DataNascimento").Text = "'" & nascimento & "'"
            Report.DataDefinition.FormulaFields.Item("Requerimento").Text = "'anulação de matrícula'"
            Report.DataDefinition.FormulaFields.Item("Local").Text = "'" & appHelper.Escola_Profissional.EscolaConcelhoFreguesiaImprimir & "'"
            ' The formula name includes a trailing space and must match the field name in the
            ' report definition exactly. The value is today's date written out in words.
            Report.DataDefinition.FormulaFields.Item("Data ").Text = "'" & UtilsProfissional.ConstroiDataExtenso(Date.Now.Date, False) & "'"
            Report.DataDefinition.FormulaFields.Item("NumProcesso").Text = "'" & IA.NumeroProcesso & "'"
            Report.DataDefinition.FormulaFields.Item("CargoDireccao").Text = "'" & appHelper.Escola.TipoOrgaoGestao & "'"
            Report.DataDefinition.FormulaFields.Item("CargoServicosAdministrativos").Text = "'" & appHelper.Escola.TipoChefeServicosAdministrativos & "'"
            Report.DataDefinition.FormulaFields.Item("TipoDocumento").Text = "'" & tipoDocIdent & "'"
            Report.DataDefinition.FormulaFields.Item("NumDocumento").Text = "'" & outroDocIdent & "'"


            Report.Subreports(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P059'"
            Report.Subreports(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(appHelper.Config_profissional.LicenciadoNosRelatorios) & "'"
            Report.Subreports(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & appHelper.Config_profissional.NomeEmpresaNosRelatorios & "'"
            Report.Subreports(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = appHelper.Config_profissional.MostraLicencaNosRelatorios & ""


            ' Exports straight from the report to a stream, converting the download type to the
            ' Crystal export format.
            _pdf = Report.ExportToStream(InovarMais.Core.Shared.DownloadContentType.PDF.ToCrystalFormat).ToByteArray
            ' The download path sends the stored bytes under "Requerimento.pdf". The bus path
            ' publishes the same bytes with the session id.
            If _send Then MyBase.SendFile(_pdf, "Requerimento.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Requerimento", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))

        End Using

        Cursor = Gizmox.WebGUI.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Builds one RGPD log entry containing the report's short and long names, the caller's IP, the
    ''' students as data subjects, the listed fields and the current user. The entry is then saved
    ''' through `SaveRGPDLogsAsParallel`.
    ''' </summary>
    Private Sub SaveRGPD(ByVal LFKAlunos As List(Of Integer))
        ' The field labels correspond to the sensitive data printed: identity document, birth
        ' date, parish and municipality.
        Dim campos As List(Of String) = {"Doc. Identificação", "Data Nascimento", "Freguesia", "Concelho"}.ToList()
        Dim sujeitos As List(Of RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
        Dim toSaveLogs As List(Of RGPD_Log) = New List(Of RGPD_Log)
        Dim nomeReport = NomeReduzidoRelatorio & "-" & NomeExtensoRelatorio
        toSaveLogs.Add(RGPD_Helper.BuildLog(InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me), nomeReport, sujeitos, campos, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))
        If toSaveLogs.Any() Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(toSaveLogs)
        End If
    End Sub

End Class
