' Produces the workplace-training contract report for professional-course students, as PDF or
' Word, either for a whole class or for one student's placements. Print opens an options dialog.
' Its callback stores the chosen flags in fields and calls ConfiguraImpressao, which either loops
' over every placement of the class or hands one enrolment to CheckEmpresasAluno. There a single
' placement prints at once, while several open a second dialog that calls back into
' VerificaImprimir2. Each contract is rendered by ImprimeMapa023, or by ImprimeMapa023a when the
' no-company option is set: in batch mode they return streams that the caller zips or merges,
' otherwise they send or publish the bytes themselves and pass ids to SaveRGPD for a GDPR access
' log.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarProfissionalDAL.DALIDENT
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.EnsinoBasico
Imports Relatorios.Profissional
Imports MembershipRolesProfiles.RGPD
Imports InovarServices

Public Class P023

    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' True sends the produced file to the user with SendFile; False publishes an ImprimeRelatorio
    ''' message on the bus with the same bytes instead.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Bytes of the last produced output (zip, merged PDF, single .doc or .pdf), overwritten on
    ''' each export and returned by the PDF property; Nothing until something has been exported.
    ''' </summary>
    Private _pdf As Byte()


    ''' <summary>
    ''' These service instances live as long as the button and are reused by every print.
    ''' </summary>
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private sCurso As New CursoService

    ''' <summary>
    ''' The option fields below are filled by VerificaImprimir from the dialog and read by
    ''' ConfiguraImpressao and both render functions, so they must be set before any rendering
    ''' starts; they keep their last values between prints.
    ''' </summary>
    Private ImprimirEmWord As Boolean = False
    Private TodosAlunos As Boolean = False
    ''' <summary>
    ''' True puts the host company as first party and the school as second; False swaps them.
    ''' ImprimeMapa023a does not read it.
    ''' </summary>
    Private _PrimeiroOutorEmpresa As Boolean = True
    Private _MostraDadosEE As Boolean = False
    ''' <summary>
    ''' Set in Print from the school year; while False, the Portaria formula keeps the text defined
    ''' in the report and _Portaria is not used.
    ''' </summary>
    Private _MostraPortaria As Boolean = False
    Private _Portaria As String = ""
    ''' <summary>
    ''' True routes every contract to ImprimeMapa023a and its P023a layout.
    ''' </summary>
    Private _SemEmpresa As Boolean = False

    Sub New(nomeMenu As String)
        NomeOriginalBotao = "P023"
        ' The caption comes from EscolaService using the menu name and the P023 code; the tooltip
        ' below doubles as the long report name.
        ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Contrato de formação em contexto de trabalho"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' The flag holds send only while the parameterless Print runs; any export that happens
        ' after it returns reads True again.
        _send = send
        Print()
        _send = True
    End Sub

#Region "IHaveDadosSensiveis"

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is put in the map as False, so callers get a complete
            ' dictionary with no data marked as needed.
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each _d As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                d(_d) = False
            Next
            Return d
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Only the professional teaching level is offered for this report.
            Return {NivelEnsino.Profissional}
        End Get
    End Property

    ''' <summary>
    ''' Relatorios_Profissional
    ''' </summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Relatorio_Profissional
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Short and long names are joined as "short-long" to identify the report in the GDPR
            ' log.
            Return ButtonText
        End Get
    End Property

#End Region

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()

        Dim wSessionHelper = SessionHelper.GetFromSession()
        ' Users flagged E_INOVAR get neither the dialog nor any output.
        If wSessionHelper.User.E_INOVAR Then Return

        ' Example: a school year with AnoLectivoInteiro 2016 gives False, so the dialog is
        ' populated without the ordinance option and the Portaria formula is never written; 2017
        ' or later gives True.
        _MostraPortaria = (wSessionHelper.AnoLectivoProfissional.AnoLectivoInteiro >= 2017)

        Dim jDados As New JEscolherDadosP023

        ' The class from the report context lets the dialog work on that class; the callback
        ' receives its six choices in the order of VerificaImprimir's parameters.
        jDados.PopulateForm(_MostraPortaria, wSessionHelper.Report.FK_Turma)
        jDados.PodeImprimir = New Action(Of Boolean, Boolean, Boolean, Boolean, String, Boolean)(AddressOf VerificaImprimir)
        jDados.ShowDialog()

    End Sub


    ''' <summary>
    ''' Verifica o que é pretendido imprimir
    ''' </summary>
    ''' <param name="Todos">Turma / Aluno</param>
    ''' <param name="ImpWord">Word / PDF</param>
    ''' <param name="PrimeiroOutorEmpresa" >Primeiro outorgante - Empresa / Escola</param>
    ''' <param name="MostraDadosEE" >Mostra dados Enc. Edu.</param>
    ''' <remarks></remarks>
    Private Sub VerificaImprimir(Todos As Boolean, ImpWord As Boolean, PrimeiroOutorEmpresa As Boolean, _
                                 MostraDadosEE As Boolean, Portaria As String, SemEmpresa As Boolean)

        ' All six options must be stored before ConfiguraImpressao runs, because it and the render
        ' functions read them only from these fields.
        TodosAlunos = Todos
        ImprimirEmWord = ImpWord
        _PrimeiroOutorEmpresa = PrimeiroOutorEmpresa
        _MostraDadosEE = MostraDadosEE
        _Portaria = Portaria
        _SemEmpresa = SemEmpresa

        ConfiguraImpressao()

    End Sub

    ''' <summary>
    ''' Configurar Impressão
    ''' </summary>
    Private Sub ConfiguraImpressao()

        Dim wSessionHelper = SessionHelper.GetFromSession()

        If TodosAlunos Then

            Dim lLista As New List(Of System.IO.Stream)

            ' Placements for the whole class, using the configured class/process numbering option;
            ' each student may carry several placements in _Estagio, and each one becomes a
            ' separate contract.
            Dim ldr As List(Of DTOAlunosFCT) = ServicoTurma.DaListaAlunosFCT(wSessionHelper.Report.FK_Turma, ApplicationHelper.GetFromApplication.Config_profissional.NumPautaTurmaProcesso)

            For Each x As DTOAlunosFCT In ldr
                For Each a As DTOAlunosFCTEstagio In x._Estagio

                    ' True makes ImprimeMapa023 return a stream instead of sending it, and
                    ' suppresses its own warnings and GDPR log, so this loop can bundle everything
                    ' and log once.
                    Dim edit As IO.Stream = ImprimeMapa023(a, True)

                    If edit IsNot Nothing Then
                        lLista.Add(edit)
                    End If

                Next
            Next

            ' Reached when the class has no placements or every render returned Nothing.
            If lLista.Count = 0 Then
                MyMsg.W("Não existem dados para imprimir.", "Impressões")
                Return
            End If

            'guardar os logs do RGPD
            Dim lFKAlunos = (From ldto In ldr Select ldto.FK_Aluno).Distinct.ToList
            ' The student ids come straight from the class list, including students whose
            ' placements produced no stream. Example: FK_Aluno values 5, 5, 8 give the list {5, 8}
            ' and a single log.
            If lFKAlunos.Count > 0 Then SaveRGPD(lFKAlunos)

            If ImprimirEmWord Then
                ' Word output becomes a zip with one .doc entry per stream; PDF output is merged
                ' into one document instead. Either way the result goes into _pdf before being
                ' sent or published.
                _pdf = Zip.CompressStreamsToByteArray(lLista, ".doc")
                If _send Then SendFile(_pdf, "Contrato_Formacao.zip", DownloadContentType.Doc) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Contrato_Formacao", ".zip", DownloadContentType.Doc))
            Else

                _pdf = Utils.JuntarVariosPDFsNumSo(Me, lLista, False)
                If _send Then SendFile(_pdf, "Contrato_Formacao.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Contrato_Formacao", ".pdf", DownloadContentType.PDF))
            End If

        Else

            ' Single-student mode works from the enrolment in the report context, which may have
            ' one or several placements.
            CheckEmpresasAluno(wSessionHelper.ReportProfissional.Reporting_FK_MatriculaAlunoFCT)

        End If

    End Sub

    ' ReSharper disable once CyclomaticComplexity
    ''' <summary>
    ''' Imprimir Mapa 23 para um único aluno, ou para uma aluno que tem mais que um contrato ou seja Turma/Aluno
    ''' </summary>
    ''' <param name="IDMatriculaFCT">ID do Aluno/Turma</param>
    ''' <remarks></remarks>
    Private Sub CheckEmpresasAluno(IDMatriculaFCT As Integer)

        ' Zero means no student was chosen or the student has no contract yet.
        If IDMatriculaFCT = 0 Then
            MyMsg.W("Não indicou o aluno que pretende imprimir ou ainda não existe contrato para o mesmo.", "Impressões")
            Exit Sub
        End If

        ' Fetches every placement of this one enrolment.
        Dim ldr As List(Of DTOAlunosFCTEstagio) = (New FCTService).GetEstagiosAlunosFCT({IDMatriculaFCT}.ToList)

        ' Select Case True runs only the first case whose condition holds, so exactly one of the
        ' three branches is taken.
        Select Case True
            Case ldr.Count = 0
                MyMsg.W("Não indicou o aluno que pretende imprimir ou ainda não existe contrato para o mesmo.", "Impressões")
                Exit Sub
            Case ldr.Count = 1
                ' False makes ImprimeMapa023 send or publish the file itself and write its own
                ' GDPR log; its return value is Nothing here and is discarded.
                ImprimeMapa023(ldr(0), False)
            Case ldr.Count > 1

                Dim jDados As New JEscolherDadosP023_Empresa
                ' With several placements the user picks which contracts to print; the chosen list
                ' arrives in VerificaImprimir2.
                jDados.PopulateForm(IDMatriculaFCT)
                jDados.PodeImprimir = New Action(Of List(Of DTOAlunosFCTEstagio))(AddressOf VerificaImprimir2)
                jDados.ShowDialog()

        End Select

    End Sub

    ''' <summary>
    ''' Verifica o que é pretendido imprimir
    ''' </summary>
    ''' <param name="ldto">Lista de contratos a imprimir</param>
    ''' <remarks></remarks>
    Private Sub VerificaImprimir2(ldto As List(Of DTOAlunosFCTEstagio))
        ' Mirrors the class batch in ConfiguraImpressao, but only for the placements the user
        ' selected, and with the option fields already stored by VerificaImprimir.
        Dim lLista As New List(Of System.IO.Stream)

        For Each x As DTOAlunosFCTEstagio In ldto

            Dim edit As IO.Stream = ImprimeMapa023(x, True)

            If edit IsNot Nothing Then
                lLista.Add(edit)
            End If
        Next

        ' Reached when the selection was empty or every render returned Nothing.
        If lLista.Count = 0 Then
            MyMsg.W("Não existem dados para Imprimir.", "Impressões")
            Return
        End If

        'guardar os logs do RGPD
        Dim lFKAlunosFCTEstagio = (New FCTService).GetIDAlunosFCTEstagio(
            (From estagio In ldto
             Select estagio._FKMatriculaAlunoFCT).Distinct.ToList)
        ' Here the logged ids come from GetIDAlunosFCTEstagio applied to the distinct enrolment
        ' ids, unlike the class batch, which passes student ids from the class list directly.
        ' Example: two selected contracts of enrolment 12 send {12} to the lookup.
        If lFKAlunosFCTEstagio.Count > 0 Then SaveRGPD(lFKAlunosFCTEstagio)

        If ImprimirEmWord Then
            ' Same packaging as the class batch: a zip of .doc files or one merged PDF, stored in
            ' _pdf and then sent or published according to _send.
            _pdf = Zip.CompressStreamsToByteArray(lLista, ".doc")
            If _send Then SendFile(_pdf, "Contrato_Formacao.zip", DownloadContentType.Doc) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Contrato_Formacao", ".zip", DownloadContentType.Doc))
        Else
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, lLista, False)
            If _send Then SendFile(_pdf, "Contrato_Formacao.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Contrato_Formacao", ".pdf", DownloadContentType.PDF))
        End If
    End Sub

    ''' <summary>
    ''' Recebe o ID da tabela MatriculaAlunoFCT
    ''' </summary>
    ''' <remarks>Se for passado o campo de Empresa = 0, considera-se uma Turma</remarks>
    Private Function ImprimeMapa023(dto As DTOAlunosFCTEstagio, GravarFicheiro As Boolean) As IO.Stream

        ' With _SemEmpresa the whole render is delegated, including the guards, sending and
        ' logging.
        If _SemEmpresa Then Return ImprimeMapa023a(dto, GravarFicheiro)

        '=======DADOS INICIAIS============
        Dim dt As New DataTable
        Dim wReturn As IO.Stream = Nothing

        ' Every return below resets the cursor to Default first.
        Cursor = Cursors.WaitCursor

        ' A missing placement or an enrolment id of 0 returns Nothing. The warning shows only for
        ' single prints, because batches report emptiness once at the end.
        If dto Is Nothing OrElse dto._FKMatriculaAlunoFCT = 0 Then
            Cursor = Cursors.Default
            If GravarFicheiro = False Then MyMsg.W("Não indicou o aluno que pretende imprimir ou ainda não existe contrato para o mesmo.", "Impressões")
            Return wReturn
        End If

        ' The contract's main rows come from the placement; an empty table ends the render the
        ' same way as the guard above.
        dt = ServicoImpressoes.ImprimirContratoFormacaoFCT(dto)

        If dt.Rows.Count = 0 Then
            Cursor = Cursors.Default
            If GravarFicheiro = False Then MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Return wReturn
        End If

        Dim vMorada As String = ""
        Dim vMoradaEmpresa As String = ""
        Dim vCargo As String = ""
        Dim Curso As String = ""

        ' The enrolment gives the student and the class, and the class gives the course name.
        Dim Obj As New MatriculaAlunoFCT(dto._FKMatriculaAlunoFCT)
        Dim OAluno As New IdentAluno(Obj.Fk_Aluno)
        Curso = sCurso.DaNomeCursoPelaTurma(Obj.Fk_Turma)
        ' Line breaks in the stored residence become spaces so the address fits in one formula
        ' string.
        vMorada = Replace(OAluno.Residencia, vbCrLf, " ")
        Dim TipoID As String = ""
        Dim NumID As String = ""
        If OAluno.Id_TipoDocIdentHasValue Then
            TipoID = ServicoUtil.DaTipoIdentificacao(OAluno.Id_TipoDocIdent, False)
        End If
        ' The document number is taken only when the field is not DBNull; otherwise it stays
        ' empty.
        If OAluno.OutroDocIdent IsNot DBNull.Value Then
            NumID = OAluno.OutroDocIdent
        End If

        If OAluno.Id_Codigo_PostalHasValue Then
            ' Postal-code data comes back as a "#"-separated string. The first three parts are
            ' appended, each only if non-empty. Example: residence "R" and data "A##C" give "R A
            ' C".
            Dim dadosCP = Split(ServicoUtil.DaDadosCodigoPostal(OAluno.Id_Codigo_Postal), "#")
            If dadosCP(0) <> "" Then vMorada = vMorada & " " & dadosCP(0)
            If dadosCP(1) <> "" Then vMorada = vMorada & " " & dadosCP(1)
            If dadosCP(2) <> "" Then vMorada = vMorada & " " & dadosCP(2)
        End If

        ' Host company data: the representative's role, the address, and the same postal-code
        ' expansion as the student's address.
        Dim Est As New Empresa(dto._FKEmpresa)
        vCargo = Est.CargoRepresentante
        vMoradaEmpresa = Est.Morada
        If Est.Fk_CodigoPostalHasValue Then
            Dim dadosCP = Split(ServicoUtil.DaDadosCodigoPostal(Est.Fk_CodigoPostal), "#")
            If dadosCP(0) <> "" Then vMoradaEmpresa = vMoradaEmpresa & " " & dadosCP(0)
            If dadosCP(1) <> "" Then vMoradaEmpresa = vMoradaEmpresa & " " & dadosCP(1)
            If dadosCP(2) <> "" Then vMoradaEmpresa = vMoradaEmpresa & " " & dadosCP(2)
        End If

        Dim Outorgante1 = ""
        Dim Outorgante2 = ""
        Dim wSessionHelper = SessionHelper.GetFromSession()
        Dim wApplicationHelper = ApplicationHelper.GetFromApplication()

        ' Both party texts are built from the same two blocks, a company block and a school block;
        ' the flag only decides which one comes first.
        If _PrimeiroOutorEmpresa Then
            Outorgante1 = "Primeiro Outorgante: Entidade de Acolhimento:  " & Est.DesignacaoSocial & ", sita em " & vMoradaEmpresa & ", representada por " & Est.RepresentanteEmpresa & ", " & vCargo & "."
            Outorgante2 = "Segundo Outorgante: Escola: " & wApplicationHelper.Escola_Profissional.NomeImpressao & ", sita em " & wApplicationHelper.Escola_Profissional.Morada & " " & wApplicationHelper.Escola_Profissional.CodigoPostal & ", representada por " & wApplicationHelper.Escola.NomeOrgaoGestao & ", " & wApplicationHelper.Escola.TipoOrgaoGestao & "."
        Else
            Outorgante1 = "Primeiro Outorgante: Escola: " & wApplicationHelper.Escola_Profissional.NomeImpressao & ", sita em " & wApplicationHelper.Escola_Profissional.Morada & " " & wApplicationHelper.Escola_Profissional.CodigoPostal & ", representada por " & wApplicationHelper.Escola.NomeOrgaoGestao & ", " & wApplicationHelper.Escola.TipoOrgaoGestao & "."
            Outorgante2 = "Segundo Outorgante: Entidade de Acolhimento:  " & Est.DesignacaoSocial & ", sita em " & vMoradaEmpresa & ", representada por " & Est.RepresentanteEmpresa & ", " & vCargo & "."
        End If

        ' The report is disposed when the Using block ends; in batch mode the stream from
        ' ExportToStream has already been kept in wReturn and is handed to the caller.
        Using wCr = New P023_Contrato_Formacao
            wCr.Database.Tables(0).SetDataSource(dt)

            ' Both subreports read the school's logo table.
            wCr.Subreports(0).Database.Tables(0).SetDataSource(wApplicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            wCr.Subreports(1).Database.Tables(0).SetDataSource(wApplicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable)

            ' String formulas are written as Crystal string literals wrapped in single quotes,
            ' with most values passed through FazTexto first.
            wCr.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(wApplicationHelper.Escola_Profissional.NomeImpressao) & "'"
            wCr.DataDefinition.FormulaFields("PrimeiroOutorgante").Text = "'" & UtilsProfissional.FazTexto(Outorgante1) & "'"
            wCr.DataDefinition.FormulaFields("SegundoOutorgante").Text = "'" & UtilsProfissional.FazTexto(Outorgante2) & "'"
            wCr.DataDefinition.FormulaFields("TipoID").Text = "'" & TipoID & "'"
            wCr.DataDefinition.FormulaFields("NumeroID").Text = "'" & NumID & "'"

            wCr.DataDefinition.FormulaFields("NomeAluno").Text = "'" & UtilsProfissional.FazTexto(OAluno.Nome) & "'"
            wCr.DataDefinition.FormulaFields("MoradaAluno").Text = "'" & UtilsProfissional.FazTexto(vMorada) & "'"
            wCr.DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(Curso) & "'"
            wCr.DataDefinition.FormulaFields("LocalAssinatura").Text = "'" & UtilsProfissional.FazTexto(wApplicationHelper.Escola_Profissional.EscolaConcelhoFreguesiaImprimir) & "'"

            ' A Boolean concatenated with an empty string gives "True" or "False" without quotes,
            ' so the formula evaluates as a boolean rather than as text.
            wCr.DataDefinition.FormulaFields("MostraDadosEE").Text = _MostraDadosEE & ""
            ' The ordinance formula is overwritten only for school years from 2017 on, as decided
            ' in Print.
            If _MostraPortaria Then
                wCr.DataDefinition.FormulaFields("Portaria").Text = "'" & UtilsProfissional.FazTexto(_Portaria) & "'"
            End If

            ' Subreport 1 carries the model code and the licensing text and flag from the
            ' professional configuration.
            wCr.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P023'"
            wCr.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(wApplicationHelper.Config_profissional.LicenciadoNosRelatorios) & "'"
            wCr.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(wApplicationHelper.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            wCr.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = wApplicationHelper.Config_profissional.MostraLicencaNosRelatorios & ""

            ' Batch mode returns the exported stream without sending or logging. Single mode
            ' exports to bytes in _pdf and either sends them to the user or publishes them on the
            ' bus, depending on _send.
            If GravarFicheiro Then
                If ImprimirEmWord Then
                    wReturn = wCr.ExportToStream(ExportFormatType.WordForWindows)
                Else
                    wReturn = wCr.ExportToStream(ExportFormatType.PortableDocFormat)
                End If
            Else
                If ImprimirEmWord Then
                    _pdf = wCr.ExportToStream(ExportFormatType.WordForWindows).ToByteArray
                    If _send Then SendFile(_pdf, "Contrato_Formacao.doc", DownloadContentType.Doc) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Contrato_Formacao", ".doc", DownloadContentType.Doc))
                Else
                    ' The PDF export format is obtained by converting the download content type to
                    ' its matching Crystal format.
                    _pdf = wCr.ExportToStream(DownloadContentType.PDF.ToCrystalFormat).ToByteArray
                    If _send Then SendFile(_pdf, "Contrato_Formacao.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Contrato_Formacao", ".pdf", DownloadContentType.PDF))
                End If
            End If

        End Using

        'guardar os logs do RGPD
        If GravarFicheiro = False Then
            ' Single prints log here for their one enrolment; batch callers log once for the whole
            ' set instead.
            Dim lFKAlunosFCTEstagio = (New FCTService).GetIDAlunosFCTEstagio({dto._FKMatriculaAlunoFCT}.ToList)
            If lFKAlunosFCTEstagio.Count > 0 Then SaveRGPD(lFKAlunosFCTEstagio)
        End If

        Cursor = Cursors.Default
        ' Nothing in single mode or after a guard; the export stream in batch mode.
        Return wReturn

    End Function

    ''' <summary>
    ''' Recebe o ID da tabela MatriculaAlunoFCT
    ''' </summary>
    ''' <remarks>Se for passado o campo de Empresa = 0, considera-se uma Turma</remarks>
    Private Function ImprimeMapa023a(dto As DTOAlunosFCTEstagio, GravarFicheiro As Boolean) As IO.Stream
        '=======DADOS INICIAIS============
        Dim dt As New DataTable
        ' Follows ImprimeMapa023 step by step, but renders P023a_Contrato_Formacao and sets only
        ' the PrimeiroOutorgante formula, always with the school text; _PrimeiroOutorEmpresa has
        ' no effect on this path.
        Dim wReturn As IO.Stream = Nothing

        Cursor = Cursors.WaitCursor
        ' Same guard as ImprimeMapa023: Nothing is returned, with a warning only for single
        ' prints.
        If dto Is Nothing OrElse dto._FKMatriculaAlunoFCT = 0 Then
            Cursor = Cursors.Default
            If GravarFicheiro = False Then MyMsg.W("Não indicou o aluno que pretende imprimir ou ainda não existe contrato para o mesmo.", "Impressões")
            Return wReturn
        End If

        dt = ServicoImpressoes.ImprimirContratoFormacaoFCT(dto)

        If dt.Rows.Count = 0 Then
            Cursor = Cursors.Default
            If GravarFicheiro = False Then MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Return wReturn
        End If


        Dim vMorada As String = ""
        Dim vMoradaEmpresa As String = ""
        Dim vCargo As String = ""
        Dim Curso As String = ""

        Dim Obj As New MatriculaAlunoFCT(dto._FKMatriculaAlunoFCT)
        Dim OAluno As New IdentAluno(Obj.Fk_Aluno)
        Curso = sCurso.DaNomeCursoPelaTurma(Obj.Fk_Turma)
        vMorada = Replace(OAluno.Residencia, vbCrLf, " ")
        Dim TipoID As String = ""
        Dim NumID As String = ""
        If OAluno.Id_TipoDocIdentHasValue Then
            TipoID = ServicoUtil.DaTipoIdentificacao(OAluno.Id_TipoDocIdent, False)
        End If
        If OAluno.OutroDocIdent IsNot DBNull.Value Then
            NumID = OAluno.OutroDocIdent
        End If

        ' Same "#"-split postal-code expansion as in ImprimeMapa023, reading the first three
        ' parts.
        If OAluno.Id_Codigo_PostalHasValue Then
            Dim dadosCP = Split(ServicoUtil.DaDadosCodigoPostal(OAluno.Id_Codigo_Postal), "#")
            If dadosCP(0) <> "" Then vMorada = vMorada & " " & dadosCP(0)
            If dadosCP(1) <> "" Then vMorada = vMorada & " " & dadosCP(1)
            If dadosCP(2) <> "" Then vMorada = vMorada & " " & dadosCP(2)
        End If

        Dim Est As New Empresa(dto._FKEmpresa)
        vCargo = Est.CargoRepresentante
        vMoradaEmpresa = Est.Morada
        If Est.Fk_CodigoPostalHasValue Then
            Dim dadosCP = Split(ServicoUtil.DaDadosCodigoPostal(Est.Fk_CodigoPostal), "#")
            If dadosCP(0) <> "" Then vMoradaEmpresa = vMoradaEmpresa & " " & dadosCP(0)
            If dadosCP(1) <> "" Then vMoradaEmpresa = vMoradaEmpresa & " " & dadosCP(1)
            If dadosCP(2) <> "" Then vMoradaEmpresa = vMoradaEmpresa & " " & dadosCP(2)
        End If

        Dim Outorgante1 = ""
        Dim wSessionHelper = SessionHelper.GetFromSession()
        Dim wApplicationHelper = ApplicationHelper.GetFromApplication()

        ' In this layout the first party is always the school, and no second-party formula is
        ' written.
        Outorgante1 = "Primeiro Outorgante: Escola: " & wApplicationHelper.Escola_Profissional.NomeImpressao & ", sita em " & wApplicationHelper.Escola_Profissional.Morada & " " & wApplicationHelper.Escola_Profissional.CodigoPostal & ", representada por " & wApplicationHelper.Escola.NomeOrgaoGestao & ", " & wApplicationHelper.Escola.TipoOrgaoGestao & "."

        Using wCr = New P023a_Contrato_Formacao
            wCr.Database.Tables(0).SetDataSource(dt)

            wCr.Subreports(0).Database.Tables(0).SetDataSource(wApplicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            wCr.Subreports(1).Database.Tables(0).SetDataSource(wApplicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable)

            wCr.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(wApplicationHelper.Escola_Profissional.NomeImpressao) & "'"
            wCr.DataDefinition.FormulaFields("PrimeiroOutorgante").Text = "'" & UtilsProfissional.FazTexto(Outorgante1) & "'"
            wCr.DataDefinition.FormulaFields("TipoID").Text = "'" & TipoID & "'"
            wCr.DataDefinition.FormulaFields("NumeroID").Text = "'" & NumID & "'"

            wCr.DataDefinition.FormulaFields("NomeAluno").Text = "'" & UtilsProfissional.FazTexto(OAluno.Nome) & "'"
            wCr.DataDefinition.FormulaFields("MoradaAluno").Text = "'" & UtilsProfissional.FazTexto(vMorada) & "'"
            wCr.DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(Curso) & "'"
            wCr.DataDefinition.FormulaFields("LocalAssinatura").Text = "'" & UtilsProfissional.FazTexto(wApplicationHelper.Escola_Profissional.EscolaConcelhoFreguesiaImprimir) & "'"

            wCr.DataDefinition.FormulaFields("MostraDadosEE").Text = _MostraDadosEE & ""
            If _MostraPortaria Then
                wCr.DataDefinition.FormulaFields("Portaria").Text = "'" & UtilsProfissional.FazTexto(_Portaria) & "'"
            End If

            wCr.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P023'"
            wCr.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(wApplicationHelper.Config_profissional.LicenciadoNosRelatorios) & "'"
            wCr.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(wApplicationHelper.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            wCr.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = wApplicationHelper.Config_profissional.MostraLicencaNosRelatorios & ""

            ' Same batch/single split as ImprimeMapa023: either the stream is returned, or the
            ' bytes are sent or published and then logged below.
            If GravarFicheiro Then
                If ImprimirEmWord Then
                    wReturn = wCr.ExportToStream(ExportFormatType.WordForWindows)
                Else
                    wReturn = wCr.ExportToStream(ExportFormatType.PortableDocFormat)
                End If
            Else
                If ImprimirEmWord Then
                    _pdf = wCr.ExportToStream(ExportFormatType.WordForWindows).ToByteArray
                    If _send Then SendFile(_pdf, "Contrato_Formacao.doc", DownloadContentType.Doc) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Contrato_Formacao", ".doc", DownloadContentType.Doc))
                Else
                    _pdf = wCr.ExportToStream(DownloadContentType.PDF.ToCrystalFormat).ToByteArray
                    If _send Then SendFile(_pdf, "Contrato_Formacao.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Contrato_Formacao", ".pdf", DownloadContentType.PDF))
                End If
            End If

        End Using

        'guardar os logs do RGPD
        If GravarFicheiro = False Then
            Dim lFKAlunosFCTEstagio = (New FCTService).GetIDAlunosFCTEstagio({dto._FKMatriculaAlunoFCT}.ToList)
            If lFKAlunosFCTEstagio.Count > 0 Then SaveRGPD(lFKAlunosFCTEstagio)
        End If

        Cursor = Cursors.Default
        Return wReturn

    End Function


#Region "RGPD"
    ''' <summary>
    ''' Guarda os LOGs no RGPD
    ''' </summary>
    ''' <param name="LFKAlunos">ID do Profissional</param>
    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))

        ' Fixed labels for the sensitive fields the contract exposes: address, postal code and
        ' identification number.
        Dim listaDadosSensiveis = New List(Of String) From {"Morada", "Código Postal", "Número Identificação"}

        'Determinar a entidade que será gravada no RGPD
        Dim lEntidades = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)


        'Determinar log de inserção
        Dim lLogs As New List(Of RGPD_Log)
        ' Maps the given ids to GDPR entities, then builds a single log holding the caller's IP,
        ' the report's "short-long" name, those entities, the sensitive labels and the current
        ' user's entity. The log is then saved through the parallel helper.
        lLogs.Add(RGPD_Helper.BuildLog(General.GetCallerIP(Me), String.Concat(NomeReduzidoRelatorio, "-", NomeExtensoRelatorio), lEntidades, listaDadosSensiveis, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        'Começar a gravar...
        If lLogs.Any Then InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(lLogs)
    End Sub
#End Region

End Class
