Imports Relatorios.Alunos
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared

Partial Public Class CEF003N

    ''' <summary>
    ''' The certificate of one concluded CEF enrolment, one page: the pupil's identification, the
    ''' course with its path and qualification level, the subjects with their grades and, as the
    ''' dialog chose, the modules (UFCD) with their grades and the records of participation.
    ''' </summary>
    Private Sub Imprime(pkMatricula As Integer, pkAluno As Integer, nomeAluno As String, dataNascimento As Date, tipodoc As String, doc As String, dataconclusao As String, tipo As DownloadContentType,
                        comCabecalho As Boolean, comUFCD As Boolean, incluirRegistoParticipacao As Boolean, anoLetivo As Integer)
        ' app supplies the school's printed name, management body and locality, and the
        ' configuration read for the record of participation.
        Dim app = ApplicationHelper.GetFromApplication()
        Dim info = New AlunoService().Get_DadosMoradaNaturalidade(pkAluno)
        Dim util As New UtilService
        ' The enrolment gives the class, from which the course is found, and the level, which sets
        ' the path type and qualification level.
        Dim mat As New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
        Dim curso = New CurriculosService().DaCursoDaTurma(mat.Fk_Turma)

        ' dataconclusao is text parsed by CDate under the current culture. Text that is not a date
        ' throws here, before any page is added.
        Dim con As New CEF003N_CertificadoQualificacoes.Construtor With {
            .Nome = nomeAluno, .DataNascimento = dataNascimento.To_ddmmyyyy_ZeroPadded(), .TipoIdentificacao = tipodoc, .NumeroIdentificacao = doc,
            .Concelho = info.Naturalidade.Concelho, .NomeCurso = curso.Nome, .TipoPercurso = util.GetTipoPercursoCEF(mat.Fk_Nivel),
            .Nivel = util.GetNivelQualificacaoCEF(mat.Fk_Nivel), .DataConclusao = CDate(dataconclusao).To_ddmmyyyy_ZeroPadded(),
            .NomeEscola = app.Escola.NomeImpressao, .NomeServicos = app.Escola.TipoOrgaoGestao, .DesignacaoServicos = app.Escola.NomeOrgaoGestao,
            .Localidade = app.Escola.LocalidadeImpressao, .DataImpresso = Utils.ConstroiDataExtenso(Now, False), .IDRelatorio = NomeReduzidoRelatorio,
            .ComCabecalho = comCabecalho}
        Dim rel As New CEF003N_CertificadoQualificacoes.Relatorio(con)

        ' The modules and the record of participation are fetched only when the dialog asked for
        ' them; otherwise Nothing is passed to SetToReport.
        Dim modulos = If(comUFCD, ServiceCEF.GetTodosModulosAvaliados(pkMatricula), Nothing)
        Dim registo = If(incluirRegistoParticipacao, ImpressoesService.GetDTRegistoParticipacao(pkAluno, app.Config.TemProfissional, app.Escola_Profissional.Nome, app.Config_profissional.AnoCurricular123, True, {14, 15, 16, 17}.ToList), Nothing)
        ' The subjects and their grades come from ImprimeMapaCEF003_2022 for this enrolment,
        ' school year and course.
        rel.SetToReport(New ImpressaoCEFService().ImprimeMapaCEF003_2022(pkMatricula, anoLetivo, curso.PK_Curso), modulos, registo)

        ' The page takes the format chosen in the dialog through tipo.
        AddPage(rel, tipo, False)
    End Sub

End Class
