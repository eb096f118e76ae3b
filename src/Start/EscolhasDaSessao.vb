' The start's part of the host's screens that chose, before a bar's button ran, what the button reads from the
' session besides the class and the student (which the main window picks): the teacher, the class's subject, the
' teacher's support group, the professional subject's module, the recovery season's subject and module, the class
' council's meeting notice, the host company and its protocol, the professional class's minutes, and its PAP and
' FCT students and companies; the subject's shift, the teacher's post, the interim assessment moment, the guardians'
' meeting, the minutes of departments and other structures, the support records, the years of the textbooks and of
' the end-of-term reports, and the chosen student's internship and vocational course. Each is a plain list from the
' database; a choice sets the session as the host's screen did, and the main window fills its bars again.
Imports InovarServices.DALDTOs
Imports Prof = InovarProfissionalDAL.DAL

''' <summary>
''' Lista builds each list, and its handler writes straight into SessionHelper, ReportingHelper or
''' the professional report. The main window calls Turma and Aluno. Every refill goes through
''' Preenche, which runs the handler with Nothing, so a stale choice never survives a change of
''' class, student or parent list.
''' </summary>
Public Class EscolhasDaSessao
    Inherits FlowLayoutPanel

    ''' <summary>An entry of a list: the text shown and the row it stands for.</summary>
    Private Class Opcao
        ''' <summary>
        ''' Texto is what the list shows through ToString; Valor is what the handler receives, a
        ''' DTO, a key or a list of classes depending on the list.
        ''' </summary>
        Public Texto As String
        Public Valor As Object
        Public Overrides Function ToString() As String
            Return Texto
        End Function
    End Class

    ''' <summary>
    ''' The main window's callback; it runs after each user choice, never after a refill by
    ''' Preenche.
    ''' </summary>
    Private ReadOnly _mudou As Action
    ''' <summary>
    ''' Each combo's handler, kept so that Preenche can reset the session value after refilling; the
    ''' checked list for textbook years is not in it.
    ''' </summary>
    Private ReadOnly _listas As New Dictionary(Of ComboBox, Action(Of Object))
    ''' <summary>
    ''' True while Preenche swaps the items, so the SelectedIndexChanged that Clear raises neither
    ''' runs a handler nor calls _mudou.
    ''' </summary>
    Private _enchendo As Boolean
    ''' <summary>
    ''' The last class given to Turma. Handlers that read PK_Turma from it belong to lists that stay
    ''' empty without a class, so they only get a value when it is set.
    ''' </summary>
    Private _turma As DTOTurmas
    Private ReadOnly _docente, _disciplina, _grupoApoio, _modulo, _disciplinaRecuperacao, _moduloRecuperacao, _convocatoria, _empresa, _protocolo,
        _ataTurma, _ataCurso, _alunoPAP, _alunoFCT, _empresaFCT, _protocoloFCT, _turno, _cargo, _momentoIntercalar, _reuniaoEE, _ataDepartamento, _ataOutras,
        _apoio, _anoRelatorioFinal, _estagioCEF, _cursoVocacional As ComboBox
    Private ReadOnly _anosManuais As CheckedListBox

    ''' <summary>The lists, filled with what does not depend on the class; mudou runs after each choice.</summary>
    Public Sub New(mudou As Action)
        _mudou = mudou
        FlowDirection = FlowDirection.TopDown
        WrapContents = False
        AutoScroll = True
        _docente = Lista("Docente", AddressOf EscolheuDocente)
        _disciplina = Lista("Disciplina da turma", AddressOf EscolheuDisciplina)
        _grupoApoio = Lista("Grupo de apoio do docente", AddressOf EscolheuGrupoApoio)
        ' If(v, 0) turns a cleared choice (Nothing) into key 0; the same pattern is used by every
        ' list whose value is a key.
        _modulo = Lista("Módulo da disciplina (profissional)", Sub(v) SessionHelper.GetFromSession().ReportProfissional.Reporting_FK_Modulo_Aval_Classificacoes = If(v, 0))
        _disciplinaRecuperacao = Lista("Disciplina da época de recuperação", AddressOf EscolheuDisciplinaRecuperacao)
        _moduloRecuperacao = Lista("Módulo da época de recuperação", Sub(v) SessionHelper.GetFromSession().ReportProfissional.Reporting_FK_Modulo_EpocaRecuperacao = If(v, 0))
        _convocatoria = Lista("Convocatória do conselho de turma", AddressOf EscolheuConvocatoria)
        _empresa = Lista("Empresa de estágio", AddressOf EscolheuEmpresa)
        _protocolo = Lista("Protocolo da empresa", Sub(v) SessionHelper.GetFromSession().Report.FK_EmpresaProtocolo = If(v, 0))
        _ataTurma = Lista("Ata do conselho de turma (profissional)", AddressOf EscolheuAtaTurma)
        _ataCurso = Lista("Ata do conselho de curso (profissional)", AddressOf EscolheuAtaCurso)
        _alunoPAP = Lista("Aluno da PAP", AddressOf EscolheuAlunoPAP)
        _alunoFCT = Lista("Aluno da FCT", AddressOf EscolheuAlunoFCT)
        _empresaFCT = Lista("Empresa da FCT", AddressOf EscolheuEmpresaFCT)
        _protocoloFCT = Lista("Protocolo da empresa da FCT", Sub(v) SessionHelper.GetFromSession().ReportProfissional.Reporting_FK_ProtocoloEmpresaSeleccionada = If(v, 0))
        _turno = Lista("Turno da disciplina", AddressOf EscolheuTurno)
        _cargo = Lista("Cargo do docente (profissional)", AddressOf EscolheuCargo)
        _momentoIntercalar = Lista("Momento de avaliação intercalar (profissional)", AddressOf EscolheuMomentoIntercalar)
        _reuniaoEE = Lista("Reunião com os encarregados de educação", Sub(v) ReportingHelper.PK_ReuniaoEncarregadoEducacao = If(v, 0))
        _ataDepartamento = Lista("Ata de departamento", AddressOf EscolheuAtaDepartamento)
        _ataOutras = Lista("Ata de outra estrutura", AddressOf EscolheuAtaOutras)
        ' CType on Nothing yields Nothing, so clearing the list clears the selected support
        ' record.
        _apoio = Lista("Aluno com ficha de apoio", Sub(v) ReportingHelper.AlunosSeleccionadoRelatoriosApoio = CType(v, DtoApoiosImpressoes))
        ' The session receives the (year key, year name) pairs of the ticked entries, in list
        ' order.
        _anosManuais = ListaMultipla("Anos dos manuais escolares", Sub(l) SessionHelper.GetFromSession().Report.AnosManuaisEscolares = l.Cast(Of KeyValuePair(Of Integer, String)).ToList())
        _anoRelatorioFinal = Lista("Ano escolar do relatório final de período (todas as suas turmas)", AddressOf EscolheuAnoRelatorioFinal)
        _estagioCEF = Lista("Estágio do aluno (CEF)", Sub(v) SessionHelper.GetFromSession().Report.FK_MatriculaAlunoECT = If(v, 0))
        _cursoVocacional = Lista("Curso vocacional do aluno", Sub(v) SessionHelper.GetFromSession().Report.IDCursoSelecionadoHabilitacoesDoVocacional = If(v, 0))

        ' Read once for the lists that do not depend on the class; they are not refilled later.
        Dim app = ApplicationHelper.GetFromApplication(), sessao = SessionHelper.GetFromSession()
        Preenche(_docente, New InovarServices.EnsinoBasico.ProfessorService().DaListaProfessores(app.Escola.ID).Select(Function(p) Item(p.Nome, p)))
        ' The active recovery season of the professional school year; its key alone selects the
        ' subjects offered below.
        Dim epoca = New Prof.ProvasRecuperacaoService().DaEpocaRecuperacaoActiva(app.Escola.ID, sessao.AnoLectivoProfissional.AnoLectivoInteiro)
        Preenche(_disciplinaRecuperacao, New Prof.ProvasRecuperacaoService().DaListaDisciplinasProvasRecuperacaoWeb(epoca.PK_EpocaRecuperacao).Select(Function(d) Item(d._NomeDisciplina, d)))
        ' Every firm, ordered by name, with its key as value; the protocol list follows the firm
        ' chosen here.
        Preenche(_empresa, New InovarDal.DALENSINOBASICO.EmpresaCollection().OrderByAsc(InovarDal.DALENSINOBASICO.Empresa.Columns.DesignacaoSocial).Load().GetList().
                            Select(Function(e) Item(e.DesignacaoSocial, e.Pk_Empresa)))
        Preenche(_empresaFCT, New Prof.EmpresaService().DaListaEmpresas(app.Escola.ID).Select(Function(e) Item(e.DesignacaoSocial, e.PK_Empresa)))
        Preenche(_cargo, New InovarServices.EnsinoBasico.ProfessorService().Get_ListaActividadesNaoLectivas().Select(Function(c) Item(c.Value, c)))
        ' Each minute is shown as "<structure>: ata n.º <number> de <date as dd-MM-yyyy>" and
        ' carries pk_ata; the other-structures list below is built the same way.
        Preenche(_ataDepartamento, InovarMais.Core.SQL.Q(BdItem.Inovar, "SELECT a.pk_ata, a.numero, a.data, d.designacao FROM ata a JOIN departamento d ON d.pk_departamento = a.fk_departamento ORDER BY a.data").Rows.Cast(Of DataRow)().
                                    Select(Function(r) Item($"{r("designacao")}: ata n.º {r("numero")} de {r("data"):dd-MM-yyyy}", CInt(r("pk_ata")))))
        Preenche(_ataOutras, InovarMais.Core.SQL.Q(BdItem.Inovar, "SELECT a.pk_ata, a.numero, a.data, e.designacao FROM ata a JOIN estruturaata e ON e.pk_estruturaata = a.fk_estruturaata ORDER BY a.data").Rows.Cast(Of DataRow)().
                                    Select(Function(r) Item($"{r("designacao")}: ata n.º {r("numero")} de {r("data"):dd-MM-yyyy}", CInt(r("pk_ata")))))
        ' The school years of the classes the user may choose, as the main window's selector lists them: the textbooks'
        ' years (regular), and the years of the end-of-term reports, each with all its classes.
        Dim turmas = New InovarServices.GLOBAL_.TurmaService().DaListaTurmasParaUtilizador(app.Escola.ID, sessao.AnoLectivo.Inteiro, sessao.AnoLectivoProfissional.AnoLectivoInteiro, sessao.User.ID, 0,
                                                                                         True, False, False, False, False, app.Config_profissional.AnoCurricular123)
        ' Classes grouped by FK_Ano; each group is the list of that year's classes, and its first
        ' class supplies the year's name and key.
        Dim anos = turmas.GroupBy(Function(t) t.FK_Ano).Select(Function(g) g.ToList())
        ' Professional years are left out of the textbook years; each entry's value is the pair
        ' (FK_Ano, year name).
        _anosManuais.Items.AddRange(anos.Where(Function(g) g(0).ModalidadeEnsino_ <> ModalidadeDeEnsino.Profissional).
                                    Select(Function(g) Item(g(0).AnoEscolar, New KeyValuePair(Of Integer, String)(g(0).FK_Ano, g(0).AnoEscolar))).ToArray())
        ' Every year, professional included, with the whole list of its classes as value for
        ' EscolheuAnoRelatorioFinal.
        Preenche(_anoRelatorioFinal, anos.Select(Function(g) Item(g(0).AnoEscolar, g)))
        ' No class yet: the class lists and, through Aluno(Nothing), the student lists start empty
        ' and their session values reset.
        Turma(Nothing)
    End Sub

    Private Function Lista(titulo As String, escolheu As Action(Of Object)) As ComboBox
        ' DropDownList lets the user pick only listed entries; the title doubles as the control's
        ' Name.
        Dim combo As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 380, .Name = titulo}
        Controls.Add(New Label() With {.Text = titulo, .AutoSize = True})
        Controls.Add(combo)
        ' Registered before any fill, since Preenche looks the handler up here and a combo not
        ' made by Lista would make that lookup throw.
        _listas(combo) = escolheu
        AddHandler combo.SelectedIndexChanged,
            Sub()
                If _enchendo Then Return
                ' A cleared selection gives Nothing through the ?. operator, which handlers treat
                ' as no choice.
                escolheu(CType(combo.SelectedItem, Opcao)?.Valor)
                ' The handler runs first, so the main window sees the session already updated when
                ' it refills its bars.
                _mudou()
            End Sub
        Return combo
    End Function

    ''' <summary>A list of which several entries are ticked; escolheu gets the values of those ticked.</summary>
    Private Function ListaMultipla(titulo As String, escolheu As Action(Of List(Of Object))) As CheckedListBox
        Dim lista As New CheckedListBox() With {.Width = 380, .Height = 60, .Name = titulo, .CheckOnClick = True}
        Controls.Add(New Label() With {.Text = titulo, .AutoSize = True})
        Controls.Add(lista)
        AddHandler lista.ItemCheck,
            Sub(s, e)
                ' ItemCheck fires before the state changes, so the toggled entry takes e.NewValue
                ' and the others their current state. E.g. with A ticked, ticking B (index 1)
                ' gives [A, B], and unticking A gives [].
                escolheu(Enumerable.Range(0, lista.Items.Count).Where(Function(i) If(i = e.Index, e.NewValue = System.Windows.Forms.CheckState.Checked, lista.GetItemChecked(i))).
                         Select(Function(i) CType(lista.Items(i), Opcao).Valor).ToList())
                _mudou()
            End Sub
        Return lista
    End Function

    Private Shared Function Item(texto As String, valor As Object) As Opcao
        Return New Opcao With {.Texto = texto, .Valor = valor}
    End Function

    ''' <summary>The list gets the entries, none chosen: the session forgets the choice it held.</summary>
    Private Sub Preenche(combo As ComboBox, itens As IEnumerable(Of Opcao))
        ' The flag guards only the item swap; it is cleared before the handler is called with
        ' Nothing.
        _enchendo = True
        combo.Items.Clear()
        combo.Items.AddRange(itens.ToArray())
        _enchendo = False
        ' Resetting through the handler can cascade: EscolheuEmpresa(Nothing) refills _protocolo,
        ' which in turn resets FK_EmpresaProtocolo. _mudou is not called from here.
        _listas(combo)(Nothing)
    End Sub

    Private Shared Function Linhas(bd As BdItem, comando As String, valor As Integer) As IEnumerable(Of DataRow)
        ' The command must name its one integer parameter @v.
        Return InovarMais.Core.SQL.Q(bd, comando, InovarMais.Core.SQL.Parameter("v", valor)).Rows.Cast(Of DataRow)()
    End Function

    ''' <summary>The class chosen in the main window (Nothing for none or several): the lists of the class are filled again.</summary>
    Public Sub Turma(turma As DTOTurmas)
        _turma = turma
        ' With no class, pk is 0 and both flags are False, so every class list below is filled
        ' empty (or with what a key of 0 returns).
        Dim pk = If(turma Is Nothing, 0, turma.PK_Turma)
        Dim profissional = turma IsNot Nothing AndAlso turma.ModalidadeEnsino_ = ModalidadeDeEnsino.Profissional
        Dim regular = turma IsNot Nothing AndAlso Not profissional
        Dim vazia = Enumerable.Empty(Of Opcao)()
        If profissional Then
            ' Professional and regular subjects come from different services as different DTO
            ' types; EscolheuDisciplina tells them apart by type.
            Preenche(_disciplina, New Prof.TurmaService().DaListaDisciplinasTurma(pk).Select(Function(d) Item(d.NomeExtenso, d)))
        Else
            Preenche(_disciplina, If(regular, New InovarServices.EnsinoBasico.TurmaService().DaListaDisciplinasTurma(pk).Select(Function(d) Item(d.Disciplina, d)), vazia))
        End If
        ' Regular classes only: each link row of the class loads its minute, shown as "Ata n.º
        ' <number> de <date>" with the minute's key.
        Preenche(_convocatoria, If(regular, New InovarDal.DALENSINOBASICO.EquipaPedagogicaActasTurmaCollection().Where(InovarDal.DALENSINOBASICO.EquipaPedagogicaActasTurma.Columns.Fk_Turma, pk).Load().GetList().
                                    Select(Function(x) New InovarDal.DALENSINOBASICO.EquipaPedagogicaActa(x.Fk_EquipaPedagogicaActas)).
                                    Select(Function(a) Item($"Ata n.º {a.NumeroAta} de {a.Data:dd-MM-yyyy}", a.Pk_EquipaPedagogicaActas)), vazia))
        Preenche(_ataTurma, If(profissional, New Prof.EquipaPedagogicaActasTurmaCollection().Where(Prof.EquipaPedagogicaActasTurma.Columns.Fk_Turma, pk).Load().GetList().
                                    Select(Function(x) New Prof.EquipaPedagogicaActa(x.Fk_EquipaPedagogicaActas)).
                                    Select(Function(a) Item($"Ata n.º {a.Numero} de {a.Data:dd-MM-yyyy}", a.Pk_EquipaPedagogicaActa)), vazia))
        ' Not gated on the kind of class: it lists the course minutes of the course that the
        ' professional database holds for this class key.
        Preenche(_ataCurso, Linhas(BdItem.Profissional, "SELECT pk_actasdireccaocurso, numero, data FROM actasdireccaocurso WHERE fk_curso = (SELECT fk_curso FROM turma WHERE pk_turma = @v) ORDER BY data", pk).
                                    Select(Function(r) Item($"Ata n.º {r("numero")} de {r("data"):dd-MM-yyyy}", CInt(r("pk_actasdireccaocurso")))))
        Dim pap = If(profissional, New Prof.TurmaService().DaListaAlunosPAP(pk), New List(Of InovarProfissionalDAL.DALDTOs.DTOAlunosPAP))
        ' The whole PAP list goes into the session as well as into the combo; it is an empty list,
        ' not Nothing, when the class is not professional.
        SessionHelper.GetFromSession().ReportProfissional.Reporting_ListaMatriculaAlunoPAP_MenuSumarios = pap
        Preenche(_alunoPAP, pap.Select(Function(a) Item(a.Nome, a)))
        Dim fct = If(profissional, New Prof.TurmaService().DaListaAlunosFCT(pk, True), New List(Of InovarProfissionalDAL.DALDTOs.DTOAlunosFCT))
        Dim todos As New Dictionary(Of Integer, Integer)
        ' Every FCT student is mapped to this class; a student listed twice keeps one entry with
        ' the same value.
        fct.ForEach(Sub(a) todos(a.FK_Aluno) = pk)
        SessionHelper.GetFromSession().ReportProfissional.Reporting_FK_AlunosFK_TurmasFCTEmpresas = todos
        Preenche(_alunoFCT, fct.Select(Function(a) Item(a.Nome, a)))
        ' Only professional classes have interim moments, built from the class's assessment
        ' settings.
        Preenche(_momentoIntercalar, If(profissional, MomentosIntercalares(pk), vazia))
        Preenche(_reuniaoEE, If(regular, Linhas(BdItem.Inovar, "SELECT pk_reuniaoencarregadoeducacao, data FROM reuniaoencarregadoeducacao WHERE fk_turma = @v ORDER BY data", pk).
                                    Select(Function(r) Item($"Reunião de {r("data"):dd-MM-yyyy}", CInt(r("pk_reuniaoencarregadoeducacao")))), vazia))
        ' The support records (fichaapoio) of the class's students, through the support group of the record's teacher and
        ' subject: the list that the support screen printed whole, and the student chosen in it.
        Dim apoios = If(regular, Linhas(BdItem.Inovar, "SELECT f.pk_fichaapoio, a.pk_identaluno, a.nome, t.pk_turma, t.designacao, coalesce(n.designacao, '') AS ano, " &
                                        "coalesce(d.nomeextenso, '') AS disciplina, ai.grupo FROM fichaapoio f " &
                                        "JOIN apoioindividual ai ON ai.fk_professor = f.fk_professorapoio AND ai.fk_disciplina = f.fk_disciplina " &
                                        "JOIN apoioindividualaluno aa ON aa.fk_apoioindividual = ai.pk_apoioindividual JOIN matricula m ON m.pk_matricula = aa.fk_matricula " &
                                        "JOIN turma t ON t.pk_turma = m.fk_turma AND t.anolectivo = ai.anolectivo JOIN identaluno a ON a.pk_identaluno = m.fk_aluno " &
                                        "LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano LEFT JOIN disciplina d ON d.pk_disciplina = f.fk_disciplina " &
                                        "WHERE m.fk_turma = @v ORDER BY a.nome, d.nomeextenso", pk).
                                Select(Function(r) New DtoApoiosImpressoes With {.pk_FichaApoio = CInt(r("pk_fichaapoio")), .idAluno = CInt(r("pk_identaluno")), .nomeAluno = CStr(r("nome")),
                                    .id_Turma = CInt(r("pk_turma")), .turma = CStr(r("designacao")), .ano = CStr(r("ano")), .nomeDisciplina = CStr(r("disciplina")), .grupo = CStr(r("grupo"))}).ToList(),
                            New List(Of DtoApoiosImpressoes))
        ' The whole list of the class's support records goes to ReportingHelper; the combo offers
        ' each as "student - subject" to pick one.
        ReportingHelper.ListaRelatoriosApoio = apoios
        Preenche(_apoio, apoios.Select(Function(a) Item(a.nomeAluno & " - " & a.nomeDisciplina, a)))
        ' A new class always clears the student lists, since the student chosen before belongs to
        ' the old class.
        Aluno(Nothing)
    End Sub

    ''' <summary>The student chosen in the main window (Nothing for none): the lists of the student are filled again.</summary>
    Public Sub Aluno(aluno As DTOAlunoDaTurmaEDisciplina)
        ' The student lists are filled only for a student of a class that is not professional.
        Dim regular = aluno IsNot Nothing AndAlso _turma IsNot Nothing AndAlso _turma.ModalidadeEnsino_ <> ModalidadeDeEnsino.Profissional
        ' The student's internships for this enrolment, shown by firm, with the internship Id as
        ' value.
        Preenche(_estagioCEF, If(regular, New InovarServices.EnsinoBasico.Vocacional.EstagioService().GetMatriculaEstagio(aluno.FK_Matricula).Select(Function(e) Item(e.Empresa, e.Id)),
                                 Enumerable.Empty(Of Opcao)()))
        Preenche(_cursoVocacional, If(regular, New InovarServices.EnsinoBasico.HabilitacaoService().GetHabilitacao(aluno.PK_Aluno).Select(Function(h) Item(h.Curso, h.FK_Curso)),
                                      Enumerable.Empty(Of Opcao)()))
    End Sub

    ''' <summary>
    ''' The interim assessment moments of a professional class: one for each term whose interim end its evaluation
    ''' settings give, from the term's start; each knows them all (the list its sheet's dialog offers).
    ''' </summary>
    Private Shared Function MomentosIntercalares(pkTurma As Integer) As IEnumerable(Of Opcao)
        Dim c = New InovarServices.DadosExtraTurmaProfissionalService().Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(pkTurma)
        ' Only terms whose interim end falls after the year 2000 become moments. E.g. if only
        ' terms 1 and 2 qualify, the list has keys 1 and 2, described "Intercalar do 1.º período"
        ' and "Intercalar do 2.º período".
        Dim momentos = {Tuple.Create(1, c.Inicio1P, c.Intercalar1P), Tuple.Create(2, c.Inicio2P, c.Intercalar2P), Tuple.Create(3, c.Inicio3P, c.Intercalar3P)}.
            Where(Function(m) m.Item3.Year > 2000).Select(Function(m) New DTOMomentoAvalIntercalar With {._PKMomentoAvaliacao = m.Item1, ._DescricaoMomento = $"Intercalar do {m.Item1}.º período",
                ._DataInicio = m.Item2, ._DataFim = m.Item3, ._MomentoBasePeriodo = m.Item1, ._RegistoDeMomentoBasePeriodo = True}).ToList()
        ' Every moment refers to the same shared list, itself included.
        momentos.ForEach(Sub(m) m._ListaMomentosAvalParaSelecAluno = momentos)
        Return momentos.Select(Function(m) Item(m._DescricaoMomento, m))
    End Function

    Private Sub EscolheuDocente(v As Object)
        Dim r = SessionHelper.GetFromSession().Report
        Dim p = CType(v, DTOProfessores)
        ' A cleared teacher resets key, name and the one-entry Professores dictionary to 0, "" and
        ' an empty dictionary.
        r.FK_Professor = If(p Is Nothing, 0, p.PK_Professor)
        r.Nome_Professor = If(p Is Nothing, "", p.Nome)
        r.Professores = If(p Is Nothing, New Dictionary(Of Integer, String), New Dictionary(Of Integer, String) From {{p.PK_Professor, p.Nome}})
        ' The teacher's support subjects and groups for the current school year; the refill resets
        ' the group choice through EscolheuGrupoApoio(Nothing).
        Preenche(_grupoApoio, If(p Is Nothing, Enumerable.Empty(Of Opcao)(),
                                 New ProfessorServiceNovoLayout().DaListaDisciplinasAulasApoioIndividuaisProfessor(p.PK_Professor, SessionHelper.GetFromSession().AnoLectivo.Inteiro).
                                 Select(Function(g) Item(g.disciplina & " - " & g.grupo, g))))
    End Sub

    ''' <summary>A subject of the class, regular or professional: the subject, its curricular offer and matrix; the modules of a professional one.</summary>
    Private Sub EscolheuDisciplina(v As Object)
        Dim sessao = SessionHelper.GetFromSession(), r = sessao.Report
        ' All stay 0 or "" when v is Nothing, so a cleared list writes zeros into every field
        ' below.
        Dim id = 0, nome = "", oferta = 0, matriz = 0, tipo = 0, grupo = 0
        If TypeOf v Is DTODisciplinasTurma Then
            Dim d = CType(v, DTODisciplinasTurma)
            id = d.PK_Disciplina : nome = d.Disciplina : oferta = d.FK_OfertaCurricular : tipo = d.IDTipo : grupo = d.Fk_GrupoOpcaoDisciplinar
            ' For a regular subject, the curriculum matrix is looked up from the class and the
            ' subject.
            matriz = New TurmaServiceNovoLayout().DaPKMatrizCurricular(_turma.PK_Turma, id)
        ElseIf v IsNot Nothing Then
            Dim d = CType(v, InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma)
            id = d.Pk_Disciplina : nome = d.NomeExtenso : oferta = d.Pk_OfertaCurricular
            Dim rp = sessao.ReportProfissional
            ' For a professional subject, the matrix comes from the course subjects of the three
            ' classes that TurmaProfissional stored; it is the default value when no subject
            ' matches.
            matriz = New Prof.CursoService().PreencheDisciplinasCursoDisponivel(rp.Cursos_IDTurma1, rp.Cursos_IDTurma2, rp.Cursos_IDTurma3).
                Where(Function(c) c.Fk_Disciplina = id).Select(Function(c) c.IDMatrizCurricular).FirstOrDefault()
        End If
        r.FK_Disciplina = id
        r.Reporting_Nome_Disciplina = nome
        ' The subject list is reset and then holds only this subject, or stays empty when the
        ' choice is cleared.
        r.ResetDisciplinas()
        If id <> 0 Then r.AddDisciplina(id, 0, nome, 0)
        r.FK_OfertaCurricular = oferta
        r.FK_MatrizCurricular = matriz
        r.IdTipoDisciplina = tipo
        r.FK_GrupoOpcaoDisciplinar = grupo
        sessao.ReportProfissional.Reporting_FK_Disciplina_ParaFaltas = id
        r.FK_MatrizCurricular_MenuEA = matriz
        Dim app = ApplicationHelper.GetFromApplication()
        ' A professional subject, as the class's curriculum menu and its schedule screen left it: the subject, and its modules' schedule.
        Dim dp = TryCast(v, InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma)
        ReportingHelper.Reporting_DtoDisciplina_MenuTurmasCurriculos = dp
        ' Only for a professional subject: the first schedule entry whose FK_Disciplina equals the
        ' chosen subject, or Nothing.
        Dim cronograma = If(dp Is Nothing, Nothing, New Prof.ModuloService().DaCronogramaDisciplinas(_turma.PK_Turma, app.Escola.ID, sessao.AnoLectivoProfissional.AnoLectivoInteiro,
                            UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo(), sessao.AnoLectivoProfissional.AnoLectivoInicio1Periodo.ToShortDateString(),
                            app.Config_profissional.SumariosPorHoraInicioFim, False).FirstOrDefault(Function(c) c.FK_Disciplina = id))
        With sessao.ReportProfissional
            ' Without a matching schedule entry these fall back to an empty module list and empty
            ' names, never Nothing.
            .Reporting_Cronograma_ListaModulos = If(cronograma?.Lista_Modulos, New List(Of InovarProfissionalDAL.DALDTOs.DTOCronogramaModulo))
            .Reporting_Cronograma_Nome_Disciplina = If(cronograma?.Nome_Disciplina, "")
            .Reporting_Cronograma_Nome_Docente = If(cronograma?.Professores_Turma, "")
        End With
        ' Shifts are read from the Inovar database for regular subjects and the Profissional one
        ' for professional subjects. They are labelled by position, so keys 41 and 57 show as
        ' "Turno 1" and "Turno 2".
        Preenche(_turno, Linhas(If(dp Is Nothing, BdItem.Inovar, BdItem.Profissional), "SELECT pk_ofertaturno FROM ofertaturno WHERE fk_ofertacurricular = @v ORDER BY pk_ofertaturno", oferta).
                             Select(Function(t, i) Item("Turno " & (i + 1), CInt(t("pk_ofertaturno")))))
        ' Modules only for a professional subject, shown as "code - name" with the module key.
        Preenche(_modulo, If(TypeOf v Is InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma,
                             New Prof.MatriculaService().DaModulosTurmaDisciplina(_turma.PK_Turma, id, app.Config_profissional.ConfigOrdemNAturalModulos, app.Escola.ID).Rows.Cast(Of DataRow)().
                                 Select(Function(m) Item(m("Codigo") & " - " & m("Designacao"), CInt(m("Pk_ModuloCurricular")))),
                             Enumerable.Empty(Of Opcao)()))
    End Sub

    ''' <summary>A shift of the subject: the teacher's shift, and the shifts whose students the teacher's reports list.</summary>
    Private Sub EscolheuTurno(v As Object)
        Dim r = SessionHelper.GetFromSession().Report
        r.FK_OfertaTurno = If(v, 0)
        ' No shift leaves IDsOfertaTurnoProfessor as Nothing rather than an empty list; a shift
        ' gives a one-key list.
        r.IDsOfertaTurnoProfessor = If(v Is Nothing, Nothing, New List(Of Integer) From {CInt(v)})
    End Sub

    Private Sub EscolheuCargo(v As Object)
        Dim rp = SessionHelper.GetFromSession().ReportProfissional
        ' The value is a boxed (key, name) pair; a cleared choice becomes (0, "").
        Dim c = If(v, New KeyValuePair(Of Integer, String)(0, ""))
        rp.Reporting_IDCargo_Professor_Profissional = c.Key
        rp.Reporting_Nome_CargoProfessor_Profissional = c.Value
    End Sub

    Private Sub EscolheuMomentoIntercalar(v As Object)
        Dim rp = SessionHelper.GetFromSession().ReportProfissional
        Dim m = CType(v, DTOMomentoAvalIntercalar)
        rp.Reporting_MomentoAvaliacaoIntercalar = m
        ' The key is kept as text: "" for none, "2" for the 2nd term's moment.
        rp.Reporting_PK_MomentoAvaliacaoIntercalar = If(m Is Nothing, "", CStr(m._PKMomentoAvaliacao))
    End Sub

    Private Sub EscolheuAtaDepartamento(v As Object)
        ReportingHelper.IDAtaDepartamento = If(v, 0)
        ' The Word permission is copied from the school settings on every choice, cleared or not;
        ' the other minutes handlers do the same.
        ReportingHelper.AtaDepartamentoCanUseWord = ApplicationHelper.GetFromApplication().Config.PermiteImpressaoWord
    End Sub

    Private Sub EscolheuAtaOutras(v As Object)
        ReportingHelper.IDAtaOutras = If(v, 0)
        ReportingHelper.AtaOutrasCanUseWord = ApplicationHelper.GetFromApplication().Config.PermiteImpressaoWord
    End Sub

    ''' <summary>A school year: it and every class of it, for its end-of-term reports.</summary>
    Private Sub EscolheuAnoRelatorioFinal(v As Object)
        Dim r = SessionHelper.GetFromSession().Report
        Dim turmas = If(CType(v, List(Of DTOTurmas)), New List(Of DTOTurmas))
        ' The year comes from the first class of the list, or 0 when none is chosen.
        r.IDAnoEscolarRelatorioTurmas = turmas.Select(Function(t) t.FK_Ano).FirstOrDefault()
        r.ListaTurmasRelatorioFinalDePeriodoTurma = turmas
    End Sub

    Private Sub EscolheuGrupoApoio(v As Object)
        Dim r = SessionHelper.GetFromSession().Report
        Dim g = CType(v, DTODisciplinaAnoApoioIndividual)
        r.Reporting_Nome_Grupo_Apoio = If(g Is Nothing, "", g.grupo)
        ' A cleared group only blanks the group name; FK_Disciplina and its name keep their last
        ' values.
        If g Is Nothing Then Return
        r.FK_Disciplina = g.idDisciplina
        r.Reporting_Nome_Disciplina = g.disciplina
    End Sub

    ''' <summary>A subject of the active recovery season (the keys of the subjects of its name): the subject, and its modules there.</summary>
    Private Sub EscolheuDisciplinaRecuperacao(v As Object)
        Dim sessao = SessionHelper.GetFromSession(), app = ApplicationHelper.GetFromApplication()
        Dim d = CType(v, InovarProfissionalDAL.DALDTOs.DTODisciplinaEpocaRecuperacao)
        ' The list of keys of the subjects that share the chosen name; empty when cleared.
        Dim disciplinas = If(d Is Nothing, New List(Of Integer), d._LPKsDisciplina)
        sessao.ReportProfissional.Reporting_FK_Disciplina_EpocaRecuperacao = disciplinas
        If d IsNot Nothing Then
            ' The first key becomes the session's subject; this assumes the season lists at least
            ' one key for each subject name.
            sessao.Report.FK_Disciplina = disciplinas.First()
            sessao.Report.Reporting_Nome_Disciplina = d._NomeDisciplina
        End If
        ' The recovery modules for every key of the subject, shown by name with their module id.
        Preenche(_moduloRecuperacao, If(d Is Nothing, Enumerable.Empty(Of Opcao)(),
            New InovarServices.GLOBAL_.Profissional.ProfissionalProvasRecuperacaoService().DaListaModulosProvaRecuperacao(sessao.AnoLectivoProfissional.AnoLectivoInteiro, disciplinas, app.Escola.ID).
                Tables(0).Rows.Cast(Of DataRow)().Select(Function(m) Item(CStr(m("Modulo")), CInt(m("IDModulo"))))))
    End Sub

    Private Sub EscolheuConvocatoria(v As Object)
        ReportingHelper.PK_EquipaPedagogicaActa = If(v, 0)
        ReportingHelper.EquipaPedagogicaActaCanUseWork = ApplicationHelper.GetFromApplication().Config.PermiteImpressaoWord
    End Sub

    Private Sub EscolheuEmpresa(v As Object)
        SessionHelper.GetFromSession().Report.FK_Empresa = If(v, 0)
        ' A cleared firm queries with key 0; the protocol choice is reset by the refill either
        ' way.
        Preenche(_protocolo, Linhas(BdItem.Inovar, "SELECT pk_protocoloestagio, titulo FROM protocoloestagio WHERE fk_empresa = @v ORDER BY titulo", If(v, 0)).
                                Select(Function(p) Item(CStr(p("titulo")), CInt(p("pk_protocoloestagio")))))
    End Sub

    Private Sub EscolheuAtaTurma(v As Object)
        Dim rp = SessionHelper.GetFromSession().ReportProfissional
        rp.Reporting_Actas_IDActaSeleccionadaDT = If(v, 0)
        ' True only while a class minute is chosen.
        rp.Reporting_Actas_ActaDireccaoTurma = v IsNot Nothing
        rp.Reporting_Actas_ActaDireccaoTurmaCanUseWord = ApplicationHelper.GetFromApplication().Config.PermiteImpressaoWord
    End Sub

    Private Sub EscolheuAtaCurso(v As Object)
        Dim rp = SessionHelper.GetFromSession().ReportProfissional
        rp.Reporting_Actas_IDActaSeleccionadaDC = If(v, 0)
        ' Sets the same Word flag as EscolheuAtaTurma; there is no separate one for course
        ' minutes.
        rp.Reporting_Actas_ActaDireccaoTurmaCanUseWord = ApplicationHelper.GetFromApplication().Config.PermiteImpressaoWord
    End Sub

    Private Sub EscolheuAlunoPAP(v As Object)
        Dim rp = SessionHelper.GetFromSession().ReportProfissional
        Dim a = CType(v, InovarProfissionalDAL.DALDTOs.DTOAlunosPAP)
        rp.Reporting_MatriculaAlunoPAP_MenuSumarios = a
        ' A cleared student resets the enrolment key, name and process number to 0, "" and 0.
        rp.Reporting_FK_MatriculaAlunoPAP = If(a Is Nothing, 0, a.PK_MatriculaAlunoPAP)
        rp.Reporting_NomeAluno_MatriculaAlunoPAP = If(a Is Nothing, "", a.Nome)
        rp.Reporting_ProcessoAluno_MatriculaAlunoPAP = If(a Is Nothing, 0, a.Processo)
    End Sub

    Private Sub EscolheuAlunoFCT(v As Object)
        Dim rp = SessionHelper.GetFromSession().ReportProfissional
        Dim a = CType(v, InovarProfissionalDAL.DALDTOs.DTOAlunosFCT)
        rp.Reporting_MatriculaAlunoFCT_MenuSumarios = a
        rp.Reporting_MatriculaAlunoFCT_MenuAssiduidade = a
        rp.Reporting_FK_MatriculaAlunoFCT = If(a Is Nothing, 0, a.PK_MatriculaAlunoFCT)
        ' The chosen student is mapped to the current class; Nothing when the choice is cleared.
        rp.Reporting_FK_Aluno_FK_TurmaFCTEmpresas = If(a Is Nothing, Nothing, New Dictionary(Of Integer, Integer) From {{a.FK_Aluno, _turma.PK_Turma}})
    End Sub

    Private Sub EscolheuEmpresaFCT(v As Object)
        SessionHelper.GetFromSession().ReportProfissional.Reporting_FK_EmpresaSeleccionada = If(v, 0)
        ' Protocol rows are grouped by protocol key, so each protocol shows once, labelled with
        ' the contract of its first row.
        Preenche(_protocoloFCT, If(v Is Nothing, New List(Of InovarProfissionalDAL.DALDTOs.DTOProtocoloEmpresa), New Prof.EmpresaService().DaListaProtocolosEmpresa(CInt(v))).
                                   GroupBy(Function(p) p.PK_Protocolo).Select(Function(p) Item(p.First().Contrato, p.Key)))
    End Sub

    ''' <summary>
    ''' A professional class chosen in the main window, as the host's professional screens left it: the classes and
    ''' school years of its course offer, its curricular year and the class of the grade sheets. Its students, from the
    ''' professional enrolments.
    ''' </summary>
    Public Shared Function TurmaProfissional(turma As DTOTurmas) As List(Of DTOAlunoDaTurmaEDisciplina)
        Dim servico As New Prof.TurmaService()
        ' The three classes of the class's course; indexes 0 to 2 below assume the service returns
        ' at least three.
        Dim turmas = servico.DaLista3TurmasCurso(turma.PK_Turma, ApplicationHelper.GetFromApplication().Escola.ID)
        ' The course's start year is the part before "/" of DaAnoInicioFimCurso. A start N gives
        ' the school years N/N+1, N+1/N+2 and N+2/N+3.
        Dim inicio = CInt(servico.DaAnoInicioFimCurso(turma.PK_Turma).Split("/"c)(0))
        With SessionHelper.GetFromSession().ReportProfissional
            .Cursos_IDTurma1 = turmas(0) : .Cursos_AnoLectivo1 = inicio & "/" & (inicio + 1)
            .Cursos_IDTurma2 = turmas(1) : .Cursos_AnoLectivo2 = (inicio + 1) & "/" & (inicio + 2)
            .Cursos_IDTurma3 = turmas(2) : .Cursos_AnoLectivo3 = (inicio + 2) & "/" & (inicio + 3)
            ' The year key is stored as text, as the professional screens read it.
            .NomeAnoDoProfissional = CStr(turma.FK_Ano)
            .FKTurma_ParaPautasP014 = turma.PK_Turma
        End With
        ' The class's professional enrolments, mapped to the type the main window lists, with this
        ' class as FK_Turma.
        Return servico.DaListaAlunosTurma(turma.PK_Turma).Select(Function(a) New DTOAlunoDaTurmaEDisciplina With {
            .PK_Aluno = a.FK_Aluno, .FK_Matricula = a.IDMatricula, .FK_Turma = turma.PK_Turma, .NomeAluno = a.NomeAluno}).ToList()
    End Function

End Class
