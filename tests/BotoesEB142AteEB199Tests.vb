Imports System.Windows.Forms
Imports InovarServices.EnsinoBasico

''' <summary>
''' The report buttons EB142 to EB199: each through its own print path (made as the start makes it, options
''' dialog answered) with the rows the test inserts for the student of AlunoNaTurma; then their rules and warnings.
''' </summary>
Public Class BotoesEB142AteEB199Tests
    Implements IDisposable

    ''' <summary>
    ''' Key of every row these tests insert, in every table. Because the key is shared, foreign keys
    ''' can point at one another: matrizcurricular 82001 refers to disciplina 82001,
    ''' ofertacurricular 82001 to matrizcurricular 82001, and so on. Dialog choices also select this
    ''' key.
    ''' </summary>
    Private Const Id As Integer = 82001
    Private ReadOnly _turma As New AlunoNaTurma()
    ''' <summary>
    ''' Deletes of the rows inserted through Linha, plus a few extra deletes.
    ''' </summary>
    Private ReadOnly _limpeza As New List(Of Action)
    ''' <summary>
    ''' Restores of the session and report selection, each registered right after the value it puts
    ''' back was saved.
    ''' </summary>
    Private ReadOnly _limpezaSessao As New List(Of Action)

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the row deletes in reverse order of insertion, so rows that refer to earlier ones
        ' go first. For example, linhamatricula is deleted before ofertaturno, matrizcurricular
        ' and disciplina.
        For Each limpa In Enumerable.Reverse(_limpeza)
            limpa()
        Next
        ' Session restores run after the row deletes, in registration order. The fixture is
        ' disposed last, so its student and class outlive every row that refers to them.
        _limpezaSessao.ForEach(Sub(a) a())
        _turma.Dispose()
    End Sub

    ''' <summary>Inserts a row (its key first); it goes again when the test ends.</summary>
    Private Sub Linha(tabela As String, chave As String, colunas As String, ParamArray valores As Object())
        ' valores(0) is the key value, so at least one value is required. Deleting by that key
        ' first means a row left by an interrupted run does not make the insert fail.
        Executa($"DELETE FROM {tabela} WHERE {chave} = @p0", valores(0))
        ' Builds one placeholder per value, so three values give "@p0, @p1, @p2". The column list
        ' is the key followed by colunas, so the values must come in that same order.
        Executa($"INSERT INTO {tabela} ({chave}, {colunas}) VALUES ({String.Join(", ", valores.Select(Function(v, i) "@p" & i))})", valores)
        ' The registered delete captures tabela, chave and valores, and removes by the same key
        ' value when Dispose runs.
        _limpeza.Add(Sub() Executa($"DELETE FROM {tabela} WHERE {chave} = @p0", valores(0)))
    End Sub

    ''' <summary>
    ''' Read from the session on every access rather than cached, so changes made through it reach
    ''' the session's report object.
    ''' </summary>
    Private Shared ReadOnly Property Relatorio As SessionHelperReport
        Get
            Return SessionHelper.GetFromSession().Report
        End Get
    End Property

    ''' <summary>
    ''' Subject 82001 offered to the class (matrix, offer, shift) and taken by the student, chosen in the session as
    ''' the teacher's bar does; the session's choice is put back when the test ends.
    ''' </summary>
    Private Sub DisciplinaDoAluno(nome As String)
        ' Builds the chain disciplina → matrizcurricular → ofertacurricular (offered to the
        ' fixture's class) → ofertaturno → linhamatricula (taken by the fixture's enrolment).
        ' AlunoNaTurma.Id is used both as the class key and as the enrolment key.
        Linha("disciplina", "pk_disciplina", "nomeextenso, nomereduzido", Id, nome, "H2D")
        Linha("matrizcurricular", "pk_matrizcurricular", "fk_disciplina", Id, Id)
        Linha("ofertacurricular", "pk_ofertacurricular", "fk_matrizcurricular, fk_turma", Id, Id, AlunoNaTurma.Id)
        Linha("ofertaturno", "pk_ofertaturno", "fk_ofertacurricular", Id, Id)
        Linha("linhamatricula", "pk_linhamatricula", "fk_matricula, fk_ofertaturno", Id, AlunoNaTurma.Id, Id)
        Dim r = Relatorio
        ' Snapshots the four selection fields into a tuple before they are overwritten. The
        ' restore closure captures both r and this tuple.
        Dim antes = (r.FK_Disciplina, r.FK_OfertaCurricular, r.FK_MatrizCurricular, r.Reporting_Nome_Disciplina)
        r.FK_Disciplina = Id : r.FK_OfertaCurricular = Id : r.FK_MatrizCurricular = Id : r.Reporting_Nome_Disciplina = nome
        _limpezaSessao.Add(Sub()
                               r.FK_Disciplina = antes.FK_Disciplina : r.FK_OfertaCurricular = antes.FK_OfertaCurricular
                               r.FK_MatrizCurricular = antes.FK_MatrizCurricular : r.Reporting_Nome_Disciplina = antes.Reporting_Nome_Disciplina
                           End Sub)
    End Sub

    ''' <summary>The text of the file that the button, made as the start does, prints; the windows' texts go to the message.</summary>
    Private Shared Function Texto(tipo As Type, Optional escolhe As Action(Of Form) = Nothing) As String
        ' Receives the texts of the windows shown during the print.
        Dim avisos As String = Nothing
        Dim impresso = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(tipo), avisos, escolhe)
        ' The failure message carries at most the first 1500 characters of those texts (Left),
        ' enough to show a warning without flooding the output.
        Assert.True(impresso IsNot Nothing, $"{tipo.Name}: sem ficheiro / {Left(avisos, 1500)}")
        Return impresso
    End Function

    ''' <summary>
    ''' The text of the file that the button, made as the start does, hands to the downloads folder (it sends the file
    ''' whatever Print's flag says); its options dialog is answered by the choice and saved.
    ''' </summary>
    Private Shared Function Descarregado(tipo As Type, Optional escolhe As Action(Of Form) = Nothing) As String
        ' Creates the downloads folder if needed, then records the files already in it, so that
        ' only a file appearing after the print is picked up.
        Dim pasta = InovarMais.Core.Web.Downloads.DownloadFolder()
        IO.Directory.CreateDirectory(pasta)
        Dim antes = New HashSet(Of String)(IO.Directory.GetFiles(pasta))
        ' When the options dialog opens, the caller's choice is applied first and the dialog is
        ' then saved through Grava. The last lambda makes the button and starts the print that
        ' opens the dialog.
        AoAbrir(Function(f) TypeOf f Is JEscolhePreImpressaoOpcoes,
                Sub(f)
                    If escolhe IsNot Nothing Then escolhe(f)
                    BotoesEB063AteEB163Tests.Grava(f)
                End Sub, Sub() JanelaPrincipal.NovoBotao(tipo).Print(False))
        ' Among the new files, the one with the latest write time is taken. If none appeared,
        ' LastOrDefault gives Nothing and the assertion fails.
        Dim novo = IO.Directory.GetFiles(pasta).Where(Function(f) Not antes.Contains(f)).OrderBy(Function(f) IO.File.GetLastWriteTime(f)).LastOrDefault()
        Assert.True(novo IsNot Nothing, $"{tipo.Name}: sem ficheiro descarregado")
        Try
            Return Impresso.TextoDoPdf(IO.File.ReadAllBytes(novo))
        Finally
            ' The downloaded file is deleted even when extracting its text throws, so it does not
            ' pile up in the folder.
            IO.File.Delete(novo)
        End Try
    End Function
    ''' <summary>The warnings the button shows (options dialog answered), with no file printed.</summary>
    Private Shared Function Avisos(tipo As Type, Optional escolhe As Action(Of Form) = Nothing) As String
        Dim textos As String = Nothing
        ' The print must produce no file (Nothing). The texts of the windows shown are what the
        ' caller checks.
        Assert.Null(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(tipo), textos, escolhe))
        Return textos
    End Function

    ''' <summary>The grade proposals of the chosen subject: the interim ones (EB142) and the final ones (EB143).</summary>
    <Theory>
    <InlineData(GetType(EB142), True)>
    <InlineData(GetType(EB143), False)>
    Public Sub Propostas_de_avaliacao_imprimem_a_nota_proposta_do_aluno(tipo As Type, intercalar As Boolean)
        DisciplinaDoAluno("Matemática H2")
        ' The proposal belongs to period 1. Its intercalar flag comes from the theory: True for
        ' EB142, False for EB143.
        Linha("propostaavaliacao", "pk_propostaavaliacao", "fk_matricula, fk_disciplina, periodo, intercalar, nota", Id, AlunoNaTurma.Id, Id, 1, intercalar, "Bom H2")

        Dim impresso = Texto(tipo)

        Assert.Contains(AlunoNaTurma.Nome, impresso)
        Assert.Contains("Bom H2", impresso)
    End Sub

    <Fact>
    Public Sub EB154_imprime_o_processo_disciplinar_do_aluno_da_turma()
        ' The disciplinary process is dated 7 Oct 2026, with a description and a measure; the
        ' assertions check the measure.
        Linha("processodisciplinar", "pk_processodisciplinar", "fk_matricula, data, descricao, medida", Id, AlunoNaTurma.Id, New Date(2026, 10, 7), "Agressão H2", "Repreensão H2")

        Dim impresso = Texto(GetType(EB154))

        Assert.Contains(AlunoNaTurma.Nome, impresso)
        Assert.Contains("Repreensão H2", impresso)
    End Sub

    <Fact>
    Public Sub EB161_imprime_a_data_de_bloqueio_das_propostas_da_turma()
        ' The table is keyed on fk_turma. The block time 17:30 on 11 Dec 2026 is expected in print
        ' as day-month-year with hours and minutes: "11-12-2026 17:30".
        Linha("bloqueiopropostasturma", "fk_turma", "periodo, databloqueio", AlunoNaTurma.Id, 1, New Date(2026, 12, 11, 17, 30, 0))

        Assert.Contains("11-12-2026 17:30", Texto(GetType(EB161)))
    End Sub


    ''' <summary>Module 82001 of the student's subject (DisciplinaDoAluno), graded with the grade given.</summary>
    Private Sub ModuloAvaliado(nota As String)
        DisciplinaDoAluno("Eletricidade H2")
        ' Module number 3 belongs to matrix 82001, the one DisciplinaDoAluno just created.
        Linha("modulomatrizcurricular", "pk_modulomatrizcurricular", "fk_matrizcurricular, numero, designacao", Id, Id, 3, "Circuitos H2")
        ' The module grade is stored as text, dated 20 Nov 2026, for the fixture's enrolment.
        Linha("avaliacaomodulovocacional", "pk_avaliacaomodulovocacional", "fk_modulomatrizcurricular, fk_matricula, data, nota", Id, Id, AlunoNaTurma.Id, New Date(2026, 11, 20), nota)
    End Sub

    <Fact>
    Public Sub EB159_imprime_o_registo_individual_com_o_modulo_avaliado()
        ModuloAvaliado("14")

        ' All the subjects and modules of the enrolments, not only those graded between the dialog's dates.
        Dim impresso = Texto(GetType(EB159), Sub(f) Descendentes(Descendentes(f).OfType(Of PreImpressao_TodasDisciplinasEModulos)().Single()).OfType(Of RadioButton)().Single(Function(r) r.Name = "rbtnSim").Checked = True)

        Assert.Contains(AlunoNaTurma.Nome, impresso)
        Assert.Contains("Circuitos H2", impresso)
    End Sub

    <Fact>
    Public Sub EB167_imprime_o_modulo_em_atraso_do_aluno()
        ' Grade 7 makes the module appear in the arrears report, while grade 10 (see
        ' EB167_modulo_com_nota_positiva_nao_esta_em_atraso) leaves it with no records.
        ModuloAvaliado("7")

        Dim impresso = Texto(GetType(EB167))

        Assert.Contains(AlunoNaTurma.Nome, impresso)
        Assert.Contains("Circuitos H2", impresso)
    End Sub

    <Fact>
    Public Sub EB162_descarrega_as_propostas_da_disciplina_da_turma()
        DisciplinaDoAluno("Matemática H2")
        Linha("propostaavaliacao", "pk_propostaavaliacao", "fk_matricula, fk_disciplina, periodo, intercalar, nota", Id, AlunoNaTurma.Id, Id, 2, False, "Suficiente H2")

        ' Print(False) hands the file to the host on the bus.
        Dim entregue As New Impresso()
        ' Registers the receiver on the message bus so it gets the delivered file. It is
        ' unregistered in Finally so that later prints do not reach this instance.
        InovarMais.Core.Bus.MessageBus.Instance.Register(entregue)
        Try
            AoAbrir(Function(f) TypeOf f Is JEscolhePreImpressaoOpcoes, AddressOf BotoesEB063AteEB163Tests.Grava, Sub() JanelaPrincipal.NovoBotao(GetType(EB162)).Print(False))
        Finally
            InovarMais.Core.Bus.MessageBus.Instance.Unregister(entregue)
        End Try
        ' The file is read right after AoAbrir returns, with no waiting loop, unlike
        ' TextoPelaJanela.
        Dim texto = Impresso.TextoDoPdf(entregue.Ficheiro)

        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Suficiente H2", texto)
    End Sub

    ''' <summary>A school of the group (escolaagrupamento 82001) that holds the class.</summary>
    Private Sub EscolaDaTurma()
        ' The group school is tied to the application's school and marked active.
        Linha("escolaagrupamento", "pk_escolaagrupamento", "fk_escola, nome, activa", Id, ApplicationHelper.GetFromApplication().Escola.ID, "Escola H2", True)
        ' Moves the fixture's class into that group school, which is what the school choice in the
        ' options dialog filters on.
        Executa("UPDATE turma SET fk_escolaagrupamento = @p0 WHERE pk_turma = @p1", Id, AlunoNaTurma.Id)
    End Sub

    ''' <summary>Chooses the school 82001 in the options dialog's school list.</summary>
    Private Shared Sub EscolheEscola(f As Form)
        ' Single throws unless the form has exactly one combo named "cmbEscola". Setting
        ' SelectedValue picks the list item whose value is 82001.
        Descendentes(f).OfType(Of ComboBox)().Single(Function(c) c.Name = "cmbEscola").SelectedValue = Id
    End Sub

    <Fact>
    Public Sub EB163_imprime_o_aluno_nao_aprovado_da_escola_escolhida()
        EscolaDaTurma()
        ' This wording is then expected verbatim in the printed text.
        Executa("UPDATE matricula SET transitaextenso = 'Não transitou' WHERE pk_matricula = @p0", AlunoNaTurma.Id)

        Dim impresso = Texto(GetType(EB163), AddressOf EscolheEscola)

        Assert.Contains(AlunoNaTurma.Nome, impresso)
        Assert.Contains("Não transitou", impresso)
    End Sub


    <Fact>
    Public Sub EB155_imprime_as_faltas_do_aluno_por_disciplina()
        DisciplinaDoAluno("Geografia H2")
        ' One justified absence of 2 periods on 5 Oct 2026 in subject 82001, expected in print as
        ' "05-10-2026".
        Linha("faltaaluno", "pk_faltaaluno", "fk_matricula, fk_disciplina, data, tempos, justificada", Id, AlunoNaTurma.Id, Id, New Date(2026, 10, 5), 2, True)

        Dim impresso = Texto(GetType(EB155))

        Assert.Contains(AlunoNaTurma.Nome, impresso)
        Assert.Contains("Geografia H2", impresso)
        Assert.Contains("05-10-2026", impresso)
    End Sub

    <Fact>
    Public Sub EB156_imprime_a_ficha_do_aluno_com_o_modulo_avaliado()
        ModuloAvaliado("16")

        Dim impresso = Texto(GetType(EB156))

        Assert.Contains("Eletricidade H2", impresso)
        Assert.Contains("Circuitos H2", impresso)
        ' "16" is the grade given to the module by ModuloAvaliado.
        Assert.Contains("16", impresso)
    End Sub


    <Fact>
    Public Sub EB153_imprime_a_pauta_do_modulo_na_data_de_avaliacao_escolhida()
        ModuloAvaliado("12")

        Dim impresso = Texto(GetType(EB153),
                             Sub(f)
                                 ' The module first: its evaluation dates fill the date list.
                                 Descendentes(f).OfType(Of ComboBox)().Single(Function(c) c.Name = "cmbModulo").SelectedValue = Id
                                 ' Index 0 is the first evaluation date of the chosen module.
                                 ' ModuloAvaliado inserted only one (20 Nov 2026).
                                 Descendentes(f).OfType(Of ComboBox)().Single(Function(c) c.Name = "cmbData").SelectedIndex = 0
                             End Sub)

        Assert.Contains(AlunoNaTurma.Nome, impresso)
        Assert.Contains("Circuitos H2", impresso)
    End Sub

    <Fact>
    Public Sub EB178b_imprime_o_cronograma_dos_modulos_da_disciplina()
        ModuloAvaliado("12")

        Dim impresso = Texto(GetType(EB178b))

        Assert.Contains("Eletricidade H2", impresso)
        Assert.Contains("Circuitos H2", impresso)
    End Sub


    <Fact>
    Public Sub EB158_imprime_as_faltas_do_aluno_no_mes_escolhido()
        DisciplinaDoAluno("Geografia H2")
        ' Same absence as EB155: 5 Oct 2026, 2 periods, justified.
        Linha("faltaaluno", "pk_faltaaluno", "fk_matricula, fk_disciplina, data, tempos, justificada", Id, AlunoNaTurma.Id, Id, New Date(2026, 10, 5), 2, True)

        ' Month 10 (October) holds the absence of 5 Oct. With tempos 2 and justificada True, the
        ' assertion expects the mark "2J".
        Dim impresso = Texto(GetType(EB158), Sub(f) Descendentes(f).OfType(Of ComboBox)().Single(Function(c) c.Name = "cmbMes").SelectedValue = 10)

        Assert.Contains(AlunoNaTurma.Nome, impresso)
        Assert.Contains("2J", impresso)
    End Sub


    ''' <summary>Course 82001 of the class.</summary>
    Private Sub CursoDaTurma()
        Linha("curso", "pk_curso", "nome", Id, "Curso Vocacional H2")
        ' Links the fixture's class to course 82001.
        Executa("UPDATE turma SET fk_curso = @p0 WHERE pk_turma = @p1", Id, AlunoNaTurma.Id)
    End Sub

    <Fact>
    Public Sub EB170_imprime_o_certificado_do_aluno_com_os_modulos_concluidos()
        CursoDaTurma()
        ModuloAvaliado("14")
        ' Gives the student parents' names on the identification row, which shares the fixture's
        ' key.
        Executa("UPDATE identaluno SET pai = 'Pai H2', mae = 'Mãe H2' WHERE pk_identaluno = @p0", AlunoNaTurma.Id)

        Dim impresso = Texto(GetType(EB170))

        Assert.Contains(AlunoNaTurma.Nome, impresso)
        Assert.Contains("Curso Vocacional H2", impresso)
    End Sub


    ''' <summary>The session's school year runs from 15 Sep 2026 to 30 Jun 2027 (the dialogs' dates fall in it); put back when the test ends.</summary>
    Private Sub AnoDaSessao()
        Dim ano = SessionHelper.GetFromSession().AnoLectivo
        ' Snapshots the start of the 1st period and the end of the 3rd before they change; the
        ' closure below puts both back.
        Dim antes = (ano.Inicio1PGlobal, ano.Fim3PGlobal)
        ' The inserted dates (Oct and Nov 2026) fall between 15 Sep 2026 and 30 Jun 2027, so
        ' reports bounded by the year's dates include them.
        ano.Inicio1PGlobal = New Date(2026, 9, 15)
        ano.Fim3PGlobal = New Date(2027, 6, 30)
        _limpezaSessao.Add(Sub()
                               ano.Inicio1PGlobal = antes.Inicio1PGlobal
                               ano.Fim3PGlobal = antes.Fim3PGlobal
                           End Sub)
    End Sub

    <Fact>
    Public Sub EB182_imprime_a_falta_do_aluno_entre_as_datas()
        AnoDaSessao()
        DisciplinaDoAluno("Geografia H2")
        ' Unlike EB155, this absence is unjustified (False).
        Linha("faltaaluno", "pk_faltaaluno", "fk_matricula, fk_disciplina, data, tempos, justificada", Id, AlunoNaTurma.Id, Id, New Date(2026, 10, 5), 2, False)

        Dim impresso = Texto(GetType(EB182))

        Assert.Contains(AlunoNaTurma.Nome, impresso)
        Assert.Contains("Geografia H2", impresso)
    End Sub


    <Fact>
    Public Sub EB188_imprime_a_agenda_da_turma_entre_as_datas()
        AnoDaSessao()
        ' Start and end times are given as text; the agenda entry is dated 7 Oct 2026.
        Linha("agendaturma", "pk_agendaturma", "fk_turma, data, horainicio, horatermo, descricao", Id, AlunoNaTurma.Id, New Date(2026, 10, 7), "10:00", "10:50", "Visita de estudo H2")

        Assert.Contains("Visita de estudo H2", Texto(GetType(EB188)))
    End Sub


    <Fact>
    Public Sub EB199_imprime_a_ata_da_reuniao_com_os_encarregados_da_turma()
        ' The meeting is for aplicacao 2, on 14 Oct 2026 at 18:00, with minutes number 3.
        Linha("reuniaoencarregadoeducacao", "pk_reuniaoencarregadoeducacao", "aplicacao, fk_turma, data, numeroata, textoata, local", Id, 2, AlunoNaTurma.Id, New Date(2026, 10, 14, 18, 0, 0), 3, "Eleição do representante H2", "Sala 4")
        ' EB199 reads the chosen meeting from this shared field. The restore sets it back to 0,
        ' not to any earlier value.
        ReportingHelper.PK_ReuniaoEncarregadoEducacao = Id
        _limpezaSessao.Add(Sub() ReportingHelper.PK_ReuniaoEncarregadoEducacao = 0)

        Dim impresso = Texto(GetType(EB199))

        Assert.Contains(AlunoNaTurma.Nome, impresso)
        Assert.Contains("Eleição do representante H2", impresso)
    End Sub


    ''' <summary>Teacher 82001 teaching the student's subject to the class on Mondays at 10:00.</summary>
    Private Sub AulaDaProfessora(Optional sala As Integer = 0)
        DisciplinaDoAluno("Matemática H2")
        Linha("professor", "pk_professor", "nome, activo", Id, "Professora H2", True)
        ' 5 Oct 2026 is a Monday. Sala 0 means no room and stores DBNull. CObj gives both branches
        ' of If the type Object, so DBNull and Integer can be mixed.
        Linha("horario", "pk_horario", "dia, fk_disciplina, fk_turma, fk_professor, horainicio, horatermo, fk_sala", Id, New Date(2026, 10, 5), Id, AlunoNaTurma.Id, Id, "10:00", "10:50", If(sala = 0, CObj(DBNull.Value), sala))
    End Sub

    <Fact>
    Public Sub EB144a_imprime_as_aulas_sem_sumario_da_escola_escolhida()
        AnoDaSessao()
        EscolaDaTurma()
        ' Also sets the class's own fk_escola to 82001.
        Executa("UPDATE turma SET fk_escola = @p0 WHERE pk_turma = @p1", Id, AlunoNaTurma.Id)
        AulaDaProfessora()
        Dim escolas = Relatorio.ListaEscolasEscolhidas
        ' Replaces the session's chosen schools with a single entry for school 82001. The previous
        ' list is restored when the test ends.
        Relatorio.ListaEscolasEscolhidas = New List(Of InovarServices.DALDTOs.DTOEscolasAgrup) From {New InovarServices.DALDTOs.DTOEscolasAgrup With {.PK_EscolaAgrupamento = Id, .NomeEscola = "Escola H2"}}
        _limpezaSessao.Add(Sub() Relatorio.ListaEscolasEscolhidas = escolas)

        Dim impresso = Texto(GetType(EB144a))

        Assert.Contains("Professora H2", impresso)
        Assert.Contains("Escola H2", impresso)
    End Sub


    <Fact>
    Public Sub EB145_imprime_o_sumario_fora_da_hora_do_tipo_escolhido()
        AnoDaSessao()
        AulaDaProfessora()
        ' The kinds of punctuality are the dialog's fixed keys: 1 is "out of time".
        Linha("tiposumariopontualidade", "pk_tiposumariopontualidade", "designacao", 1, "Fora da hora")
        ' The summary links to schedule 82001 and teacher 82001 on the lesson date, with
        ' punctuality kind 1.
        Linha("sumario", "pk_sumario", "fk_horario, fk_professor, data, texto, numero, fk_tiposumariopontualidade", Id, Id, Id, New Date(2026, 10, 5), "Equações H2", 1, 1)

        ' Ticking chkFH selects punctuality kind 1, the kind given to the summary.
        Dim impresso = Texto(GetType(EB145), Sub(f) Descendentes(f).OfType(Of CheckBox)().Single(Function(c) c.Name = "chkFH").Checked = True)

        Assert.Contains("Professora H2", impresso)
        Assert.Contains("Equações H2", impresso)
    End Sub


    ''' <summary>The class is a 9th year (the last of the 3rd cycle, nomeanoescolar 82001) that the student concluded.</summary>
    Private Sub ConcluiuO9Ano()
        ' School year 82001 is given the third-cycle level, which the class then takes below.
        Linha("nomeanoescolar", "pk_nomeanoescolar", "designacao, fk_nivelensino, nomeabreviadoparaturma", Id, "9.º ano", CInt(NivelEnsino.TerceiroCiclo), "9.º")
        Executa("UPDATE turma SET fk_ano = @p0, fk_nivelensino = @p1 WHERE pk_turma = @p2", Id, CInt(NivelEnsino.TerceiroCiclo), AlunoNaTurma.Id)
        ' Sets the enrolment's situation to 4.
        Executa("UPDATE matricula SET fk_situacaodamatricula = 4 WHERE pk_matricula = @p0", AlunoNaTurma.Id)
    End Sub

    <Fact>
    Public Sub EB147_imprime_o_requerimento_do_aluno_que_concluiu_o_3_ciclo()
        ConcluiuO9Ano()

        Dim impresso = Texto(GetType(EB147))

        Assert.Contains(AlunoNaTurma.Nome, impresso)
        Assert.Contains("2026/2027", impresso)
    End Sub


    ''' <summary>Clicks the named button of the window.</summary>
    Private Shared Sub Carrega(janela As Form, botao As String)
        ' Single throws unless exactly one button carries that name. PerformClick then runs its
        ' click handler.
        Descendentes(janela).OfType(Of Button)().Single(Function(b) b.Name = botao).PerformClick()
    End Sub

    <Fact>
    Public Sub EB148_imprime_o_aluno_do_autocarro_escolhido()
        Linha("autocarroescolar", "pk_autocarroescolar", "codigo, designacao", Id, "A82", "Linha Norte H2")
        Linha("paragemautocarro", "pk_paragemautocarro", "codigo, designacao", Id, "P82", "Largo H2")
        ' Keyed on fk_matricula. Gives a morning time of 08:05 and bus and stop 82001 in the
        ' second pair of columns.
        Linha("matriculatransporte", "fk_matricula", "horariomanha, fk_autocarro2, fk_paragem2", AlunoNaTurma.Id, "08:05", Id, Id)

        ' The buses used this year come ticked: print them.
        Dim impresso = BotoesEB063AteEB163Tests.Texto(JanelaPrincipal.NovoBotao(GetType(EB148)), Sub(f) Carrega(f, "BtGravar"), GetType(JEscolherAutocarros))

        Assert.Contains(AlunoNaTurma.Nome, impresso)
        Assert.Contains("Largo H2", impresso)
    End Sub

    <Fact>
    Public Sub EB149_imprime_o_regime_alimentar_do_aluno_de_todas_as_turmas()
        ' Puts the class in the application's school before the all-classes choice is made.
        Executa("UPDATE turma SET fk_escola = @p0 WHERE pk_turma = @p1", ApplicationHelper.GetFromApplication().Escola.ID, AlunoNaTurma.Id)
        ' Sets lunch and snack regime 1 for the enrolment.
        Linha("refeicoesmatricula", "fk_matricula", "regimealmoco, regimelanche", AlunoNaTurma.Id, 1, 1)

        Dim impresso = BotoesEB063AteEB163Tests.Texto(JanelaPrincipal.NovoBotao(GetType(EB149)),
                                            Sub(f)
                                                ' Ticks all classes before pressing print, so the
                                                ' printout is not limited to one class.
                                                Descendentes(f).OfType(Of CheckBox)().Single(Function(c) c.Name = "ckbTodasAsTurmas").Checked = True
                                                Carrega(f, "btImprimir")
                                            End Sub, GetType(JEscolheTurmasRegimeAlimentar))

        Assert.Contains(AlunoNaTurma.Nome, impresso)
        Assert.Contains("almoço/lanche", impresso)
    End Sub


    <Fact>
    Public Sub EB168_imprime_os_acessos_do_perfil_escolhido()
        ' The profile belongs to aplicacao 1.
        Linha("perfildaaplicacao", "pk_perfildaaplicacao", "nome, fk_aplicacao", Id, "Perfil H2", 1)
        ' The host's menus hand their configurable screens to the access rules at its start (AcessoPorJanelaHelper.Initialize).
        Dim vm = AcessoPorJanelaHelper.GetFromAppState().AcessoMenuVM
        ' Keeps the current default accesses; the restore assigns that same reference back.
        Dim antes = vm.AcessosPorDefeito
        ' Replaces the default accesses with one configuration, "Pautas H2", which the printout is
        ' then expected to list.
        vm.GuardaAcessosPorDefeitoNoVMParaTransporte(New List(Of InovarServices.AcessoMenusAlunos.ConfiguracaoDeAcesso) From {
            New InovarServices.AcessoMenusAlunos.ConfiguracaoDeAcesso("Pautas H2", "Área Docente - Avaliação", "", True, True, True, False)})
        _limpezaSessao.Add(Sub() vm.AcessosPorDefeito = antes)

        Dim impresso = Texto(GetType(EB168),
                             Sub(f)
                                 For Each perfil In Descendentes(f).OfType(Of DataGridView)().Single(Function(g) g.Name = "DGConfig").Rows.Cast(Of DataGridViewRow)()
                                     ' Column 1 is ticked only on rows whose column 0 is "Perfil
                                     ' H2", and unticked on every other row, so only that profile
                                     ' is printed.
                                     perfil.Cells(1).Value = CStr(perfil.Cells(0).Value) = "Perfil H2"
                                 Next
                             End Sub)

        Assert.Contains("Perfil H2", impresso)
        Assert.Contains("Pautas H2", impresso)
    End Sub


    <Fact>
    Public Sub EB172_imprime_a_carga_horaria_das_disciplinas_do_curso_da_turma()
        CursoDaTurma()
        ' The course lasts 2 years.
        Executa("UPDATE curso SET duracao = 2 WHERE pk_curso = @p0", Id)
        ModuloAvaliado("14")
        ' Ties matrix 82001 to course 82001, because the hours report goes through the course's
        ' matrices.
        Executa("UPDATE matrizcurricular SET fk_curso = @p0 WHERE pk_matrizcurricular = @p0", Id)
        ' Module 82001 gets 36 hours in year 1 of the course.
        Linha("distribuicaomodulomatriz", "pk_distribuicaomodulomatriz", "fk_modulomatrizcurricular, ano, cargahoraria", Id, Id, 1, 36)

        Dim impresso = Texto(GetType(EB172))

        Assert.Contains("Eletricidade H2", impresso)
        Assert.Contains("36", impresso)
        Assert.Contains("2026/27", impresso)
    End Sub


    ''' <summary>Chooses, in the window's list of that name, the item whose key is the one given.</summary>
    Private Shared Sub Escolhe(janela As Form, lista As String, chave As Integer)
        Dim combo = Descendentes(janela).OfType(Of ComboBox)().Single(Function(c) c.Name = lista)
        ' Finds the item whose row value in the ValueMember column equals the key, compared as
        ' text so the column's type does not matter. For example, key 82001 matches the value
        ' "82001". First throws if no item matches.
        combo.SelectedIndex = Enumerable.Range(0, combo.Items.Count).First(Function(i) CStr(DirectCast(combo.Items(i), DataRowView).Row(combo.ValueMember)) = CStr(chave))
    End Sub

    <Fact>
    Public Sub EB177_imprime_o_calendario_de_reunioes_do_momento_escolhido()
        EscolaDaTurma()
        ' Sets the class's year to 13.
        Executa("UPDATE turma SET fk_ano = 13 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Linha("professor", "pk_professor", "nome, activo", Id, "Professora H2", True)
        Linha("calendariomomento", "pk_calendariomomento", "designacao, ordem", Id, "Reuniões intercalares H2", 1)
        ' Meeting in moment 82001 for the class, aplicacao 2, on 21 Oct 2026 from 17:30 to 18:30,
        ' chaired by teacher 82001.
        Linha("calendarioreunioes", "pk_calendarioreunioes", "fk_momento, fk_turma, aplicacao, data, horainicio, horatermo, fk_professorpresidente", Id, Id, AlunoNaTurma.Id, 2, New Date(2026, 10, 21), "17:30", "18:30", Id)

        Dim impresso = Texto(GetType(EB177), Sub(f) Escolhe(f, "cbxMomentos", Id))

        Assert.Contains("Escola H2", impresso)
        Assert.Contains("17:30", impresso)
    End Sub


    <Fact>
    Public Sub EB183_imprime_o_horario_da_sala_reservada_esta_semana()
        AnoDaSessao()
        Linha("sala", "pk_sala", "abreviatura", Id, "Lab H2")
        ' The reservation starts today, so it falls in the current week that EB183 shows.
        Linha("reservasala", "pk_reservasala", "fk_sala, datainicio, descricao", Id, Id, Today, "Reserva H2")
        ' Passing 82001 places the Monday lesson in room 82001.
        AulaDaProfessora(Id)

        Dim impresso = Texto(GetType(EB183),
                             Sub(f)
                                 Dim salas = Descendentes(f).OfType(Of CheckedListBox)().Single(Function(c) c.Name = "ListaSalas")
                                 ' Ticks the room whose first row column equals 82001. First
                                 ' throws if the list lacks that room.
                                 salas.SetItemChecked(Enumerable.Range(0, salas.Items.Count).First(Function(i) CStr(DirectCast(salas.Items(i), DataRowView).Row(0)) = CStr(Id)), True)
                             End Sub)

        Assert.Contains("Lab H2", impresso)
        ' "H2D" is the short subject name set by DisciplinaDoAluno.
        Assert.Contains("TT - H2D", impresso)
        Assert.Contains("Professora H2", impresso)
    End Sub


    ''' <summary>
    ''' The text of the file (PDF, or the sheets of a zipped Office file) that the button hands on the bus once its
    ''' own window (of the type given) is answered by the handler.
    ''' </summary>
    Private Shared Function TextoPelaJanela(tipo As Type, janela As Type, trata As Action(Of Form)) As String
        Dim impresso As New Impresso()
        ' Registers the receiver before the print so a file sent during it is not missed.
        InovarMais.Core.Bus.MessageBus.Instance.Register(impresso)
        Try
            AoAbrir(Function(f) janela.IsInstanceOfType(f), trata, Sub() JanelaPrincipal.NovoBotao(tipo).Print(False))
            ' The file may arrive after Print returns. The loop keeps pumping window messages
            ' every 10 ms, for up to 30 seconds, until a file is received.
            Dim relogio = Stopwatch.StartNew()
            While impresso.Ficheiro Is Nothing AndAlso relogio.Elapsed.TotalSeconds < 30
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
        Finally
            ' Unregistered in Finally so the receiver does not capture later tests' files.
            InovarMais.Core.Bus.MessageBus.Instance.Unregister(impresso)
        End Try
        Assert.True(impresso.Ficheiro IsNot Nothing, $"{tipo.Name}: sem ficheiro")
        ' Any file that is not a PDF is opened as a zip, and the text of all its entries is
        ' concatenated.
        If impresso.Extensao = ".pdf" Then Return Impresso.TextoDoPdf(impresso.Ficheiro)
        Using livro As New IO.Compression.ZipArchive(New IO.MemoryStream(impresso.Ficheiro))
            Return String.Concat(livro.Entries.Select(Function(e) New IO.StreamReader(e.Open()).ReadToEnd()))
        End Using
    End Function

    <Fact>
    Public Sub EB193_exporta_os_alunos_das_turmas_do_questionario_escolhido()
        Executa("UPDATE turma SET fk_escola = @p0 WHERE pk_turma = @p1", ApplicationHelper.GetFromApplication().Escola.ID, AlunoNaTurma.Id)
        ' Sets the enrolment's situation to 1.
        Executa("UPDATE matricula SET fk_situacaodamatricula = 1 WHERE pk_matricula = @p0", AlunoNaTurma.Id)
        Linha("caracterizacao_questionario", "id", "ano_letivo, nome", "H2Q", AlunoNaTurma.Ano, "Questionário H2")
        ' The class's extra-data rows are cleared both before and after the test, because the
        ' service call below writes them.
        Executa("DELETE FROM dadosextraturma WHERE fk_turma = @p0", AlunoNaTurma.Id)
        _limpeza.Add(Sub() Executa("DELETE FROM dadosextraturma WHERE fk_turma = @p0", AlunoNaTurma.Id))
        ' Points the class's characterization to questionnaire "H2Q", so that questionnaire lists
        ' the class.
        Call New InovarServices.DadosExtraTurmaService().Set(AlunoNaTurma.Id, New InovarDal.DataStructRegular.ConfigTurmaCaracterizacao With {.IdQuestionario = "H2Q"})

        Dim impresso = TextoPelaJanela(GetType(EB193), GetType(JEscolheQuestionarioETurmas),
                                       Sub(f)
                                           ' Selecting all classes and then pressing print answers
                                           ' the window that TextoPelaJanela waits for.
                                           Descendentes(f).OfType(Of CheckBox)().Single(Function(c) c.Name = "chkBoxSelecionarTodos").Checked = True
                                           Carrega(f, "btImprimir")
                                       End Sub)

        Assert.Contains(AlunoNaTurma.Nome, impresso)
    End Sub


    <Fact>
    Public Sub EB196_imprime_os_cargos_do_docente_escolhido()
        Linha("professor", "pk_professor", "nome, activo", Id, "Professora H2", True)
        Linha("actividadenaolectiva", "pk_actividadenaolectiva", "descricao", Id, "Coordenação H2")
        ' Keyed on fk_professor. The activity is recorded for the fixture's year.
        Linha("professoractividadenaolectiva", "fk_professor", "fk_actividadenaolectiva, anolectivo", Id, Id, AlunoNaTurma.Ano)
        Dim antes = Relatorio.FK_Professor
        ' EB196 prints the teacher chosen in the report selection; the previous choice is restored
        ' afterwards.
        Relatorio.FK_Professor = Id
        _limpezaSessao.Add(Sub() Relatorio.FK_Professor = antes)

        Dim impresso = Texto(GetType(EB196))

        Assert.Contains("Professora H2", impresso)
        Assert.Contains("Coordenação H2", impresso)
    End Sub


    ' ---- Rules and warnings ----

    ''' <summary>Puts the session's class choice back when the test ends.</summary>
    Private Sub GuardaSelecao()
        Dim r = Relatorio
        ' Snapshots the six class, student, enrolment and teacher fields, so tests can clear them
        ' freely.
        Dim antes = (r.FK_Turma, r.Turmas, r.FK_Aluno, r.FK_Matricula, r.Matriculas, r.FK_Professor)
        _limpezaSessao.Add(Sub()
                               r.FK_Turma = antes.FK_Turma : r.Turmas = antes.Turmas : r.FK_Aluno = antes.FK_Aluno
                               r.FK_Matricula = antes.FK_Matricula : r.Matriculas = antes.Matriculas : r.FK_Professor = antes.FK_Professor
                           End Sub)
    End Sub

    <Theory>
    <InlineData(GetType(EB153))>
    <InlineData(GetType(EB154))>
    <InlineData(GetType(EB155))>
    <InlineData(GetType(EB156))>
    <InlineData(GetType(EB158))>
    <InlineData(GetType(EB159))>
    <InlineData(GetType(EB182))>
    Public Sub Sem_turma_escolhida_avisa_e_nao_imprime(tipo As Type)
        GuardaSelecao()
        ' Clearing both the single class and the class list leaves no class chosen.
        Relatorio.FK_Turma = 0
        Relatorio.Turmas = New Dictionary(Of Integer, String)

        Assert.Contains("Não selecionou a turma.", Avisos(tipo))
    End Sub

    <Theory>
    <InlineData(GetType(EB153))>
    <InlineData(GetType(EB178b))>
    Public Sub Sem_disciplina_escolhida_avisa_e_nao_imprime(tipo As Type)
        ' No rows or choices are set up; Avisos answers the dialog with no choice.
        Assert.Contains("Não selecionou a disciplina.", Avisos(tipo))
    End Sub

    ''' <summary>Without a student, an enrolment or a teacher chosen, the reports of one person say so.</summary>
    <Theory>
    <InlineData(GetType(EB147), "Não selecionou o(a) aluno(a).")>
    <InlineData(GetType(EB167), "Não selecionou o(a) aluno(a).")>
    <InlineData(GetType(EB151), "Tem que selecionar o(s) aluno(s) e/ou a turma.")>
    <InlineData(GetType(EB196), "Selecione um docente")>
    Public Sub Sem_aluno_ou_docente_escolhido_avisa(tipo As Type, aviso As String)
        GuardaSelecao()
        ' Clears every person selection at once, so each report in the theory finds none of the
        ' selections it needs.
        Relatorio.FK_Turma = 0 : Relatorio.FK_Aluno = 0 : Relatorio.FK_Matricula = 0
        Relatorio.Matriculas = New Dictionary(Of Integer, Integer)
        Relatorio.FK_Professor = 0

        Assert.Contains(aviso, Avisos(tipo))
    End Sub

    ''' <summary>With nothing in the database for the selection (no proposals, lessons, absences, agenda or meeting), the reports say so and print nothing.</summary>
    <Theory>
    <InlineData(GetType(EB142))>
    <InlineData(GetType(EB143))>
    <InlineData(GetType(EB144a))>
    <InlineData(GetType(EB155))>
    <InlineData(GetType(EB182))>
    <InlineData(GetType(EB188))>
    <InlineData(GetType(EB199))>
    Public Sub Sem_registos_para_a_selecao_avisa_e_nao_imprime(tipo As Type)
        ' The year is set but no rows are inserted, so the selection has nothing to print.
        AnoDaSessao()

        Assert.Contains("Não existem registos para imprimir.", Avisos(tipo))
    End Sub

    <Fact>
    Public Sub EB167_modulo_com_nota_positiva_nao_esta_em_atraso()
        ' Grade 10 is not in arrears: unlike grade 7 in EB167_imprime_o_modulo_em_atraso_do_aluno,
        ' the report finds nothing.
        ModuloAvaliado("10")

        Assert.Contains("Não existem registos para imprimir.", Avisos(GetType(EB167)))
    End Sub

    ''' <summary>The options dialog refuses to print while an option it needs is left empty.</summary>
    <Theory>
    <InlineData(GetType(EB145), "Tem que selecionar pelo menos um tipo de pontualidade.")>
    <InlineData(GetType(EB153), "Tem que selecionar um módulo.")>
    <InlineData(GetType(EB158), "Tem que selecionar um mês.")>
    <InlineData(GetType(EB163), "Tem que selecionar uma escola.")>
    <InlineData(GetType(EB168), "Tem que selecionar pelo menos um perfil.")>
    <InlineData(GetType(EB177), "Selecione um momento.")>
    <InlineData(GetType(EB183), "Escolha pelo menos uma sala.")>
    Public Sub Opcao_por_escolher_no_dialogo_avisa(tipo As Type, aviso As String)
        AnoDaSessao()
        ' The subject exists, but Avisos passes no choice, so each dialog is saved with the option
        ' it needs still empty.
        DisciplinaDoAluno("Matemática H2")

        Assert.Contains(aviso, Avisos(tipo))
    End Sub

    <Fact>
    Public Sub EB183_semana_depois_do_fim_do_3_periodo_avisa()
        AnoDaSessao()
        ' Moves the end of the 3rd period to a week before today, after AnoDaSessao set it.
        ' AnoDaSessao's restore still puts back the value saved before either change.
        SessionHelper.GetFromSession().AnoLectivo.Fim3PGlobal = Today.AddDays(-7)

        Assert.Contains("A data de termo não pode ser maior que a do 3º período.", Avisos(GetType(EB183)))
    End Sub

    ''' <summary>The request needs the last year of the cycle concluded; the warning names the course of the student's class.</summary>
    <Theory>
    <InlineData(NivelEnsino.TerceiroCiclo, "Aluno(a) ainda não concluiu o 3º Ciclo do Ensino Básico.")>
    <InlineData(NivelEnsino.CEF, "Aluno(a) ainda não concluiu o CEF.")>
    Public Sub EB147_aluno_que_nao_concluiu_o_ciclo_avisa(nivel As NivelEnsino, aviso As String)
        Linha("nomeanoescolar", "pk_nomeanoescolar", "designacao, fk_nivelensino", Id, "9.º ano", CInt(nivel))
        ' The class takes the school year 82001 and the level from the theory, but the enrolment's
        ' situation is left as it is.
        Executa("UPDATE turma SET fk_ano = @p0, fk_nivelensino = @p1 WHERE pk_turma = @p2", Id, CInt(nivel), AlunoNaTurma.Id)

        ' AvisoDe captures the warning raised during the print; Assert.Equal requires the exact
        ' text.
        Assert.Equal(aviso, AvisoDe(Sub() JanelaPrincipal.NovoBotao(GetType(EB147)).Print(False)))
    End Sub

End Class
