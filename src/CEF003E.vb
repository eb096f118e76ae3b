' Produces the CEF school certificate (Certificado Escolar) for the student selected in the
' session, as a PDF or as zipped Word documents. A click runs Print, which checks that a student
' is selected, stores the caller's identity, IP and view name for the data-protection log, and
' opens an options dialog whose callback is Imprime. Imprime validates the student's CEF
' enrolments. For each enrolment with a conclusion date it renders one certificate through the
' older Crystal template or the 2022 one, then downloads or publishes the bytes and writes a log
' entry. CanPrint gates each enrolment on the averages stored in the student's habilitation
' record.
Imports System.Collections.Generic
Imports Shared_Module.Controllers._Helpers
Imports System.Linq
Imports Gizmox.WebGUI.Forms
Imports InovarServices.EnsinoBasico
Imports InovarMais.CrystalReports
Imports InovarCrystalReports.Extensions
Imports InovarServices.CrystalReportsExtensions
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data
Imports System.IO
Imports InovarServices.Extensions
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.UI
Imports InovarServices.GLOBAL_
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports InovarServices.DALDTOs.Aluno
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarServices.DALDTOs
Imports MembershipRolesProfiles
Imports MembershipRolesProfiles.RGPD
Imports InovarServices.EnsinoBasico.Habilitacao.DTO
Imports InovarServices.EnsinoBasico.Habilitacao
Imports NivelEnsino = InovarServices.EnsinoBasico.NivelEnsino

Public Class CEF003E
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Decides whether Imprime downloads the file or publishes it on the bus. Print(send)
    ''' overwrites it, and nothing resets it, so a later click reuses the last value passed.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes of the last certificate built in the loop in Imprime. With several
    ''' enrolments it is overwritten each time, so PDF returns only the final one.
    ''' </summary>
    Private _pdf As Byte()
    Private _tipo As DownloadContentType
    ''' <summary>
    ''' These three fields are set in Print before the dialog opens and are read later by
    ''' SaveRGPDLog. Imprime therefore depends on Print having run first.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    Private _reportControl As EB222

    ''' <summary>
    ''' Exposes the merged or zipped bytes produced by the last call to Imprime. It is Nothing until
    ''' a certificate has been generated.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' The click action is wired to the parameterless Print, so a normal click keeps _send at its
    ''' initial True and downloads the file.
    ''' </summary>
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "CEF003E")
        ButtonToolTip = "Certificado Escolar"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Lets callers choose between download and bus publishing before running the normal print
    ''' flow.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Returns an empty array, so this report declares no teaching levels through the interface.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    ''' <summary>
    ''' Builds a map from every ReportDataNeeded value to False and then switches on only Aluno, so
    ''' callers learn that this report needs just a selected student.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dadosNecessarios As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each dataEnum As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dadosNecessarios(dataEnum) = False
            Next
            dadosNecessarios(ReportDataNeeded.Aluno) = True
            Return dadosNecessarios
        End Get
    End Property

    ''' <summary>
    ''' Entry point of the print flow. It validates the selection, captures the logging context, and
    ''' hands control to the options dialog.
    ''' </summary>
    Private Sub Print()

        Dim mySession = SessionHelper.GetFromSession()
        ' Zero means no student is selected in the session's report context, so the user is warned
        ' and nothing else runs.
        If mySession.Report.FK_Aluno = 0 Then
            MyMsg.W("Não selecionou o(a) aluno(a).")
            Exit Sub
        End If

        ' These values are captured now, while the UI request is available, so the log written
        ' after generation records who viewed which report from where.
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador
        _ip = InovarMais.Core.Web.UI.General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio

        ' The dialog calls Imprime with the chosen options, such as format, header, participation
        ' record and template.
        Dim form As New JOpcoesCEF003
        form.Opcoes = AddressOf Imprime
        form.ShowDialog()
    End Sub

    ''' <summary>
    ''' Runs three checks that abort with a warning: no CEF enrolments, no enrolment with a valid
    ''' conclusion date, and none whose outcome text is "certificado escolar". The outcome check
    ''' ignores case because the text is lower-cased first.
    ''' </summary>
    Private Sub Imprime(data As PrePrintDTO)
        Dim relatorio As New DTOReport With {.PrePrintConfis = data}
        Dim pkAluno As Integer = relatorio.MySession.Report.FK_Aluno
        Dim matriculasAluno = New MatriculasNovoLayoutService().DaListaPKMatriculasCEFEDataConclusaoDoAluno(pkAluno)

        If matriculasAluno.Count = 0 Then
            MyMsg.W("O(A) aluno(a) selecionado(a) não teve CEF.")
            Exit Sub
        End If

        ' Utils.EData is used as the date test, so enrolments whose DataConclusao is empty or
        ' unparseable are counted as having no conclusion date.
        If matriculasAluno.Where(Function(x) Utils.EData(x.DataConclusao)).Count = 0 Then
            MyMsg.W("O(A) aluno(a) selecionado(a) não tem data(s) de conclusão preenchidas.")
            Exit Sub
        End If

        If matriculasAluno.Where(Function(x) x.TransitaExtenso.ToLower = "certificado escolar").Count = 0 Then
            MyMsg.W("O(A) aluno(a) selecionado(a) não está com a situação Certificado Escolar.")
            Exit Sub
        End If

        Dim servicoUtil As New InovarServices.GLOBAL_.UtilService
        ' The loop covers every enrolment with a valid date, not only those passing the outcome
        ' check above, and produces one file per enrolment.
        For Each dadosMatricula In matriculasAluno.Where(Function(x) Utils.EData(x.DataConclusao))
            ' If any enrolment fails CanPrint, the whole method exits and later enrolments in the
            ' loop are not printed, even when earlier ones were already sent.
            If (Not CanPrint(dadosMatricula.PK_Matricula)) Then
                MyMsg.W("Não existem registos para imprimir.")
                Exit Sub
            End If

            Dim listaPDF As New List(Of Stream)
            Dim aluno As New IdentAluno(pkAluno)
            Dim docIdent As String = servicoUtil.DaTipoIdentificacao(aluno.Id_TipoDocIdent, False)
            Dim validadeBI As String = ""
            If aluno.ValidadeDocIdentHasValue Then
                validadeBI = " válido até " & aluno.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded()
            End If

            ' The option chooses the template. Imprime2022 builds the student data from the
            ' IdentAluno, while the older path receives the name and birth date as separate
            ' values.
            If (data.ModeloWordAPartir2022) Then
                listaPDF.Add(Imprime2022(dadosMatricula.PK_Matricula, aluno, docIdent, aluno.OutroDocIdent, dadosMatricula.DataConclusao, data.Formato, data.ComCabecalho, data.IncluirRegistoParticipacao, relatorio.MySession.AnoLectivo.Inteiro, validadeBI, dadosMatricula.PK_Turma))

            Else
                listaPDF.Add(Imprime(dadosMatricula.PK_Matricula, pkAluno, aluno.Nome, aluno.Nascimento, docIdent, aluno.OutroDocIdent, dadosMatricula.DataConclusao, data.Formato, data.ComCabecalho, data.IncluirRegistoParticipacao, relatorio.MySession.AnoLectivo.Inteiro, validadeBI, dadosMatricula.PK_Turma))

            End If
            ' Both renderers return Nothing for a format other than PDF or Word, and this drops
            ' that entry before merging or zipping.
            listaPDF.RemoveAll(Function(ficheiro As Stream) ficheiro Is Nothing)

            ' For PDF the streams are merged into one document. For Word they are zipped with a
            ' .doc extension. Any other format leaves _pdf with its previous value.
            If data.Formato = DownloadContentType.PDF Then
                _pdf = Utils.JuntarVariosPDFsNumSo(Me, listaPDF, False)
            ElseIf data.Formato = DownloadContentType.WORD Then
                _pdf = Zip.CompressStreamsToByteArray(listaPDF, ".doc")
            End If

            ' Publishing on the bus sends the session id with the bytes, so a handler elsewhere
            ' can deliver the file to the right session.
            If _send Then
                SendFile(_pdf, NomeReduzidoRelatorio & data.Extensao, data.Formato)
            Else
                Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeReduzidoRelatorio, data.Extensao, data.Formato))
            End If
            ' A log entry is saved for every enrolment printed, so a student with two certificates
            ' produces two entries.
            SaveRGPDLog({pkAluno})
        Next

    End Sub
    ''' <summary>
    ''' Returns True only when both the sociocultural and the scientific averages are at least 3 and
    ''' at least one of PAF, ECT, the technological average or the practical-component average is
    ''' below 3. For example, sc=4, s=3, PAF=2 gives True, while sc=2 gives False whatever the rest.
    ''' With no habilitation record every value stays 0, so sc fails and the result is False.
    ''' </summary>
    Private Function CanPrint(pkMatricula As Integer) As Boolean
        Dim servicoUtil = New InovarServices.EnsinoBasico.UtilService
        Dim NiveisEnsino As Dictionary(Of NivelEnsino, Boolean) = (New TurmaServiceNovoLayout).VerificaNivelPelaMatricula(pkMatricula)
        Dim mat As New Matricula(pkMatricula)
        Dim sc, s As Integer
        Dim componenteTecnolog, componentePratica As Double
        Dim mt, mcp As Integer

        ' Only the first matching level is used. The 3rd-cycle CEF record is looked up by student,
        ' and the type-4/CFC record by student and year in class.
        If NiveisEnsino(NivelEnsino.Cef_3ciclo) Then
            Dim hab = New Habilitacoes3CicloCEF(Habilitacoes3CicloCEF.Columns.Fk_Aluno, mat.Fk_Aluno)
            If Not hab.IsNew Then
                sc = Utils.CInteger(hab.MediaSociocultural)
                s = Utils.CInteger(hab.MediaCientifica)
                componenteTecnolog = hab.Paf
                componentePratica = hab.Ect
                mt = Utils.CInteger(hab.MediaTecnologica)
                ' The practical-component average is computed from ECT and PAF, both truncated to
                ' integers first.
                mcp = servicoUtil.DaMediaComponentePraticaCEF(Utils.CInteger(hab.Ect), Utils.CInteger(hab.Paf))
            End If
        ElseIf NiveisEnsino(NivelEnsino.Cef_4eCFC) Then
            Dim habbb As InovarServices.EnsinoBasico.Habilitacao.DTO.CEF_4eCFC = New InovarServices.EnsinoBasico.Habilitacao.CEF_4eCFC().GetHabilitationComCargaHoraria(mat.Fk_Aluno, mat.Fk_AnoNaTurma)
            If habbb IsNot Nothing Then
                sc = Utils.CInteger(habbb.MediaSociocultural)
                s = Utils.CInteger(habbb.MediaCientifica)
                componenteTecnolog = habbb.PAF
                componentePratica = habbb.ECT
                mt = Utils.CInteger(habbb.MediaTecnologica)
                mcp = servicoUtil.DaMediaComponentePraticaCEF(Utils.CInteger(habbb.ECT), Utils.CInteger(habbb.PAF))
            End If
        End If

        ' The four values are compared as Doubles, so PAF 2.5 counts as below 3 here even though
        ' it is truncated when mcp is computed.
        Return {componenteTecnolog, componentePratica, mt, mcp}.Any(Function(x) x < 3) AndAlso sc >= 3 AndAlso s >= 3

    End Function

    ''' <summary>
    ''' Renders the certificate with the older Crystal template for one enrolment and returns the
    ''' exported stream, or Nothing for an unsupported format. The local _pdf hides the class field
    ''' of the same name.
    ''' </summary>
    Private Function Imprime(pkMatricula As Integer, pkAluno As Integer, nomeAluno As String, dataNascimento As Date, tipodoc As String, doc As String, _
                             dataconclusao As String, tipo As DownloadContentType, _
                             comCabecalho As Boolean, incluirRegistoParticipacao As Boolean, anoLetivo As Integer, _
                             validadeBI As String, pkTurma As Integer) As Stream

        Dim _pdf As Stream = Nothing
        Dim app = ApplicationHelper.GetFromApplication()
        Dim aluno = (New InovarServices.EnsinoBasico.AlunoService).Get_DadosMoradaNaturalidade(pkAluno)

        Dim report = New DTOReport
        ' The participation record is always fetched here, restricted to the category ids in the
        ' list, whether or not the user asked for it.
        Dim dtRegistoParticipacao As DataTable = ImpressoesService.GetDTRegistoParticipacao(pkAluno, app.Config.TemProfissional, app.Escola_Profissional.Nome, app.Config_profissional.AnoCurricular123, True, {14, 15, 16, 17}.ToList)
        ' A requested but empty participation record is switched off, so the report does not show
        ' an empty section.
        If incluirRegistoParticipacao AndAlso dtRegistoParticipacao.Rows.Count = 0 Then
            incluirRegistoParticipacao = False
        End If

        Dim nome As String = (New CurriculosService).DaNomeCursoDaTurma(pkTurma)

        Using rpt As New CEF003E_CertificadoEscolar
            report.FillHeader(rpt.Subreports("Header"))
            rpt.SetFormula("Aluno", nomeAluno)
            rpt.SetFormula("Concelho", aluno.Naturalidade.Concelho)
            rpt.SetFormula("DataNascimento", dataNascimento.To_ddmmyyyy_ZeroPadded())
            rpt.SetFormula("Doc_Aluno", tipodoc)
            rpt.SetFormula("Num_Doc_Aluno", doc)
            rpt.SetFormula("ValidadeDoc", validadeBI)
            rpt.SetFormula("Curso", nome)

            ' The service returns formula name and value pairs, such as grades and component
            ' labels. Each value has "Cientifica" rewritten with its accent before it is set.
            For Each f In New ImpressaoCEFService().ImprimeMapaCEF003E(pkMatricula)
                rpt.SetFormula(f.Key, f.Value.Replace("Cientifica", "Científica"))
            Next

            rpt.SetFormula("Escola", report.MyApp.Escola.NomeImpressao)
            rpt.SetFormula("CargoDireccao", report.MyApp.Escola.TipoOrgaoGestao)
            rpt.SetFormula("DataImpresso", Utils.ConstroiDataExtenso(Now, False))
            ' CDate parses the conclusion date string with the current culture's rules before
            ' reformatting it as dd-mm-yyyy.
            rpt.SetFormula("DataConclusao", CDate(dataconclusao).To_ddmmyyyy_ZeroPadded())
            rpt.SetFormula("Estrangeiro", aluno.Naturalidade.Estrangeiro)
            rpt.SetFormula("Naturalidade", aluno.Naturalidade.NaturalidadePais)

            rpt.SetFormula("ComCabecalho", comCabecalho)
            rpt.SetFormula("IncluirRegistoParticipacao", incluirRegistoParticipacao)
            ' The participation table is bound by subreport position, so reordering the subreports
            ' in the template would change which one receives it.
            rpt.Subreports(2).Database.Tables(0).SetDataSource(dtRegistoParticipacao)
            report.FillFooterCEF(rpt.Subreports("Footer"), NomeReduzidoRelatorio)

            ' The format decides the Crystal export type. The stream is taken before Close and
            ' returned after the Using block disposes the report.
            If tipo = DownloadContentType.PDF Then
                _pdf = rpt.ExportToStream(ExportFormatType.PortableDocFormat)
            ElseIf tipo = DownloadContentType.WORD Then
                _pdf = rpt.ExportToStream(ExportFormatType.WordForWindows)
            End If
            rpt.Close()
        End Using
        Return _pdf
    End Function

    ''' <summary>
    ''' Renders the certificate with the 2022 template. It gathers registry data (book, sheet,
    ''' certificate codes, QR link) and grades from the habilitation record for the enrolment's
    ''' level, then fills the data tables and formulas, and exports.
    ''' </summary>
    Private Function Imprime2022(pkMatricula As Integer, aluno As IdentAluno, tipodoc As String, doc As String, _
                             dataconclusao As String, tipo As DownloadContentType, _
                             comCabecalho As Boolean, incluirRegistoParticipacao As Boolean, anoLetivo As Integer, _
                             validadeBI As String, pkTurma As Integer) As Stream

        Dim _pdf As Stream = Nothing
        Dim app = ApplicationHelper.GetFromApplication()
        Dim moradaNaturalidade = (New InovarServices.EnsinoBasico.AlunoService).Get_DadosMoradaNaturalidade(aluno.Pk_IdentAluno)

        Dim report = New DTOReport
        Dim dtRegistoParticipacao As DataTable = Nothing
        ' Unlike the older template, the participation record is fetched only on request and
        ' includes category 27. Otherwise it stays Nothing, and the formula at the end hides the
        ' section.
        If incluirRegistoParticipacao Then
            dtRegistoParticipacao = ImpressoesService.GetDTRegistoParticipacao(aluno.Pk_IdentAluno, app.Config.TemProfissional, app.Escola_Profissional.Nome, app.Config_profissional.AnoCurricular123, True, {14, 15, 16, 17, 27}.ToList)
        End If

        Dim matriculaAluno As MatriculaService.MatriculaAlunoCurso = (New MatriculaService).GetAlunoCurso(pkMatricula)

        Dim NiveisEnsino As Dictionary(Of NivelEnsino, Boolean) = (New TurmaServiceNovoLayout).VerificaNivelPelaMatricula(pkMatricula)
        Dim servicoUtil = New InovarServices.EnsinoBasico.UtilService
        Dim mat As New Matricula(pkMatricula)
        Dim tipoCurso As String = servicoUtil.GetTipoTermoCEF(mat.Fk_Nivel)
        ' GetTipoTermoCEF returns a string, and a value of "4" turns on the type-4 layout through
        ' the IsCEFTipo4 formula.
        Dim cursoIsTipo4 As Boolean = (tipoCurso = "4")
        Dim folhas = ""
        Dim livro = ""
        Dim codigoDocumentoCertificado = ""
        Dim numeroDocumentoCertificado = ""
        Dim passeJovemCertificado = ""
        Dim areasExperienciasDesenvolvidasPIT = ""
        Dim certificadoDiplomaDL54 As Boolean = False
        Dim linkCertificado = ""
        Dim componenteTecnolog, componentePratica As String
        Dim sc, s As Integer
        Dim mt, mcp As Integer
        Dim niveltransitar As NivelEnsino

        Dim cursoTurma = (New CurriculosService).DaCursoDaTurma(pkTurma)

        Dim dtCEF As New DataTable
        If NiveisEnsino(NivelEnsino.Cef_3ciclo) Then
            ' The grade table comes from the service and then has discipline 502 filtered out.
            dtCEF = (New ImpressaoCEFService).ImprimeMapaCEF003E_2022(pkMatricula, anoLetivo, cursoTurma.PK_Curso).SelectToDT("Pk_Disciplina <> 502")
            ' The level used to fetch learning and citizenship data is TerceiroCurso when the
            ' enrolment also has that level, and TerceiroCicloCEF otherwise.
            niveltransitar = If(NiveisEnsino(NivelEnsino.TerceiroCurso), NivelEnsino.TerceiroCurso, NivelEnsino.TerceiroCicloCEF)
            Dim hab = New Habilitacoes3CicloCEF(Habilitacoes3CicloCEF.Columns.Fk_Aluno, matriculaAluno.fkAluno)
            If Not hab.IsNew Then
                folhas = hab.Folha
                livro = hab.Livro
                codigoDocumentoCertificado = hab.CodigoDocumentoCertificado
                numeroDocumentoCertificado = hab.NumeroDocumentoCertificado
                passeJovemCertificado = hab.PasseJovemCertificado
                areasExperienciasDesenvolvidasPIT = hab.AreaExperienciasDesenvolvidasPIT
                certificadoDiplomaDL54 = hab.CertificadoDiplomaDL54
                linkCertificado = hab.LinkCertificado

                componenteTecnolog = hab.Paf.ToString
                componentePratica = hab.Ect.ToString

                sc = Utils.CInteger(hab.MediaSociocultural)
                s = Utils.CInteger(hab.MediaCientifica)
                mt = Utils.CInteger(hab.MediaTecnologica)
                mcp = servicoUtil.DaMediaComponentePraticaCEF(Utils.CInteger(hab.Ect), Utils.CInteger(hab.Paf))
            End If

        ElseIf NiveisEnsino(NivelEnsino.Cef_4eCFC) Then
            ' For type-4/CFC courses the grade table is built here from the habilitation
            ' disciplines instead of coming from the service.
            niveltransitar = NivelEnsino.Cef_4eCFC
            Dim hab As InovarServices.EnsinoBasico.Habilitacao.DTO.CEF_4eCFC = New InovarServices.EnsinoBasico.Habilitacao.CEF_4eCFC().GetHabilitationComCargaHoraria(aluno.Pk_IdentAluno, mat.Fk_AnoNaTurma)
            If hab IsNot Nothing Then
                folhas = hab.Folha
                livro = hab.Livro
                codigoDocumentoCertificado = hab.CodigoDocumentoCertificado
                numeroDocumentoCertificado = hab.NumeroDocumentoCertificado
                passeJovemCertificado = hab.PasseJovemCertificado
                areasExperienciasDesenvolvidasPIT = hab.AreasExperienciasDesenvolvidasPIT
                certificadoDiplomaDL54 = hab.CertificadoDiplomaDL54
                linkCertificado = hab.LinkCertificado

                componenteTecnolog = hab.PAF.ToString
                componentePratica = hab.ECT.ToString

                sc = Utils.CInteger(hab.MediaSociocultural)
                s = Utils.CInteger(hab.MediaCientifica)
                mt = Utils.CInteger(hab.MediaTecnologica)
                mcp = servicoUtil.DaMediaComponentePraticaCEF(Utils.CInteger(hab.ECT), Utils.CInteger(hab.PAF))

                ' The columns match those of the 3rd-cycle table, so the same subreport can bind
                ' either one.
                dtCEF = New DataTable
                dtCEF.Columns.Add("Pk_Disciplina", GetType(Integer))
                dtCEF.Columns.Add("Componente", GetType(String))
                dtCEF.Columns.Add("Disciplina", GetType(String))
                dtCEF.Columns.Add("Modulo", GetType(String))
                dtCEF.Columns.Add("CampoExtra1", GetType(String))
                dtCEF.Columns.Add("Classificacao", GetType(String))
                dtCEF.Columns.Add("Ordem", GetType(Integer))
                dtCEF.AcceptChanges()

                'VOCACIONAL
                Dim turmaService As New TurmaServiceNovoLayout
                Dim servicoCursos As New Vocacional.CursoService
                Dim scheckService As New InovarServices.EnsinoBasico.UtilService
                Dim mVService As New Vocacional.MatriculaService
                Dim matriculaTurma = New Matricula(pkMatricula)
                Dim fkTurma As Integer = matriculaTurma.Fk_Turma
                Dim disciplinasDaTurma = turmaService.DaListaDeDisciplinasNaTurma(fkTurma, True, True)
                Dim group = disciplinasDaTurma.GroupBy(Function(x) x.Pk_Disciplina)
                Dim dic = group.ToDictionary(Function(x) x.Key, Function(v) v.First)
                ' Discipline 502 is skipped as in the 3rd-cycle path, and disciplines in the
                ' technological and practical categories are left out of the table.
                For Each nota In hab.Disciplinas.Where(Function(x) x.FK_Disciplina <> 502)
                    If nota.Categoria <> "Tecnológica" AndAlso nota.Categoria <> "Prática" Then
                        ' Pk_Disciplina is 0 and Disciplina is empty. The discipline name goes in
                        ' Modulo, and CampoExtra1 holds the hours, shown as "--" when the load is
                        ' 0.
                        dtCEF.Rows.Add(0, nota.Categoria, "", nota.Disciplina, If(nota.CargaHoraria = 0, "--", nota.CargaHoraria.ToString()), nota.Nota, nota.Ordem)
                    End If
                Next
            End If
        End If

        ' The final classification comes only from the sociocultural and scientific averages. If
        ' no habilitation record was found, both are 0.
        Dim mediaClassificacaoFinal As Integer = servicoUtil.DaClassificacaoFinalCursoCEF(sc, s)
        ' A final grade below 3 is printed as "0". For example, a result of 2 shows "0", and 4
        ' shows "4".
        Dim mediaFinal As String = (If(mediaClassificacaoFinal < 3, 0, mediaClassificacaoFinal)).ToString


        ' The funding check is skipped when the enrolment has no class (pkTurma 0).
        Dim isPOPH = pkTurma <> 0 AndAlso (New TurmaServiceNovoLayout).CheckTurmaFinanciadaPOPH(pkTurma)
        Dim DLT54CC As Boolean = CertificadosDiplomasReportsHelper.TemDL54(aluno.Pk_IdentAluno, anoLetivo, certificadoDiplomaDL54)

        Using rpt As New CEF003_Certificado_2022

            ' The application logo table is copied before the POPH column is added, so the shared
            ' table is not changed.
            Dim ImagensComPOPH As DataTable = app.Logo.Copy
            ImagensComPOPH.Columns.Add("POPH", GetType(Byte()))
            ImagensComPOPH.AcceptChanges()

            If isPOPH Then
                ' Only the first row gets the funding logo, and only for funded classes. Otherwise
                ' the column stays null.
                ImagensComPOPH.Rows(0).Item("POPH") = (New ImagensService).DaLogotipoFundoSocialRelatoriosByte(1)
            End If

            ' The logos are resized to fit the template before binding. Tables and subreports are
            ' then bound by index, so the template's order must match these positions.
            Dim NewImagensCrystal As DataTable = RedimensionaLogosCrystal(rpt, ImagensComPOPH, 1.45, 4.6, 0, 0)
            rpt.Database.Tables(0).SetDataSource(NewImagensCrystal)
            rpt.Subreports(3).Database.Tables(0).SetDataSource(dtCEF)
            rpt.Subreports(3).SetFormula("IsCertificadoEscolar", True)

            'QRCODE
            Dim dtQRCode As DataTable = ImpressoesService.GetDTQRCode(linkCertificado)
            rpt.Database.Tables(1).SetDataSource(dtQRCode)

            Dim dtAprendizagens = ImpressoesService.GetDTAprendizagem(aluno.Pk_IdentAluno, CInt(niveltransitar), app.Config.TemProfissional, app.Escola_Profissional.Nome, app.Config_profissional.AnoCurricular123)
            rpt.Subreports(0).Database.Tables(0).SetDataSource(dtAprendizagens)
            ' Crystal formula text is set as a quoted string, so a Boolean becomes 'True' or
            ' 'False'. The template hides the learning section when no rows came back.
            rpt.DataDefinition.FormulaFields("MostraAprendizagem").Text = "'" & (dtAprendizagens IsNot Nothing AndAlso dtAprendizagens.Rows.Count > 0) & "'"

            rpt.Subreports(1).SetFormula(Of String)("AreasExperienciasDesenvolvidasPIT", areasExperienciasDesenvolvidasPIT)
            rpt.Subreports(1).SetFormula("DL54", DLT54CC)

            Dim dtCidadania = ImpressoesService.GetDTCidadania(aluno.Pk_IdentAluno, CInt(niveltransitar), app.Config.TemProfissional, app.Escola_Profissional.Nome, app.Config_profissional.AnoCurricular123)
            rpt.Subreports(2).Database.Tables(0).SetDataSource(dtCidadania)
            rpt.DataDefinition.FormulaFields("MostraCidadania").Text = "'" & (dtCidadania IsNot Nothing AndAlso dtCidadania.Rows.Count > 0) & "'"

            rpt.Subreports(4).Database.Tables(0).SetDataSource(dtRegistoParticipacao)

            rpt.SetFormula(Of String)("Curso", cursoTurma.Nome.Replace("Curso ", ""))
            rpt.SetFormula(Of String)("ClassificacaoFinal", mediaFinal)
            ' The date string is assumed to be in dd-mm-yyyy form, and dashes become slashes, so
            ' "05-07-2023" prints as "05/07/2023".
            rpt.SetFormula(Of String)("DataConclusaoCurso", dataconclusao.Replace("-", "/"))
            rpt.SetFormula(Of String)("DataEmissao", Date.Now.Date.To_ddmmyyyy_ZeroPadded.Replace("-", "/"))
            rpt.SetFormula(Of String)("DataNascimento", aluno.Nascimento.To_ddmmyyyy_ZeroPadded.Replace("-", "/"))
            rpt.SetFormula(Of String)("Escola", app.Escola.NomeImpressao)
            rpt.SetFormula(Of String)("EstabelecimentoEnsinoCurso", app.Escola.NomeImpressao)
            rpt.SetFormula(Of String)("Fls", folhas)
            rpt.SetFormula(Of String)("LocalEmissao", app.Escola.LocalidadeImpressao)
            rpt.SetFormula(Of String)("NomeTitular", aluno.Nome)
            rpt.SetFormula(Of String)("NumeroDocumentoIdentificacao", aluno.OutroDocIdent)
            rpt.SetFormula(Of String)("NumeroLivroTermo", livro)
            rpt.SetFormula(Of String)("OrgaoCompetente", app.Escola.TipoOrgaoGestao)
            rpt.SetFormula(Of String)("TipoDocumentoIdentificacao", tipodoc)
            ' The section is shown only when the table was fetched and has rows. It is False when
            ' the option was not chosen, because the table is Nothing.
            rpt.DataDefinition.FormulaFields("IncluirRegistoParticipacao").Text = "'" & (dtRegistoParticipacao IsNot Nothing AndAlso dtRegistoParticipacao.Rows.Count > 0) & "'"

            rpt.SetFormula(Of String)("CodigoDocumento", codigoDocumentoCertificado)
            rpt.SetFormula(Of String)("NumeroCertificado", numeroDocumentoCertificado)
            rpt.SetFormula(Of String)("PasseJovem", passeJovemCertificado)

            ' The PIT experience section is shown only when the text is not empty or whitespace.
            rpt.DataDefinition.FormulaFields("MostraAreasExperienciasDesenvolvidasPIT").Text = "'" & (Not String.IsNullOrWhiteSpace(areasExperienciasDesenvolvidasPIT)) & "'"
            rpt.SetFormula("DL54", DLT54CC)
            rpt.SetFormula("IsCEFTipo4", cursoIsTipo4)
            rpt.SetFormula("IsCertificadoEscolar", True)
            rpt.SetFormula(Of String)("TipoCurso", tipoCurso)
            ' The fallback text is passed for the case where the course has no training area on
            ' record.
            rpt.SetFormula(Of String)("CodigoAreaEducacaoFormacao", ImpressaoCEFService.GetAreaFormacao(cursoTurma.PK_Curso, "(identificação do código e área de educação e formação)"))
            rpt.SetFormula(Of String)("CompetenciasProfissionais", cursoTurma.Nome.Replace("Curso ", ""))
            ' Tells the template whether the output is PDF, so it can lay out differently for the
            ' Word export.
            rpt.DataDefinition.FormulaFields("IsPDF").Text = "'" & (tipo = DownloadContentType.PDF) & "'"


            ' All fonts are enlarged by 0.5 after the formulas are set, just before export.
            IncreaseAllFontsSize(rpt, 0.5)

            If (tipo = DownloadContentType.PDF) Then
                _pdf = rpt.ExportToStream(ExportFormatType.PortableDocFormat)

            ElseIf (tipo = DownloadContentType.WORD) Then
                _pdf = rpt.ExportToStream(ExportFormatType.WordForWindows)
            End If
            rpt.Close()
        End Using

        Return _pdf
    End Function


#Region "Log RGPD"
    ''' <summary>
    ''' Writes one data-protection entry recording that birth date and identity document were
    ''' viewed. It uses the IP, view name and user entity captured in Print.
    ''' </summary>
    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        ' Nothing is logged when the id list is empty.
        If idsAlunos.HasItems Then
            Dim dadosVisualizados As List(Of String) = {"Data de nascimento", "Doc. Ident"}.ToList
            ' Duplicate student ids are removed before the ids are turned into logged entities.
            Dim log = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList), dadosVisualizados, _entUtilizador)
            RGPD_Helper.SaveRGPDLog(log)
        End If
    End Sub
#End Region

End Class
