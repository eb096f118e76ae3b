' Builds third-cycle certificate pages with Crystal Reports for one or more students, then
' publishes them as a single output. Print works from the students selected in the session: it
' checks that they have concluded the cycle and opens PrePrint, which calls back into Imprime.
' PrintAsync and PrintCEFAsync take the students directly. Every path hands Generate or
' GenerateCEF and then PublishReport to ASyncTask.Run. The generators store each enrolment in
' _dataMatricula and call Generate2022 to add a page. PublishReport keeps the result in _pdf and
' writes an RGPD log for every student whose page was built, so the order of these steps matters.
Imports i9.Services.Reports
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Reporting.ButtonReports
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Habilitacao.CEF
Imports InovarServices.EnsinoBasico.Habilitacao.DTO
Imports InovarServices.EnsinoBasico.ImpressoesService
Imports i9.Services

Public Class EB222
    Inherits ButtonReport
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Passed to Publish in PublishReport; Print(send) overwrites it before printing, and otherwise
    ''' it keeps its default of True.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    ''' <summary>
    ''' Collects the student key of every page Generate2022 finishes, repeats included;
    ''' PublishReport hands it to SaveRGPDLog.
    ''' </summary>
    Private _idsAlunos As New List(Of Integer)
    ''' <summary>
    ''' The enrolment that the next Generate2022 call prints; Generate and GenerateCEF must set it
    ''' before each call.
    ''' </summary>
    Private _dataMatricula As DTOMatricula3Ciclo
    ''' <summary>
    ''' Filled by Print during its completion check so that Generate can reuse it instead of
    ''' querying the enrolments again.
    ''' </summary>
    Private _dataMatriculasVerificadas As Dictionary(Of Integer, DTOMatricula3Ciclo)

    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB222")
        ButtonToolTip = "Certificado (3º Ciclo)"
        Me.SetActionToPrintClick(AddressOf Me.Print)
        Me._idsAlunos = New List(Of Integer)
    End Sub

#Region "Interface IAmReportButton"

    ''' <summary>
    ''' Holds Nothing until PublishReport has run.
    ''' </summary>
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Passes the button text through the same helper the constructor used, so the short
            ' name also prefixes each page name in Generate2022 and appears in the RGPD log text.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the send flag for PublishReport, then runs the interactive flow.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Returns an empty array, so this button is tied to no teaching level.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Starts with every ReportDataNeeded value set to False so that callers find a key for
            ' every value; only Aluno is then switched on.
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)


            For Each e As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                data(e) = False
            Next

            data(ReportDataNeeded.Aluno) = True

            Return data
        End Get
    End Property

#End Region

    Private Sub Print()

        Dim session = SessionHelper.GetFromSession()

        ' Stops only when no student key and no enrolments are selected at all.
        If (session.Report.FK_Aluno = 0 AndAlso session.Report.Matriculas.Count = 0) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)

            Exit Sub

        End If

        ' For example, Matriculas values {101, 102} with FK_Aluno 103 give {101, 102, 103}; a zero
        ' FK_Aluno or one already in the list is not added.
        Dim allPks = session.Report.Matriculas.Values.ToList()
        If Not allPks.Contains(session.Report.FK_Aluno) AndAlso session.Report.FK_Aluno > 0 Then
            allPks.Add(session.Report.FK_Aluno)
        End If

        Dim service = New GLOBAL_.AlunoService()
        ' The fetched enrolments are kept in the field so that Generate can skip a second lookup
        ' for the same students.
        _dataMatriculasVerificadas = service.GetMatriculas3Ciclo(allPks)
        Dim todosConcluiram = service.TodosConcluiram3Ciclo(allPks, _dataMatriculasVerificadas)

        ' A single student who has not concluded blocks the whole batch.
        If Not todosConcluiram Then
            MyMsg.W("O(A) aluno(a) selecionado(a) ainda não completou o ciclo.")
            Exit Sub
        End If

        ' PrePrint calls Imprime with the user's chosen options; the tuple offers PDF_DOC output.
        PrePrint.Open(AddressOf Imprime, Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {True}))
    End Sub


    Private Sub Imprime(data As PrePrintDTO)
        Dim r As New DTOReport With {.PrePrintConfis = data}


        Dim async As New ASyncTask
        ' Rebuilds the same student list that Print checked, because PrePrint only passes back the
        ' print options.
        Dim idsAlunos = r.MySession.Report.Matriculas.Values.ToList()
        If r.MySession.Report.FK_Aluno <> 0 AndAlso Not idsAlunos.Contains(r.MySession.Report.FK_Aluno) Then
            idsAlunos.Add(r.MySession.Report.FK_Aluno)
        End If


        ' PublishReport depends on the pages and _idsAlunos that Generate builds.
        async.Run(Sub() Generate(idsAlunos, r), Sub() PublishReport(r.PrePrintConfis))
    End Sub

    Public Sub PrintAsync(idsAlunos As List(Of Integer), prePrint As PrePrintDTO)
        ' Unlike Print, this entry does no completion check; Generate simply skips any student
        ' without a third-cycle enrolment.
        ShowWarningMessage()

        Dim r As New DTOReport With {.PrePrintConfis = prePrint}
        Dim async As New ASyncTask()
        async.Run(Sub() Generate(idsAlunos, r), Sub() PublishReport(prePrint))
    End Sub

    Private Sub Generate(idsAlunos As List(Of Integer), data As DTOReport)
        ' Reuses the enrolments cached by Print only when they cover every requested id; otherwise
        ' it queries again, for example when PrintAsync is called with new ids.
        Dim dates = If(_dataMatriculasVerificadas IsNot Nothing AndAlso idsAlunos.All(Function(id) _dataMatriculasVerificadas.ContainsKey(id)),
                       _dataMatriculasVerificadas,
                       New GLOBAL_.AlunoService().GetMatriculas3Ciclo(idsAlunos))

        For Each idAluno In idsAlunos
            ' Students with no enrolment in the dictionary produce no page.
            If dates.ContainsKey(idAluno) Then
                _dataMatricula = dates.Item(idAluno)
                Generate2022(data, idAluno, False)
            End If
        Next
    End Sub

    Public Sub PrintCEFAsync(idAluno As Integer, prePrint As PrePrintDTO)
        ShowWarningMessage()

        Dim r As New DTOReport With {.PrePrintConfis = prePrint}
        Dim async As New ASyncTask()
        async.Run(Sub() GenerateCEF(idAluno, r), Sub() PublishReport(prePrint))
    End Sub

    Private Sub GenerateCEF(idAluno As Integer, data As DTOReport)
        ' One student can have several CEF enrolments, and each of them becomes its own page.
        Dim datas = (New MatriculasNovoLayoutService).DaListaPKMatriculasCEFEDataConclusaoDoAluno(idAluno)

        ' A Nothing or empty list produces no pages, so PublishReport then publishes nothing new
        ' and logs nobody.
        If (datas Is Nothing OrElse Not datas.Any) Then Exit Sub

        For Each dataCef In datas
            Dim _mat = New InovarDal.DALENSINOBASICO.Matricula(dataCef.PK_Matricula)
            ' Conclui is True only when the conclusion date is not blank; school and enrolment
            ' state come from the Matricula record.
            _dataMatricula = New DTOMatricula3Ciclo With {
                    .Conclui = Not String.IsNullOrWhiteSpace(dataCef.DataConclusao),
                    .IdAluno = idAluno,
                    .IdMatricula = dataCef.PK_Matricula,
                    .IdEscola = _mat.Fk_EscolaRegular,
                    .IdSituacaoDaMatricula = _mat.Fk_SituacaoDaMatricula
                }
            Generate2022(data, idAluno, True)
        Next
    End Sub

    Private Sub Generate2022(data As DTOReport, pkAluno As Int32, isCEF As Boolean)

        ' Cria Instância do aluno para obter os dados
        Dim myAluno As IdentAluno = New IdentAluno(pkAluno)

        Dim subApp As ApplicationHelper = data.MyApp
        Dim subSession As SessionHelper = data.MySession

        Dim service As New ImpressoesService
        ' Loads the grades table and year data for the enrolment held in _dataMatricula, which
        ' must already be set.
        Dim ppdata As EB222Dto = service.ImprimirMapa095_2022(_dataMatricula.IdMatricula, _dataMatricula.IdEscola, isCEF)

        Dim dt = ppdata.DT
        ' The row whose discipline key is 12 is not printed in the grades grid; its CIF, CE and
        ' CFD values feed the EMR formulas instead, and "--" stands in for a missing value.
        Dim _DR = dt.Select($"{Disciplina.Columns.Pk_Disciplina} = 12")

        Dim cifEMR As String = "--"
        Dim cpEMR As String = "--"
        Dim cfdEMR As String = "--"

        Dim mostraEMR = _DR.Length > 0

        If mostraEMR Then
            cifEMR = _DR.First.Try(Of String)("CIF", "--")
            cpEMR = _DR.First.Try(Of String)("CE", "--")
            cfdEMR = _DR.First.Try(Of String)("CFD", "--")
            ' The row is removed so that it does not appear twice once dt becomes the grades
            ' subreport source.
            dt.Rows.Remove(_DR.First)
        End If

        ' If no other grade rows remain, no page is built and the student is not added to
        ' _idsAlunos.
        If dt.Rows.Count = 0 Then Exit Sub

        Dim u As New GLOBAL_.UtilService

        Dim m As New InovarServices.EnsinoBasico.AlunoService
        Dim DadosMorada As String = m.Get_DadosMoradaNaturalidade(pkAluno)
        Dim NumDocIdent As String = myAluno.OutroDocIdent
        Dim TipoDocIdent As String = New GLOBAL_.UtilService().DaTipoIdentificacao(myAluno.Id_TipoDocIdent, False)

        Dim fezNivelEnsinoTodo = ppdata.FezNivelEnsinoTodo
        Dim anoLectivoConclusao As Integer = ppdata.AnoLectivoConclusao
        Dim descAnoLectivoConclusao As String
        Dim anoLetivo9Ano As Integer = ppdata.AnoLetivo9Ano
        Dim descAnoLetivo9Ano As String

        ' Years are shown as a span; for example, 2020 becomes "2020/2021".
        If fezNivelEnsinoTodo AndAlso anoLectivoConclusao > 0 Then
            descAnoLectivoConclusao = CStr(anoLectivoConclusao) & "/" & CStr((anoLectivoConclusao + 1))
        ElseIf Not fezNivelEnsinoTodo AndAlso anoLectivoConclusao.IsBetween(1901, subSession.AnoLectivo.Inteiro - 1) Then
            descAnoLectivoConclusao = CStr(anoLectivoConclusao) & "/" & CStr((anoLectivoConclusao + 1))
            Dim ano7Ano = ppdata.AnoLetivo7Ano
            Dim ano8Ano = ppdata.AnoLetivo8Ano
            Dim descAno7Ano As String
            Dim descAno8Ano As String
            If ano7Ano > 0 Then
                descAno7Ano = CStr(ano7Ano) & "/" & CStr((ano7Ano + 1))
            End If
            If ano8Ano > 0 Then
                descAno8Ano = CStr(ano8Ano) & "/" & CStr((ano8Ano + 1))
            End If
            If anoLetivo9Ano > 0 Then
                descAnoLetivo9Ano = CStr(anoLetivo9Ano) & "/" & CStr((anoLetivo9Ano + 1))
            End If
        ElseIf anoLectivoConclusao >= subSession.AnoLectivo.Inteiro Then
            ' Para a situação de alunos com anos letivos seguidos nas 3 ultimas opções
            Dim anoAtual = subSession.AnoLectivo.Texto
        End If

        Dim fls As String = ""
        Dim n As String = ""
        Dim codDocumento As String = ""
        Dim numeroCertificado As String = ""
        Dim passeJovem As String = ""
        Dim areaExperienciasDesenvolvidasPIT As String = ""
        Dim certificadoDiplomaDL54 As Boolean = False
        Dim linkCertificado As String = ""
        Dim dataDiploma As String = ""
        Dim nivIds As List(Of Integer)
        Dim nivelCursoEmissao As Integer

        Dim temDL54 = False
        If isCEF Then
            ' These level ids are passed to GetDTRegistoParticipacao below.
            nivIds = {14, 15, 16, 17, 27}.ToList

            Dim nivs = New TurmaServiceNovoLayout().VerificaNivelPelaMatricula(_dataMatricula.IdMatricula)

            ' When level 53 is present, the issuing level is 16 if level 16 is present and 17
            ' otherwise; the registry data then comes from Habilitacoes3CicloCEF, looked up by
            ' student key.
            If nivs(CType(53, NivelEnsino)) Then
                nivelCursoEmissao = If(nivs(CType(16, NivelEnsino)), 16, 17)

                Dim h3 = New Habilitacoes3CicloCEF(Habilitacoes3CicloCEF.Columns.Fk_Aluno, pkAluno)
                ' A record that was not found leaves the book, sheet, code and link fields as
                ' empty strings.
                If Not h3.IsNew Then
                    fls = h3.Folha
                    n = h3.Livro
                    codDocumento = h3.CodigoDocumentoCertificado
                    numeroCertificado = h3.NumeroDocumentoCertificado
                    passeJovem = h3.PasseJovemCertificado
                    areaExperienciasDesenvolvidasPIT = h3.AreaExperienciasDesenvolvidasPIT
                    certificadoDiplomaDL54 = h3.CertificadoDiplomaDL54
                    linkCertificado = h3.LinkCertificado
                    dataDiploma = h3.DataDiploma.To_ddmmyyyy_ZeroPadded
                End If
            ElseIf nivs(CType(27, NivelEnsino)) Then
                nivelCursoEmissao = 27

                Dim mat As New InovarDal.DALENSINOBASICO.Matricula(_dataMatricula.IdMatricula)
                Dim dtoHab = New Habilitacao.CEF_4eCFC().GetHabilitationComCargaHoraria(myAluno.Pk_IdentAluno, mat.Fk_AnoNaTurma)
                If dtoHab IsNot Nothing Then
                    fls = dtoHab.Folha
                    n = dtoHab.Livro
                    codDocumento = dtoHab.CodigoDocumentoCertificado
                    numeroCertificado = dtoHab.NumeroDocumentoCertificado
                    passeJovem = dtoHab.PasseJovemCertificado
                    areaExperienciasDesenvolvidasPIT = dtoHab.AreasExperienciasDesenvolvidasPIT
                    certificadoDiplomaDL54 = dtoHab.CertificadoDiplomaDL54
                    linkCertificado = dtoHab.LinkCertificado
                    dataDiploma = dtoHab.DataDiploma
                End If
            End If

            ' For CEF, the DL54 check uses the session year; the regular path below uses the year
            ' recorded for the 9th grade instead.
            temDL54 = CertificadosDiplomasReportsHelper.TemDL54(myAluno.Pk_IdentAluno, subSession.AnoLectivo.Inteiro, certificadoDiplomaDL54)
        Else
            nivelCursoEmissao = 4
            nivIds = {4}.ToList

            ' Verificar se tem certificado imprimir normal
            Dim s3 = New GLOBAL_.AlunoService().DaHabilitacoesAluno3Ciclo(pkAluno)

            fls = s3.Folha
            n = s3.Livro
            codDocumento = s3.CodigoDocumentoCertificado
            numeroCertificado = s3.NumeroDocumentoCertificado
            passeJovem = s3.PasseJovemCertificado
            areaExperienciasDesenvolvidasPIT = s3.AreasExperienciasDesenvolvidasPIT
            certificadoDiplomaDL54 = s3.CertificadoDiplomaDL54
            linkCertificado = s3.LinkCertificado
            dataDiploma = s3.Data_Diploma


            temDL54 = CertificadosDiplomasReportsHelper.TemDL54(pkAluno, Utils.CInteger(s3.AnoLectivo9_Ano), s3.CertificadoDiplomaDL54)
        End If

        Dim dtRegistoParticipacao As DataTable = GetDTRegistoParticipacao(pkAluno, data.MyApp.Config.TemProfissional, data.MyApp.Escola_Profissional.Nome, data.MyApp.Config_profissional.AnoCurricular123, True, nivIds)

        Dim dctTipoIdentificacao As Dictionary(Of Int32, String) = u.DaTiposIdentificacaoParaImpressao()

        Dim idTurma = MatriculaService.GetUltimaTurmaAlunoAnoEscolar(pkAluno, 13)
        ' The POPH logo is added only when the student's last class in school year 13 exists and
        ' is flagged as POPH-funded.
        Dim isPoph = idTurma <> 0 AndAlso New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(idTurma)

        Dim rpt As ReportDocument = New EB222_Certificado3Ciclo_2022
        ' Preenchimento do cabeçalho
        Using rpt

            ' Works on a copy so that the extra POPH column never touches the application's shared
            ' logo table; the next lines assume the logo table has at least one row.
            Dim dtLogo = subApp.Logo.Copy()
            dtLogo.Columns.Add("POPH", GetType(Byte()))
            dtLogo.AcceptChanges()

            If isPoph Then

                dtLogo.Rows(0)("POPH") = New ImagensService().DaLogotipoFundoSocialRelatoriosByte(1)
            End If

            Dim dtLogoLine As DataTable = RedimensionaLogosCrystal(rpt, dtLogo, 1.45, 4.6, 0, 0)

            rpt.Database.Tables(0).SetDataSource(dtLogoLine)

            Dim dtQrCode As DataTable = GetDTQRCode(linkCertificado)

            rpt.Database.Tables(1).SetDataSource(dtQrCode)

            ' Ciclo de Estudos que conduz à Obtenção deste Certificado
            Dim dtAprendizagens = GetDTAprendizagem(pkAluno, nivelCursoEmissao, subApp.Config.TemProfissional, subApp.Escola_Profissional.Nome, subApp.Config_profissional.AnoCurricular123)
            rpt.Subreports(0).Database.Tables(0).SetDataSource(dtAprendizagens)

            ' Boolean interpolation yields 'True' or 'False', so the formula receives a quoted
            ' string literal; the same pattern drives every show flag below.
            rpt.DataDefinition.FormulaFields("MostraAprendizagem").Text = $"'{dtAprendizagens IsNot Nothing AndAlso dtAprendizagens.Rows.Count > 0}'"

            rpt.Subreports(1).SetFormula("AreasExperienciasDesenvolvidasPIT", areaExperienciasDesenvolvidasPIT)

            ' Registo das Disciplinas com as Classificações Obtidas

            rpt.Subreports(2).Database.Tables(0).SetDataSource(dt)

            Dim cifDisciplinaOfertaComplementar As String = "--"
            Dim cpDisciplinaOfertaComplementar As String = "--"
            Dim cfdDisciplinaOfertaComplementar As String = "--"
            Dim mostraDisciplinaOfertaComplementar As Boolean = False

            rpt.Subreports(2).DataDefinition.FormulaFields("MostraDisciplinaOfertaComplementar").Text = $"'{mostraDisciplinaOfertaComplementar}'"

            rpt.Subreports(2).SetFormula("CIFDisciplinaOfertaComplementar", cifDisciplinaOfertaComplementar)
            rpt.Subreports(2).SetFormula("CPDisciplinaOfertaComplementar", cpDisciplinaOfertaComplementar)
            rpt.Subreports(2).SetFormula("CFDDisciplinaOfertaComplementar", cfdDisciplinaOfertaComplementar)

            rpt.Subreports(2).DataDefinition.FormulaFields("MostraEMR").Text = $"'{mostraEMR}'"
            rpt.Subreports(2).SetFormula("CIFEMR", cifEMR)
            ' A blank CE value is printed as "--", like the other defaults.
            rpt.Subreports(2).SetFormula("CPEMR", If(String.IsNullOrWhiteSpace(cpEMR), "--", cpEMR))
            rpt.Subreports(2).SetFormula("CFDEMR", cfdEMR)

            ' Cursos dos Certificados e Diplomas de Reconhecimento de Qualificações Profissionais

            rpt.Subreports(3).Database.Tables(0).SetDataSource(dtRegistoParticipacao)

            ' De Acordo com o disposto no Dec. Lei 176/2012, de 2 de Agosto, conjugado com o
            rpt.SetFormula("DataConclusaoCurso", dataDiploma.Replace("-", "/"))

            ' The issue date is always today, and any hyphens in the padded date are replaced with
            ' slashes to match the other dates.
            rpt.SetFormula("DataEmissao", Now.Date.To_ddmmyyyy_ZeroPadded.Replace("-", "/"))

            rpt.SetFormula("DataNascimento", myAluno.Nascimento.To_ddmmyyyy_ZeroPadded.Replace("-", "/"))

            rpt.SetFormula("Escola", Trim(subApp.Escola.NomeImpressao))
            rpt.SetFormula("EstabelecimentoEnsinoCurso", Trim(subApp.Escola.NomeImpressao))
            ' Folha:
            rpt.SetFormula("Fls", fls.IfZeroReturnEmpty)

            ' Local Emissão:
            rpt.SetFormula("LocalEmissao", Trim(subApp.Escola.LocalidadeImpressao).ToCrystal())
            ' Nome:
            rpt.SetFormula("NomeTitular", Trim(myAluno.Nome).ToCrystal())

            ' Numero do Doc. Identificacao:
            rpt.SetFormula("NumeroDocumentoIdentificacao", myAluno.OutroDocIdent)

            ' Nr. do livro do respetivo termo:
            rpt.SetFormula("NumeroLivroTermo", n.IfZeroReturnEmpty)

            ' Orgão Competente:
            rpt.SetFormula("OrgaoCompetente", Trim(subApp.Escola.TipoOrgaoGestao))
            ' The identification type comes from the print dictionary, looked up by the student's
            ' type id through Try.
            rpt.SetFormula("TipoDocumentoIdentificacao", dctTipoIdentificacao.Try(myAluno.Id_TipoDocIdent))

            ' The participation section is shown only when that table has rows and a 9th grade
            ' year above zero is known.
            rpt.DataDefinition.FormulaFields("IncluirRegistoParticipacao").Text = $"'{(dtRegistoParticipacao IsNot Nothing AndAlso dtRegistoParticipacao.Rows.Count > 0 AndAlso anoLetivo9Ano > 0)}'"

            rpt.SetFormula("CodigoDocumento", codDocumento)
            rpt.SetFormula("NumeroCertificado", numeroCertificado)
            rpt.SetFormula("PasseJovem", passeJovem)

            rpt.DataDefinition.FormulaFields("MostraAreasExperienciasDesenvolvidasPIT").Text = $"'{Not String.IsNullOrWhiteSpace(areaExperienciasDesenvolvidasPIT)}'"

            ' Lets the layout tell PDF output apart from the other formats chosen in PrePrint.
            rpt.DataDefinition.FormulaFields("IsPDF").Text = $"'{data.PrePrintConfis.Formato = DownloadContentType.PDF}'"

            rpt.SetFormula("DL54", temDL54)

            If MacauService.IsMacau Then
                rpt.SetFormula("Portaria", MacauService.Portaria_CertificadoDiploma)
            End If

            IncreaseAllFontsSize(rpt, 0.5)

            ' Adds this page to the pending output, named after the short report name and the
            ' student's process number; the Using block then disposes the report.
            AddPage(rpt, data.PrePrintConfis.Formato, $"{NomeReduzidoRelatorio}_{myAluno.NumeroProcesso}")

        End Using

        ' Reached only after a page was added, so the RGPD log covers exactly the students who
        ' were printed.
        _idsAlunos.Add(pkAluno)

        dt.Dispose()
    End Sub

    Private Sub PublishReport(conf As PrePrintDTO)
        ' Publishes every page added so far and keeps the returned bytes for the PDF property.
        _pdf = Publish(_send, conf, True)
        SaveRGPDLog(_idsAlunos)
    End Sub

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Int32))
        ' With no pages built, nothing is logged.
        If Not idsAlunos.HasItems Then Exit Sub

        ' These are the personal fields that the certificate shows: the birth date and the
        ' identification document number.
        Dim campos = {
           "Data de nascimento",
           "Doc. Ident"
        }.ToList()

        ' Distinct collapses students who got several pages, for example from several CEF
        ' enrolments, into one entity each.
        Dim entAlunos = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList())
        Dim log = RGPD_Helper.BuildLog(General.GetCallerIP(Me), $"{Me.NomeReduzidoRelatorio} {Me.NomeExtensoRelatorio}", entAlunos, campos, RGPD_Helper.GetEntidadeUtilizador())

        RGPD_Helper.SaveRGPDLog(log)
    End Sub
End Class
