Imports System.Windows.Forms

''' <summary>
''' The professional reports (P001-P050, P068-P070): made as the start makes them for the professional bar, they print
''' the rows of the session's professional class and year that the fixture and each test put in the database.
''' </summary>
Public Class BotoesProfissionalP002AteP048Tests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()
    Private Const Nome As String = AlunoNaTurma.Nome, Id As Integer = AlunoNaTurma.Id

    Public Sub Dispose() Implements IDisposable.Dispose
        If _curso Then LimpaCurso()
        _turma.Dispose()
    End Sub

    ''' <summary>The button as the start makes it for the professional bar (or with its menu flags off, when it takes them).</summary>
    Public Shared Function Botao(tipo As Type) As IAmReportButton
        Dim barra = JanelaPrincipal.NomeBarraProfissional
        If tipo.GetConstructor({GetType(String)}) IsNot Nothing Then Return CType(Activator.CreateInstance(tipo, barra), IAmReportButton)
        If tipo.GetConstructor({GetType(String), GetType(Boolean)}) IsNot Nothing Then Return CType(Activator.CreateInstance(tipo, barra, False), IAmReportButton)
        If tipo.GetConstructor({GetType(Boolean), GetType(String), GetType(Boolean)}) IsNot Nothing Then Return CType(Activator.CreateInstance(tipo, False, barra, False), IAmReportButton)
        If tipo.GetConstructor({GetType(Boolean), GetType(String)}) IsNot Nothing Then Return CType(Activator.CreateInstance(tipo, False, barra), IAmReportButton)
        Return CType(Activator.CreateInstance(tipo, barra, tipo.Name), IAmReportButton)
    End Function

    ''' <summary>
    ''' The text of the file the button prints (to the bus, or to the downloads folder) with its dialog (of the type)
    ''' answered by its print button; a print made in the background is waited for. Any other
    ''' window that opens (a warning) is closed, its text kept for the failure.
    ''' </summary>
    ''' <summary>Seconds a print is waited for.</summary>
    Public Shared Espera As Integer = 30

    Public Shared Function Imprime(botao As IAmReportButton, dialogo As Type, Optional preenche As Action(Of Form) = Nothing) As String
        Dim impresso As New Impresso()
        Dim pasta = InovarMais.Core.Web.Downloads.DownloadFolder()
        For Each f In IO.Directory.GetFiles(pasta)
            IO.File.Delete(f)
        Next
        Dim avisos As New List(Of String)
        Dim falha As Exception = Nothing
        Dim vistas As New HashSet(Of Form)
        Dim cronometro = Stopwatch.StartNew()
        InovarMais.Core.Bus.MessageBus.Instance.Register(impresso)
        Using relogio As New Timer With {.Interval = 50}
            AddHandler relogio.Tick,
                Sub()
                    If cronometro.Elapsed.TotalSeconds > Espera Then
                        ' A dialog still open (its print refused) would hold the test: closed, the windows tell why.
                        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                            avisos.Add("aberta: " & f.GetType().Name)
                            f.Close()
                        Next
                        Return
                    End If
                    For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso Not vistas.Contains(x)).ToList()
                        vistas.Add(f)
                        If dialogo IsNot Nothing AndAlso dialogo.IsInstanceOfType(f) Then
                            ' Clicked from the dialog's own loop, so that the timer goes on closing what the click opens.
                            f.BeginInvoke(New Action(
                                Sub()
                                    Try
                                        If preenche IsNot Nothing Then preenche(f)
                                        Dim imprimir = Descendentes(f).OfType(Of Button)().FirstOrDefault(Function(b) {"BtImprimir", "btnSave", "btOk", "btnOK"}.Contains(b.Name))
                                        ' A dialog with no print button prints on the choice ticked in preenche.
                                        If Not f.IsDisposed AndAlso f.Visible AndAlso imprimir IsNot Nothing AndAlso imprimir.Visible Then imprimir.PerformClick()
                                    Catch ex As Exception
                                        falha = ex
                                        f.Close()
                                    End Try
                                End Sub))
                        Else
                            avisos.Add(f.GetType().Name & ": " & String.Join(" ", Descendentes(f).OfType(Of TextBoxBase)().Select(Function(x) x.Text)))
                            f.Close()
                        End If
                    Next
                End Sub
            relogio.Start()
            Try
                botao.Print(False)
                While impresso.Ficheiro Is Nothing AndAlso IO.Directory.GetFiles(pasta).Length = 0 AndAlso cronometro.Elapsed.TotalSeconds < Espera
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                End While
            Finally
                InovarMais.Core.Bus.MessageBus.Instance.Unregister(impresso)
            End Try
        End Using
        If falha IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(falha).Throw()
        Dim ficheiro = IO.Directory.GetFiles(pasta).FirstOrDefault()
        If ficheiro IsNot Nothing Then
            Try
                Return TextoDoFicheiro(IO.File.ReadAllBytes(ficheiro))
            Finally
                IO.File.Delete(ficheiro)
            End Try
        End If
        Assert.True(impresso.Ficheiro IsNot Nothing, "Nothing printed; windows: " & String.Join(" | ", avisos))
        Return TextoDoFicheiro(impresso.Ficheiro)
    End Function

    ''' <summary>A PDF's text, a zip's (workbook, archive) parts joined, or any other file's bytes as text.</summary>
    Public Shared Function TextoDoFicheiro(conteudo As Byte()) As String
        If conteudo.Length > 4 AndAlso Text.Encoding.ASCII.GetString(conteudo, 0, 4) = "%PDF" Then Return Impresso.TextoDoPdf(conteudo)
        If conteudo.Length > 2 AndAlso conteudo(0) = AscW("P"c) AndAlso conteudo(1) = AscW("K"c) Then
            Using zip As New IO.Compression.ZipArchive(New IO.MemoryStream(conteudo))
                Return String.Concat(zip.Entries.Select(Function(e)
                                                            Using ms As New IO.MemoryStream()
                                                                e.Open().CopyTo(ms)
                                                                Return TextoDoFicheiro(ms.ToArray())
                                                            End Using
                                                        End Function))
            End Using
        End If
        Return Text.Encoding.UTF8.GetString(conteudo)
    End Function

    Private Const Disciplina As String = "Programação Quitéria", Modulo As String = "Algoritmia Quitéria"
    Private _curso As Boolean

    ''' <summary>
    ''' The class's course as the course screen leaves it: one subject of one training component with one module,
    ''' offered to the class, and the class in the session's course slots.
    ''' </summary>
    Private Sub Curso()
        _curso = True
        ApagaCurso()
        Executa("INSERT INTO profissional.curso (pk_curso, designacao) VALUES (95001, 'Curso Técnico T5')")
        Executa("UPDATE profissional.turma SET fk_curso = 95001, anocurricular = 1 WHERE pk_turma = @p0", Id)
        Executa("INSERT INTO profissional.componenteformacao (pk_componenteformacao, descricao, ordem) VALUES (95001, 'Técnica', 3)")
        Executa("INSERT INTO profissional.disciplina (pk_disciplina, nomeextenso, sigla) VALUES (95001, @p0, 'PQ')", Disciplina)
        Executa("INSERT INTO profissional.matrizcurricular (pk_matrizcurricular, fk_componenteformacao, fk_disciplina, fk_curso, ordem, cargahoraria) VALUES (95001, 95001, 95001, 95001, 1, 100)")
        Executa("INSERT INTO profissional.distribuicaocurricular (pk_distribuicaocurricular, ano, fk_matrizcurricular, cargahoraria) VALUES (95001, 1, 95001, 100)")
        Executa("INSERT INTO profissional.ofertacurricular (pk_ofertacurricular, fk_distribuicaocurricular, fk_turma) VALUES (95001, 95001, @p0)", Id)
        Executa("INSERT INTO profissional.ofertaturno (pk_ofertaturno, fk_ofertacurricular, designacao) VALUES (95001, 95001, 'Turno')")
        Executa("INSERT INTO profissional.modulocurricular (pk_modulocurricular, codigo, designacao, fk_distribuicaocurricular, numero, cargahoraria) VALUES (95001, 'M1', @p0, 95001, 1, 30)", Modulo)
        Executa("INSERT INTO profissional.distribuicaomodulo (pk_distribuicaomodulo, fk_modulocurricular, fk_ofertacurricular, ordem) VALUES (95001, 95001, 95001, 1)")
        Dim sessao = SessionHelper.GetFromSession()
        With sessao.ReportProfissional
            .Cursos_IDTurma1 = Id
            .Cursos_AnoLectivo1 = sessao.AnoLectivoProfissional.AnoLectivoTexto
            .Cursos_AnoLectivo2 = ""
            .Cursos_AnoLectivo3 = ""
        End With
        sessao.Report.FK_Disciplina = 95001
        sessao.Report.FK_MatrizCurricular = 95001
        sessao.Report.Reporting_Nome_Disciplina = Disciplina
        ' The minutes of a lesson time per year, as the module's loading builds them for a school with its settings saved.
        Dim app = ApplicationHelper.GetFromApplication()
        _minutos = app.Config_profissional.ValorFormulaParaMinutosTempoLetivo
        app.Config_profissional.ValorFormulaParaMinutosTempoLetivo = New InovarProfissionalDAL.DAL.UtilService().ConstroiValorFormulaParaMinutosTempoLectivo(app.Escola.ID, app.Escola_Profissional.CodigoMISI)
    End Sub

    Private _minutos As Dictionary(Of Integer, Double)

    Private Shared Sub ApagaCurso()
        For Each t In {"distribuicaomodulo", "modulocurricular", "ofertaturno", "ofertacurricular", "distribuicaocurricular", "matrizcurricular", "disciplina", "componenteformacao", "curso"}
            Executa($"DELETE FROM profissional.{t} WHERE pk_{t} = 95001")
        Next
    End Sub

    Private Sub LimpaCurso()
        ApagaCurso()
        Dim sessao = SessionHelper.GetFromSession()
        With sessao.ReportProfissional
            .Cursos_IDTurma1 = 0
            .Cursos_AnoLectivo1 = Nothing
            .Cursos_AnoLectivo2 = Nothing
            .Cursos_AnoLectivo3 = Nothing
        End With
        With sessao.AnoLectivoProfissional
            .ID = 0
            .AnoLectivoInicio1Periodo = Nothing
            .AnoLectivoFim1Periodo = Nothing
            .AnoLectivoInicio2Periodo = Nothing
            .AnoLectivoFim2Periodo = Nothing
            .AnoLectivoInicio3Periodo = Nothing
            .AnoLectivoFim3Periodo = Nothing
        End With
        sessao.Report.FK_Disciplina = 0
        sessao.Report.FK_MatrizCurricular = 0
        sessao.Report.Reporting_Nome_Disciplina = Nothing
        ApplicationHelper.GetFromApplication().Config_profissional.ValorFormulaParaMinutosTempoLetivo = _minutos
    End Sub

    <Theory>
    <InlineData(GetType(P008), GetType(JEscolherDadosP008), Disciplina)>
    <InlineData(GetType(P042), GetType(JEscolherDadosP042), Nome)>
    Public Sub Botao_imprime_o_curso_da_turma(tipo As Type, dialogo As Type, esperado As String)
        Curso()
        Assert.Contains(esperado, Imprime(Botao(tipo), dialogo))
    End Sub

    ''' <summary>P042 printed again on the same button without the recovered absences no longer says they are included.</summary>
    <Fact>
    Public Sub P042_de_novo_sem_faltas_recuperadas_nao_as_anuncia()
        Curso()
        Dim b = Botao(GetType(P042))
        Assert.Contains("Com Faltas Recuperadas", Imprime(b, GetType(JEscolherDadosP042), Sub(f) Descendentes(f).OfType(Of CheckBox)().First(Function(c) c.Name = "chkFaltasRecuperadas").Checked = True))
        Assert.DoesNotContain("Com Faltas Recuperadas", Imprime(b, GetType(JEscolherDadosP042)))
    End Sub

    ''' <summary>The maps of the year's classes: the class the fixture made is printed under its name.</summary>
    <Theory>
    <InlineData(GetType(P029), Nothing)>
    <InlineData(GetType(P034), GetType(JEscolherDadosP034))>
    Public Sub Botao_imprime_a_turma_do_ano(tipo As Type, dialogo As Type)
        Executa("UPDATE profissional.turma SET designacao = 'TP Quitéria' WHERE pk_turma = @p0", Id)
        Assert.Contains("TP Quitéria", Imprime(Botao(tipo), dialogo))
    End Sub

    ''' <summary>P029 for a course director: the classes of courses the director does not run are left out.</summary>
    <Fact>
    Public Sub P029_do_diretor_de_curso_deixa_as_outras_turmas()
        Executa("UPDATE profissional.turma SET designacao = 'TP Quitéria' WHERE pk_turma = @p0", Id)
        Dim utilizador = SessionHelper.GetFromSession().User
        Dim turmas = utilizador.IDsTurmaDirectorCursoProfissional
        utilizador.IDsTurmaDirectorCursoProfissional = New List(Of Integer) From {Id + 1}
        Try
            Assert.DoesNotContain("TP Quitéria", Imprime(Botao(GetType(P029)), Nothing))
        Finally
            utilizador.IDsTurmaDirectorCursoProfissional = turmas
        End Try
    End Sub

    <Theory>
    <InlineData(GetType(P010))>
    <InlineData(GetType(P011))>
    Public Sub Botao_imprime_os_dados_dos_alunos_da_turma(tipo As Type)
        Assert.Contains(Nome, Impresso.TextoDe(Botao(tipo)))
    End Sub

    <Fact>
    Public Sub P015_descarrega_a_certidao_do_aluno()
        Assert.Contains(Nome, Impresso.TextoDe(Botao(GetType(P015))))
    End Sub

    <Theory>
    <InlineData(GetType(P004), GetType(JEscolherDadosP004))>
    <InlineData(GetType(P020), GetType(JEscolherDadosP020))>
    Public Sub Botao_imprime_o_aluno_da_turma_com_as_opcoes_do_dialogo(tipo As Type, dialogo As Type)
        Assert.Contains(Nome, Imprime(Botao(tipo), dialogo))
    End Sub

    ''' <summary>What each report checks before it opens its dialog or prints.</summary>
    <Theory>
    <InlineData(GetType(P002), "Não indicou o módulo")>
    <InlineData(GetType(P003c), "Não indicou a disciplina")>
    <InlineData(GetType(P014), "Não foi definido o início/termo dos períodos da turma")>
    <InlineData(GetType(P045), "Não seleccionou o cargo")>
    <InlineData(GetType(P046), "Não existem dados para imprimir")>
    Public Sub Botao_sem_a_escolha_que_precisa_avisa(tipo As Type, texto As String)
        Dim b = Botao(tipo)
        Assert.StartsWith(texto, AvisoDe(Sub() b.Print(False)))
    End Sub

    ''' <summary>Two subjects chosen, each with a make-up exam of its module in the season: each module's page names its own subject.</summary>
    <Fact>
    Public Sub P003c_nomeia_a_disciplina_de_cada_modulo()
        Curso()
        Executa("INSERT INTO profissional.linhamatricula (pk_linhamatricula, fk_matricula, fk_ofertaturno) VALUES (95001, @p0, 95001)", Id)
        Executa("INSERT INTO profissional.linhamatriculamodulo (pk_linhamatriculamodulo, fk_linhamatricula, fk_distribuicaomodulo, nota, datanota) VALUES (95001, 95001, 95001, '7', '2026-11-20')")
        Executa("INSERT INTO profissional.provarecuperacao (pk_provarecuperacao, fk_epocarecuperacao, fk_linhamatriculamodulo, fk_professor, nota, data) VALUES (95001, 1, 95001, 1, '11', '2027-01-15')")
        Dim sessao = SessionHelper.GetFromSession().ReportProfissional
        Dim escolhidas = sessao.Reporting_FK_Disciplina_EpocaRecuperacao
        sessao.Reporting_FK_Disciplina_EpocaRecuperacao = New List(Of Integer) From {1, 95001}
        Try
            Dim texto = Imprime(Botao(GetType(P003c)), Nothing)
            Assert.Contains("Programação e Sistemas de Informação", texto)
            Assert.Contains(Disciplina, texto)
        Finally
            sessao.Reporting_FK_Disciplina_EpocaRecuperacao = escolhidas
            Executa("DELETE FROM profissional.provarecuperacao WHERE pk_provarecuperacao = 95001")
            Executa("DELETE FROM profissional.linhamatriculamodulo WHERE pk_linhamatriculamodulo = 95001")
            Executa("DELETE FROM profissional.linhamatricula WHERE pk_linhamatricula = 95001")
        End Try
    End Sub

    <Fact>
    Public Sub P015_sem_aluno_escolhido_avisa()
        SessionHelper.GetFromSession().Report.FK_Aluno = 0
        Dim b = Botao(GetType(P015))
        Assert.StartsWith("Não existe nenhum aluno para Imprimir", AvisoDe(Sub() b.Print(False)))
    End Sub

    <Fact>
    Public Sub P011_turma_sem_alunos_avisa()
        Executa("DELETE FROM profissional.matricula WHERE pk_matricula = @p0", Id)
        Dim b = Botao(GetType(P011))
        Assert.StartsWith("Não existem dados para imprimir", AvisoDe(Sub() b.Print(False)))
    End Sub

    <Theory>
    <InlineData(GetType(P009), GetType(JEscolherDadosP009), Nome)>
    <InlineData(GetType(P036), GetType(JEscolherDadosP036), Nome)>
    <InlineData(GetType(P036b), GetType(JEscolherDadosP036), Nome)>
    <InlineData(GetType(P016), GetType(JEscolherDadosP016), "NomeTurma: TP")>
    Public Sub Botao_imprime_o_curso_da_turma_com_o_dialogo_respondido(tipo As Type, dialogo As Type, esperado As String)
        Curso()
        Assert.Contains(esperado, Imprime(Botao(tipo), dialogo))
    End Sub

    ''' <summary>P016 for a course whose name has an apostrophe: the name is printed as it is written.</summary>
    <Fact>
    Public Sub P016_imprime_o_nome_do_curso_com_apostrofo()
        Curso()
        Executa("UPDATE profissional.curso SET designacao = 'Curso d''Artes T5' WHERE pk_curso = 95001")
        Assert.Contains("NomeCurso: Curso d'Artes T5", Imprime(Botao(GetType(P016)), GetType(JEscolherDadosP016)))
    End Sub

    ''' <summary>Dialogs that print on the choice ticked (the selected subject, the selected student); printed without sending, PDF keeps the file.</summary>
    <Theory>
    <InlineData(GetType(P005), GetType(JEscolherDisciplina_Todas_SeleccionadaProfissional), "CkDisciplinaSeleccionada")>
    <InlineData(GetType(P035), GetType(JEscolherAluno_Todos_SeleccionadoProfissional), "CkbAlunoSeleccionado")>
    Public Sub Dialogo_imprime_a_escolha_marcada(tipo As Type, dialogo As Type, escolha As String)
        Curso()
        Dim b = Botao(tipo)
        Assert.Contains(Modulo, Imprime(b, dialogo, Sub(f) Descendentes(f).OfType(Of CheckBox)().First(Function(c) c.Name = escolha).Checked = True))
        Assert.NotNull(b.PDF)
    End Sub

    ''' <summary>P023 for a student with one placement contract (the shipped one): the contract's consultation is logged (RGPD).</summary>
    <Fact>
    Public Sub P023_contrato_do_aluno_regista_a_consulta()
        Dim q = Function(sql As String) InovarMais.Core.SQL.Q(InovarMais.Core.Shared.BdItem.Inovar, sql).Rows.Count
        Dim sessao = SessionHelper.GetFromSession().ReportProfissional
        sessao.Reporting_FK_MatriculaAlunoFCT = 1
        Try
            ComConsultas("P023", Sub(logs)
                                     Imprime(Botao(GetType(P023)), GetType(JEscolherDadosP023))
                                     Aguarda(10, Function() q(logs) > 0)
                                     Assert.Equal(1, q(logs))
                                 End Sub)
        Finally
            sessao.Reporting_FK_MatriculaAlunoFCT = 0
        End Try
    End Sub

    ''' <summary>P001, the general listing of the year's students: its consultation is logged (RGPD) naming the listed student.</summary>
    <Fact>
    Public Sub P001_listagem_regista_a_consulta_do_aluno()
        Dim q = Function(sql As String) InovarMais.Core.SQL.Q(InovarMais.Core.Shared.BdItem.Inovar, sql).Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))).ToArray()
        ComConsultas("P001", Sub(logs)
                                 Assert.Contains(Nome, Imprime(Botao(GetType(P001)), Nothing))
                                 ' The log's students are written after the log itself, so the wait is for the student.
                                 Dim alunos = $"SELECT identidade FROM rgpd_log_entidade WHERE NOT consultou AND fk_rgpd_log IN ({logs})"
                                 Aguarda(10, Function() q(alunos).Contains(Id))
                                 Assert.Contains(Id, q(alunos))
                             End Sub)
    End Sub

    ''' <summary>Runs the test with the report's consultation logs (RGPD) cleared before and after it (entities before their logs), giving it the query of the logs' keys.</summary>
    Private Shared Sub ComConsultas(relatorio As String, teste As Action(Of String))
        Dim logs = $"SELECT pk_rgpd_log FROM rgpd_log WHERE vista LIKE '{relatorio}-%'"
        Dim apaga = {$"DELETE FROM rgpd_log_entidade WHERE fk_rgpd_log IN ({logs})", $"DELETE FROM rgpd_log WHERE pk_rgpd_log IN ({logs})"}
        For Each c In apaga : Executa(c) : Next
        Try
            teste(logs)
        Finally
            For Each c In apaga : Executa(c) : Next
        End Try
    End Sub

    ''' <summary>P013: the print refused with every subject unticked, the subject ticked again prints it.</summary>
    <Fact>
    Public Sub P013_imprime_a_disciplina_marcada_de_novo_depois_do_aviso()
        Curso()
        ' The student enrolled in the course's subject, with a grade in its module.
        Executa("INSERT INTO profissional.linhamatricula (pk_linhamatricula, fk_matricula, fk_ofertaturno) VALUES (95001, @p0, 95001)", Id)
        Executa("INSERT INTO profissional.linhamatriculamodulo (pk_linhamatriculamodulo, fk_linhamatricula, fk_distribuicaomodulo, nota, datanota, equivalencia) VALUES (95001, 95001, 95001, '14', '2026-10-20', FALSE)")
        Try
            Dim texto = Imprime(Botao(GetType(P013)), GetType(JEscolherDadosP013ComDisciplinas),
                                Sub(f)
                                    Controlo(Of CheckBox)(f, "CkbApenasDisciplinas").Checked = True
                                    Dim linhas = Controlo(Of DataGridView)(f, "DGDisciplinas").Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).ToList()
                                    linhas.ForEach(Sub(r) r.Cells("dgtUsar").Value = False)
                                    Controlo(Of Button)(f, "BtImprimir").PerformClick()
                                    linhas.ForEach(Sub(r) r.Cells("dgtUsar").Value = True)
                                End Sub)
            Assert.Contains(Disciplina, texto)
        Finally
            Executa("DELETE FROM profissional.linhamatriculamodulo WHERE pk_linhamatriculamodulo = 95001")
            Executa("DELETE FROM profissional.linhamatricula WHERE pk_linhamatricula = 95001")
        End Try
    End Sub

    ''' <summary>P013 printed for two enrolments ticked, then again on the same button for one student: the second file is that student's alone.</summary>
    <Fact>
    Public Sub P013_de_novo_com_um_aluno_imprime_so_esse_aluno()
        Curso()
        ' Both students enrolled in the course's subject, with a grade in its module.
        Executa("INSERT INTO identaluno (pk_identaluno, nome, numeroprocesso) VALUES (95002, 'Rui Segundo T5', 95002)")
        Executa("INSERT INTO profissional.matricula (pk_matricula, fk_aluno, fk_turma, numeroordemturma) VALUES (95002, 95002, @p0, 2)", Id)
        For Each m In {Id, 95002}
            Executa("INSERT INTO profissional.linhamatricula (pk_linhamatricula, fk_matricula, fk_ofertaturno) VALUES (@p0, @p0, 95001)", m)
            Executa("INSERT INTO profissional.linhamatriculamodulo (pk_linhamatriculamodulo, fk_linhamatricula, fk_distribuicaomodulo, nota, datanota, equivalencia) VALUES (@p0, @p0, 95001, '14', '2026-10-20', FALSE)", m)
        Next
        Dim report = SessionHelper.GetFromSession().Report
        Dim soDisciplinas = Sub(f As Form) Controlo(Of CheckBox)(f, "CkbApenasDisciplinas").Checked = True
        Try
            Dim b = Botao(GetType(P013))
            report.Matriculas = New Dictionary(Of Integer, Integer) From {{Id, Id}, {95002, 95002}}
            Assert.Contains("Rui Segundo T5", Imprime(b, GetType(JEscolherDadosP013ComDisciplinas), soDisciplinas))
            report.Matriculas = New Dictionary(Of Integer, Integer) From {{Id, Id}}
            Dim texto = Imprime(b, GetType(JEscolherDadosP013ComDisciplinas), soDisciplinas)
            Assert.Contains(Nome, texto)
            Assert.DoesNotContain("Rui Segundo T5", texto)
        Finally
            Executa("DELETE FROM profissional.linhamatriculamodulo WHERE pk_linhamatriculamodulo IN (@p0, 95002)", Id)
            Executa("DELETE FROM profissional.linhamatricula WHERE pk_linhamatricula IN (@p0, 95002)", Id)
            Executa("DELETE FROM profissional.matricula WHERE pk_matricula = 95002")
            Executa("DELETE FROM identaluno WHERE pk_identaluno = 95002")
        End Try
    End Sub

    ''' <summary>The dialog answered with its defaults refuses (or finds nothing) and says why; the dialog stays open for the user.</summary>
    <Theory>
    <InlineData(GetType(P013), GetType(JEscolherDadosP013ComDisciplinas), "Não indicou o tipo de impressão")>
    <InlineData(GetType(P013DT), GetType(JEscolherDadosP013), "Não indicou o tipo de impressão")>
    <InlineData(GetType(P014b), GetType(JEscolherDadosP014b), "Não indicou o tipo de faltas")>
    <InlineData(GetType(P014c), GetType(JEscolherDadosP014c), "Não indicou o tipo de faltas")>
    <InlineData(GetType(P018), GetType(JListaAlunosTurmaProfissional), "Não existem alunos para imprimir")>
    <InlineData(GetType(P030), GetType(JEscolherDadosP030), "Não existem alunos para imprimir")>
    <InlineData(GetType(P031), GetType(JEscolherDadosP031), "Não existem alunos para imprimir")>
    <InlineData(GetType(P012), GetType(JEscolherDadosP012), "Não indicou o mês")>
    <InlineData(GetType(P023), GetType(JEscolherDadosP023), "Não indicou o aluno que pretende imprimir")>
    <InlineData(GetType(P028), GetType(JEscolherIntervaloDatasProfissional), "Não existem registos para imprimir")>
    <InlineData(GetType(P048), GetType(JEscolherDadosP048), "Não existem dados para imprimir")>
    Public Sub Dialogo_com_as_escolhas_por_omissao_avisa(tipo As Type, dialogo As Type, texto As String)
        Curso()
        ' The school year's periods, as the module's loading puts them in the session (the date pickers start at them).
        Vars.Variaveis.CarregaAnoLectivoProfissional()
        Espera = 3
        Try
            Imprime(Botao(tipo), dialogo)
            Assert.Fail("printed")
        Catch ex As Xunit.Sdk.TrueException
            Assert.Contains(texto, ex.Message)
        Finally
            Espera = 30
        End Try
    End Sub

End Class
