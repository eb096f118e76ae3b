Imports System.Windows.Forms
Imports InovarDal.QuestionariosCommonObjects
Imports InovarServices.CEdu
Imports InovarSisoDal.CentralCandidaturas

''' <summary>The certificates S01, S01Gaia and CEF003E, the record CEdu001, the candidates' lists MLC and MLR and the municipality's documents ASE_M and CAF_M, each through its own print path.</summary>
Public Class BotoesCertidoesCandidaturasMunicipioTests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()
    Private ReadOnly _linhas As New Linhas

    Public Sub Dispose() Implements IDisposable.Dispose
        _linhas.Apaga()
        Executa("UPDATE turma SET fk_curso = NULL, fk_ano = NULL WHERE pk_turma = @p0", AlunoNaTurma.Id)
        _turma.Dispose()
    End Sub

    ''' <summary>Inserts a row (the first column is its key) that goes when the test ends.</summary>
    Private Sub Linha(tabela As String, colunas As String, ParamArray valores As Object())
        _linhas.Insere(tabela, colunas, valores)
    End Sub

    Private Shared Function EOpcoes(f As Form) As Boolean
        Return Descendentes(f).OfType(Of Button)().Any(Function(b) b.Name = "btnSave")
    End Function

#Region "S01, S01Gaia"

    ''' <summary>The student's active secondary qualification (course 75000) with one subject of the component "Componente J5", final grade 15.</summary>
    Private Sub Habilitacao()
        Linha("curso", "pk_curso, nome, codigo_interno, decretolei", 75000, "Curso J5", 75000, "DL J5")
        Executa("UPDATE turma SET fk_curso = 75000 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Linha("disciplina", "pk_disciplina, nome, nomeextenso, nomereduzido", 75000, "Disc J5", "Disc J5", "DJ5")
        Linha("habilitacoessecundario", "pk_habilitacoessecundario, activo, fk_aluno, fk_curriculo, codigointernocurso, transita12ano, media, mediasemef, anolectivoconclusao",
              75000, True, AlunoNaTurma.Id, 75000, "75000", True, 15, 15, AlunoNaTurma.Ano)
        Linha("habilitacoessecundariodisciplina", "fk_habilitacoessecundario, fk_disciplina, disciplina, componente, ordem, notafinal", 75000, 75000, "Disc J5", "Componente J5", 1, "15")
    End Sub

    ''' <summary>Clicks the button, answers its yes/no box (print with the component column?; its buttons show images, no text) and then its options dialog; the file's text and the windows' texts.</summary>
    Private Shared Function ImprimeComResposta(tipo As Type, comComponente As Boolean, ByRef avisos As String) As String
        Dim texto As String = Nothing, lidos As String = Nothing
        AoAbrir(Function(f) f.GetType().Name = "MyYesOrNoMessageBox",
                Sub(f) Descendentes(f).OfType(Of Button)().First(Function(b) b.Name = If(comComponente, "BtSim", "BtNao")).PerformClick(),
                Sub() texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(tipo), lidos))
        avisos = lidos
        Return texto
    End Function

    ''' <summary>
    ''' The certificate names the student and his subject with its grade; the column of the training component is printed
    ''' only when the yes/no box is answered yes.
    ''' </summary>
    <Theory>
    <InlineData(GetType(S01), True)>
    <InlineData(GetType(S01), False)>
    <InlineData(GetType(S01Gaia), True)>
    <InlineData(GetType(S01Gaia), False)>
    Public Sub S01_certidao_imprime_o_aluno_e_a_componente_se_pedida(tipo As Type, comComponente As Boolean)
        Habilitacao()
        Dim avisos As String = Nothing
        Dim texto = If(ImprimeComResposta(tipo, comComponente, avisos), "(sem ficheiro) " & avisos)
        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Disc J5", texto)
        Assert.Equal(comComponente, texto.Contains("Componente J5"))
    End Sub

    ''' <summary>Without a student chosen, or without an active secondary qualification, the certificate warns and prints nothing.</summary>
    <Theory>
    <InlineData(GetType(S01), False, "Não selecionou o(a) aluno(a)")>
    <InlineData(GetType(S01Gaia), False, "Não selecionou o(a) aluno(a)")>
    <InlineData(GetType(S01), True, "Não existem registos para imprimir")>
    <InlineData(GetType(S01Gaia), True, "Não existem registos para imprimir")>
    Public Sub S01_sem_aluno_ou_sem_habilitacao_avisa(tipo As Type, comAluno As Boolean, aviso As String)
        If Not comAluno Then SessionHelper.GetFromSession().Report.FK_Aluno = 0
        Dim avisos As String = Nothing
        Assert.Null(ImprimeComResposta(tipo, False, avisos))
        Assert.Contains(aviso, avisos)
    End Sub

#End Region

#Region "CEF003E"

    ''' <summary>
    ''' The student's CEF course of the 3rd cycle (year 75000 of level CEF 3.º ciclo), his enrolment concluded on 30/06/2026
    ''' in the situation given, and his CEF qualification with the technological average given (the rest 4).
    ''' </summary>
    Private Sub CursoCEF(situacao As String, mediaTecnologica As Integer)
        Linha("curso", "pk_curso, nome, fk_nivelensino, cef", 75000, "Curso CEF J5", CInt(InovarServices.EnsinoBasico.NivelEnsino.CEF), True)
        Linha("nivelensinoano", "fk_ano, fk_nivelensino", 75000, CInt(InovarServices.EnsinoBasico.NivelEnsino.Cef_3ciclo))
        Executa("UPDATE turma SET fk_curso = 75000, fk_ano = 75000 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Executa("UPDATE matricula SET fk_situacaodamatricula = 4, datasituacaodamatricula = @p0, transitaextenso = @p1 WHERE pk_matricula = @p2", New Date(2026, 6, 30), situacao, AlunoNaTurma.Id)
        Linha("habilitacoes3ciclocef", "pk_habilitacoes3ciclocef, fk_aluno, mediasociocultural, mediacientifica, mediatecnologica, ect, paf", 75000, AlunoNaTurma.Id, 4, 4, mediaTecnologica, 4, 4)
    End Sub

    ''' <summary>A concluded CEF course in the situation Certificado Escolar, its technological average below 3: the school certificate names the student and the course.</summary>
    <Fact>
    Public Sub CEF003E_certificado_escolar_imprime_o_aluno()
        CursoCEF("Certificado Escolar", 2)
        Dim avisos As String = Nothing
        Dim texto = If(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(CEF003E)), avisos), "(sem ficheiro) " & avisos)
        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Curso CEF J5", texto)
    End Sub

    ''' <summary>Another situation than Certificado Escolar, or every component passed (nothing to certify as school-only): a warning, no file.</summary>
    <Theory>
    <InlineData("Concluído", 2, "não está com a situação Certificado Escolar.")>
    <InlineData("Certificado Escolar", 4, "Não existem registos para imprimir.")>
    Public Sub CEF003E_sem_certificado_escolar_avisa(situacao As String, mediaTecnologica As Integer, aviso As String)
        CursoCEF(situacao, mediaTecnologica)
        BotoesEB003AteEB050Tests.AvisaENaoImprime(JanelaPrincipal.NovoBotao(GetType(CEF003E)), aviso)
    End Sub

#End Region

#Region "CEdu001"

    ''' <summary>The form "FJ5" with one questionnaire, one section and one question (ID "J5P1").</summary>
    Private Sub Formulario()
        Linha("cedu_formulario", "id, nome", "FJ5", "Formulário J5")
        Linha("cedu_formularioquestionario", "pk_formularioquestionario, fk_formulario, titulo, ordem", 75000, "FJ5", "Questionário J5", 1)
        Linha("cedu_pergunta", "id, fk_formularioquestionario, seccao, seccaoordem, ordem, texto, tiporesposta", "J5P1", 75000, "Secção J5", 1, 1, "Pergunta J5?", 0)
    End Sub

    ''' <summary>A record of the class's student in the form, as the host's questionnaire module built it, answering the question.</summary>
    Private Shared Function Registo(idFormulario As String) As CEdu_Registo
        Dim r As New CEdu_Registo With {.ID = 75000, .IDFormulario = idFormulario, .NumeroRegisto = 7, .AnoLectivo = AlunoNaTurma.Ano, .Data = New Date(2026, 10, 15),
                                        .EncaminhadoPor = CEdu_EncaminhadoPor.Docente, .Disciplina = "Disc J5", .SeccaoAtual = "Secção J5"}
        r.Aluno = New CEdu_Aluno With {.IdAluno = AlunoNaTurma.Id, .Processo = 94017, .NomeAluno = AlunoNaTurma.Nome}
        r.Turma = New CEdu_Turma With {.IdTurma = AlunoNaTurma.Id, .Nome = "TT"}
        r.Intervenientes.Add(New CEdu_Interveniente With {.Tipo = QTipoUtilizador.Professor, .Nome = "Docente J5"})
        Dim s As New CEdu_SeccaoRegisto With {.Nome = "Secção J5"}
        s.Respostas("J5P1") = New List(Of QResposta) From {New QResposta With {.ValorText = "Resposta J5", .ValorTextoLivre = "Observação J5"}}
        r.Seccoes.Add(s)
        Return r
    End Function

    ''' <summary>Prints the records as the host did (Print(registos), the options dialog printed): the PDF shown in the preview window, and the warning shown.</summary>
    Private Shared Function ImprimeRegistos(registos As List(Of CEdu_Registo), ByRef aviso As String) As String
        Dim botao = CType(JanelaPrincipal.NovoBotao(GetType(CEdu001)), CEdu001)
        Dim texto As String = Nothing
        aviso = AvisoDe(Sub()
                            AoAbrir(Function(f) TypeOf f Is JShowFile,
                                    Sub(f)
                                        texto = Impresso.TextoDoPdf(SessionHelper.GetFromSession().FilePreview)
                                        f.Close()
                                    End Sub,
                                    Sub() AoAbrir(AddressOf EOpcoes, Sub(f) Descendentes(f).OfType(Of Button)().First(Function(b) b.Name = "btnSave").PerformClick(), Sub() botao.Print(registos)))
                        End Sub)
        Return texto
    End Function

    ''' <summary>The record (made by the host's questionnaire module) prints the student, the question and its answer.</summary>
    <Fact>
    Public Sub CEdu001_imprime_o_registo_com_as_respostas()
        Formulario()
        Dim aviso As String = Nothing
        Dim texto = If(ImprimeRegistos(New List(Of CEdu_Registo) From {Registo("FJ5")}, aviso), "(sem ficheiro) " & aviso)
        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Pergunta J5?", texto)
        Assert.Contains("Resposta J5: Observação J5", texto)
    End Sub

    ''' <summary>A record of a form that does not exist is skipped: nothing to print, the warning says so.</summary>
    <Fact>
    Public Sub CEdu001_registo_de_formulario_inexistente_avisa()
        Dim aviso As String = Nothing
        Assert.Null(ImprimeRegistos(New List(Of CEdu_Registo) From {Registo("FJ5-inexistente")}, aviso))
        Assert.Contains("Não existem registos para imprimir", aviso)
    End Sub

#End Region

#Region "MLC, MLR"

    ''' <summary>
    ''' Candidatures as the host's candidatures module loaded them: a late one, asking for a school of the cluster 75000 (2nd
    ''' choice, a CEF course) and one of another cluster (1st choice).
    ''' </summary>
    Private Shared Function Candidatos() As List(Of CandidaturaCab)
        Dim c As New CandidaturaCab With {.NomeAluno = AlunoNaTurma.Nome, .NomeEncEduc = "Encarregado J5", .NumeroDeIdentificacao = "75000123", .CandidaturaTardia = True}
        c.LinhasCandidatura.Add(New LinhaCandidatura With {.CodigoAgrupamento = 75001, .OrdemPreferencia = 1, .NomeEscola = "Escola Secundária Outra J5, Concelho", .AnoDescricao = "5.º ano"})
        c.LinhasCandidatura.Add(New LinhaCandidatura With {.CodigoAgrupamento = 75000, .OrdemPreferencia = 2, .NomeEscola = "Escola Básica Alfa J5, Concelho J5",
                                                          .NomeCurso = "Cozinha J5", .AnoCurricular = 14, .AnoDescricao = "Ano linha J5"})
        Return New List(Of CandidaturaCab) From {c}
    End Function

    ''' <summary>
    ''' The lists of candidates and of class reducers, made by the host's candidatures module (their constructors), list the
    ''' candidate with the cluster's school in short form, and not the school of another cluster; MLC adds the CEF course
    ''' and the late mark, MLR the line's year.
    ''' </summary>
    <Theory>
    <InlineData(True, "EB Alfa J5 Cozinha J5")>
    <InlineData(False, "Ano linha J5")>
    Public Sub MLC_MLR_listam_o_candidato_do_agrupamento(ehMLC As Boolean, texto As String)
        Dim botao As IAmReportButton = If(ehMLC, CType(New MLC(Candidatos(), 75000, "2026/2027", True), IAmReportButton), New MLR(Candidatos(), 75000, "2026/2027"))
        Dim avisos As String = Nothing
        Dim impresso = If(BotoesEB003AteEB050Tests.Imprime(botao, avisos), "(sem ficheiro) " & avisos)
        Assert.Contains(AlunoNaTurma.Nome, impresso)
        Assert.Contains("Encarregado J5", impresso)
        Assert.Contains(texto, impresso)
        Assert.DoesNotContain("Outra J5", impresso)
        If ehMLC Then Assert.Contains("Sim", impresso)
    End Sub

    ''' <summary>Without candidates the lists warn and print nothing.</summary>
    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub MLC_MLR_sem_candidatos_avisam(ehMLC As Boolean)
        Dim vazia As New List(Of CandidaturaCab)
        Dim botao As IAmReportButton = If(ehMLC, CType(New MLC(vazia, 75000, "2026/2027", False), IAmReportButton), New MLR(vazia, 75000, "2026/2027"))
        BotoesEB003AteEB050Tests.AvisaENaoImprime(botao, "Não existem candidatos redutores.")
    End Sub

#End Region

#Region "ASE_M, CAF_M"

    ''' <summary>The municipality's document that the site's folder ships is what the button sends, under its own name.</summary>
    <Theory>
    <InlineData(GetType(ASE_M), "ACAO_SOCIAL_ESCOLAR_21_22.pdf", "Ação Social Escolar.pdf")>
    <InlineData(GetType(CAF_M), "COMPONENTE_APOIO_FAMILIAR_21_22.pdf", "Componente Apoio Familiar.pdf")>
    Public Sub Documento_do_municipio_e_enviado_tal_qual(tipo As Type, ficheiro As String, nome As String)
        Dim impresso As New Impresso()
        InovarMais.Core.Bus.MessageBus.Instance.Register(impresso)
        Try
            JanelaPrincipal.NovoBotao(tipo).Print(False)
            Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(Arranque.PastaSite(), "MUNICIPIOS_UTIL", ficheiro)), impresso.Ficheiro)
            Assert.Equal(IO.Path.GetExtension(nome), impresso.Extensao)
        Finally
            InovarMais.Core.Bus.MessageBus.Instance.Unregister(impresso)
        End Try
    End Sub

#End Region

End Class
