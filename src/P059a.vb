' Produces a Crystal Reports request document for annulling a contract, for the student and class
' held in the session's report selection, and either downloads it or publishes it on the bus. A
' button click runs the parameterless Print, which reads and checks the student and class IDs and
' then calls Imprime. Imprime gathers enrolment, guardian, class and identity data, and logs the
' personal-data access through SaveRGPD. It then fills the report's formula fields and exports the
' report to PDF. The _send flag, set by the interface overload of Print, chooses how the PDF is
' delivered, and the bytes stay in _pdf for the PDF property.
Imports InovarMais.Reporting.Model
Imports InovarMais.Core.Common.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarDal.DALMISI
Imports InovarMais.Core.Common.CommonTexts
Imports InovarServices.EnsinoBasico.NivelEnsino
Imports MembershipRolesProfiles.RGPD
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Reporting
Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL.DALIDENT
Imports InovarServices.CrystalReportsExtensions

''' <summary>
''' Acts both as a clickable button and as an IAmReportButton that other code can drive: it requests
''' student and class data and exposes the generated PDF.
''' </summary>
Public Class P059a
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Implements IHaveDadosSensiveis


#Region " Variáveis "

    ''' <summary>
    ''' Chooses delivery in Imprime: True sends the PDF as a file download and False publishes it as
    ''' an ImprimeRelatorio message. It defaults to True and is False only during a call to
    ''' Print(False).
    ''' </summary>
    Dim _send As Boolean = True

    ''' <summary>
    ''' Holds the last exported PDF. It is Nothing until Imprime has run once, and it is kept after
    ''' delivery so the PDF property can return it.
    ''' </summary>
    Private _pdf() As Byte
    ''' <summary>
    ''' Copied from the session's report selection in Print, where 0 means nothing is selected and
    ''' stops the printing.
    ''' </summary>
    Private _IDAluno As Integer = 0
    Private _IDTurma As Integer = 0

#End Region


#Region " Initialize "

    Public Sub New(ByVal nomeMenu As String)

        NomeOriginalBotao = "P059a"

        ButtonToolTip = "Requerimento para anulação de contrato"

        ' EscolaService resolves the visible caption from the menu name and this button's code,
        ' while the tooltip keeps the fixed descriptive title.
        ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)

        ' A click runs the parameterless Print, which downloads the file because _send still holds
        ' its default True.
        SetActionToPrintClick(AddressOf Print)
    End Sub

#End Region


#Region "IAmReportButton implementation"

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        ' Lets callers choose the delivery. _send is reset to True afterwards so that a later
        ' button click goes back to downloading.
        _send = send
        Print()
        _send = True
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return MyBase.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return MyBase.ButtonText
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)

            ' Every enum value starts as False so consumers find a key for each one. Only Aluno
            ' and Turma are then set True, so an enum with five values yields three False entries
            ' and two True entries.
            For Each valor As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(valor) = False
            Next

            dic(ReportDataNeeded.Aluno) = True
            dic(ReportDataNeeded.Turma) = True

            Return dic

        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Limits the report to the SecundarioProfissional teaching level.
            Return New InovarServices.EnsinoBasico.NivelEnsino() {SecundarioProfissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


#End Region

    Private Sub Print()
        ' Users whose E_GALMELIO flag is set get no report and no message, because the whole
        ' flow sits inside this check.
        If Not SessionHelper.GetFromSession.User.E_INOVAR Then

            Dim helper As SessionHelper = SessionHelper.GetFromSession()


            ' The student is checked before the class, so when both IDs are 0 only the
            ' missing-student warning appears.
            _IDAluno = helper.Report.FK_Aluno
            _IDTurma = helper.Report.FK_Turma

            If _IDAluno = 0 Then
                MyMsg.W("Não existe nenhum aluno para imprimir.", "Impressões")
                Exit Sub
            ElseIf _IDTurma = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
                Exit Sub
            End If

            Imprime()

        End If

    End Sub

    Private Sub Imprime()

        Cursor = Cursors.WaitCursor


        Dim helper As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim util As New UtilService
        Dim _Matricula As Matricula
        Dim _IDMatricula As Integer
        Dim L As List(Of String)
        Dim NomeEE As String = ""
        Dim turma As String = ""
        Dim anocurr As String = ""

        Dim serviceMat As New MatriculaService
        ' The enrolment is found from the student and class pair. Its guardian reference feeds
        ' DaDadosEncarregadoEducacao, and the guardian name is read from index 1 of the returned
        ' list.
        _IDMatricula = serviceMat.DaIDMatriculaAluno(_IDAluno, _IDTurma, "")
        _Matricula = New Matricula(_IDMatricula)

        L = serviceMat.DaDadosEncarregadoEducacao(_Matricula.EncarregadoEducacao)

        Dim t As New Turma(_IDTurma)

        ' When the class is new, the curricular year and class name stay empty strings on the
        ' report.
        If Not t.IsNew Then
            anocurr = UtilService.GetDescricaoAnoCurricular(t.Fk_Ano, helper.Config_profissional.AnoCurricular123)
            turma = t.Designacao
        End If


        If L.Count > 0 Then
            NomeEE = L(1)
        End If


        Dim nomeeeImpresso As String = NomeEE

        ' Access to the student's identity document, birth date, parish and council is logged
        ' before the report is built, so the log entry exists even if a later step fails.
        SaveRGPD((New List(Of Integer)(New Integer() {_IDAluno})))

        Dim di As New DALIDENT.IdentAluno(_IDAluno)


        Dim Naturalidade As String = ""
        Dim Concelho As String = ""
        Dim nasc As String = ""


        If di.Id_NaturalidadeHasValue Then
            Dim Codigo As String = (util.DaCodFreguesia(Utils.VerificaCampoNuloVemDaBaseDados(di.Id_Naturalidade, 0)))
            ' The first four characters of the parish code serve as the council code, so a code
            ' "123456" looks up council "1234". Without a stored birthplace, both names stay
            ' empty.
            Dim Codigo_Concelho As String = Mid(Codigo, 1, 4)

            Naturalidade = (New Freguesias_Misi(util.DaIDFreguesia(Codigo))).Freguesia
            Concelho = (New Concelhos_Misi(util.DaIDConcelho(Codigo_Concelho))).Concelho
        End If

        ' A foreign birthplace is rewritten with the country name when one is stored, and
        ' otherwise keeps the parish text. Every other case, including an empty birthplace,
        ' produces the parish and council phrase, which gives "na freguesia de , concelho de "
        ' when both names are empty.
        If UCase(Naturalidade) = "ESTRANGEIRO" Then
            If di.Id_NaturalidadePaisHasValue Then
                Naturalidade = "natural de(a) " & util.GetNaturalidade(di.Id_NaturalidadePais)
            End If
        Else
            Naturalidade = "na freguesia de " & Naturalidade & ", concelho de " & Concelho & ""
        End If

        If di.NascimentoHasValue Then
            ' Formatted with the current culture's short date pattern.
            nasc = (di.Nascimento.ToShortDateString())
        End If

        Dim tipoDocumento As String = ""
        If di.Id_TipoDocIdentHasValue Then
            tipoDocumento = (util.DaTipoIdentificacao(di.Id_TipoDocIdent, False))
        End If
        Dim numeroDocumento As String = di.OutroDocIdent


        ' Using disposes the report object once export and delivery finish, even if one of them
        ' throws.
        Using Rel As New P059_Requerimento

            ' Both subreports read the same logo table from the school settings.
            Rel.Subreports(0).Database.Tables(0).SetDataSource(helper.Escola_Profissional.LogotiposRelatoriosDataTable)
            Rel.Subreports(1).Database.Tables(0).SetDataSource(helper.Escola_Profissional.LogotiposRelatoriosDataTable)

            ' Each formula field is set to a quoted string literal, so the report shows the value
            ' as text. The school name goes to both the main report and subreport 0.
            Rel.Subreports(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" + UtilsProfissional.FazTexto(helper.Escola_Profissional.NomeImpressao) + "'"

            Rel.DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" + UtilsProfissional.FazTexto(helper.Escola_Profissional.NomeImpressao) + "'"

            Rel.DataDefinition.FormulaFields.Item("NomeEE").Text = "'" + nomeeeImpresso + "'"

            Rel.DataDefinition.FormulaFields.Item("NomeAluno").Text = "'" + UtilsProfissional.FazTexto(di.Nome) + "'"
            Rel.DataDefinition.FormulaFields.Item("AnoEscolarActual").Text = "'" + anocurr + "'"
            Rel.DataDefinition.FormulaFields.Item("Turma").Text = "'" + UtilsProfissional.FazTexto(turma) + "'"
            ' The process number fills both NumAluno and NumProcesso.
            Rel.DataDefinition.FormulaFields.Item("NumAluno").Text = "'" + CStr(di.NumeroProcesso) + "'"
            Rel.DataDefinition.FormulaFields.Item("Freguesia").Text = "'" + Naturalidade + "'"
            Rel.DataDefinition.FormulaFields.Item("DataNascimento").Text = "'" + nasc + "'"


            Rel.DataDefinition.FormulaFields.Item("Requerimento").Text = "'anulação de contrato'"

            Rel.DataDefinition.FormulaFields.Item("Local").Text = "'" + helper.Escola_Profissional.EscolaConcelhoFreguesiaImprimir + "'"
            ' The field key includes a trailing space and must match the report's field name
            ' exactly.
            Rel.DataDefinition.FormulaFields.Item("Data ").Text = "'" + EnsinoBasico.UtilsProfissional.ConstroiDataExtenso(Date.Now().Date, False) + "'"

            Rel.DataDefinition.FormulaFields.Item("NumProcesso").Text = "'" + CStr(di.NumeroProcesso) + "'"

            Rel.DataDefinition.FormulaFields.Item("CargoDireccao").Text = "'" + helper.Escola.TipoOrgaoGestao + "'"
            Rel.DataDefinition.FormulaFields.Item("CargoServicosAdministrativos").Text = "'" + helper.Escola.TipoChefeServicosAdministrativos + "'"
            Rel.DataDefinition.FormulaFields("TipoDocumento").Text = "'" + tipoDocumento + "'"
            Rel.DataDefinition.FormulaFields("NumDocumento").Text = "'" + numeroDocumento + "'"


            Rel.Subreports(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P059a'"

            Rel.Subreports(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" + UtilsProfissional.FazTexto(helper.Config_profissional.LicenciadoNosRelatorios) + "'"
            Rel.Subreports(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" + helper.Config_profissional.NomeEmpresaNosRelatorios + "'"

            ' This value is not wrapped in quotes, so the report evaluates the setting's string
            ' form as a formula expression rather than as text.
            Rel.Subreports(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = helper.Config_profissional.MostraLicencaNosRelatorios & ""

            ' The PDF is stored in _pdf before delivery, so the PDF property returns it whichever
            ' branch runs.
            _pdf = Rel.ExportToStream(DownloadContentType.Pdf.ToCrystalFormat).ToByteArray
            ' A download names the file Requerimento.pdf. Otherwise the bus message carries the
            ' session id, the bytes, the base name and the extension.
            If _send Then SendFile(_pdf, "Requerimento.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Requerimento", ".pdf", DownloadContentType.Pdf))

        End Using

        Cursor = Cursors.Default

    End Sub


    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))

        ' Field labels recorded in the log as the personal data this report exposes.
        Dim LCampos As List(Of String) = New List(Of String)({"Doc. Identificação",
                                                              "Data Nascimento",
                                                              "Freguesia",
                                                              "Concelho"})

        Dim LEntidadesAfetadas As List(Of RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)

        Dim LLogsRGPD As List(Of RGPD_Log) = New List(Of RGPD_Log)
        ' Joins the caption and the tooltip, so a caption "P059a" gives "P059a-Requerimento para
        ' anulação de contrato".
        Dim DescricaoRelatorio As String = NomeReduzidoRelatorio + "-" + NomeExtensoRelatorio

        Dim _entidade As RGPD_LOG_Entidade = RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)
        ' A single log entry covers every affected student and records the current user's entity
        ' and the caller's IP.
        LLogsRGPD.Add(RGPD_Helper.BuildLog(Me.GetCallerIP, DescricaoRelatorio, LEntidadesAfetadas, LCampos, _entidade))

        ' The list always holds the one entry added above, so the save always runs.
        If LLogsRGPD.Any Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(LLogsRGPD)
        End If

    End Sub

End Class
