Imports System.Windows.Forms
Imports InovarMais.Core.Bus

''' <summary>The school transport pass request (EB151) and the instrument timetables of a week (EB224, EB226), through their dialogs.</summary>
Public Class BotoesPasseEscolarHorariosInstrumentosTests
    Implements IDisposable

    Private Const Id As Integer = 74001
    Private ReadOnly _turma As New AlunoNaTurma()
    Private _periodos As (Inicio1 As Date, Inicio3 As Date)?

    Public Sub Dispose() Implements IDisposable.Dispose
        Executa("DELETE FROM horario WHERE pk_horario BETWEEN 74000 AND 74999")
        Executa("DELETE FROM ligacaoprofessorturma WHERE fk_professor = @p0", Id)
        Executa("DELETE FROM ofertacurricular WHERE pk_ofertacurricular = @p0", Id)
        Executa("DELETE FROM matrizcurricular WHERE pk_matrizcurricular = @p0", Id)
        Executa("DELETE FROM disciplina WHERE pk_disciplina = @p0", Id)
        Executa("DELETE FROM professor WHERE pk_professor = @p0", Id)
        If _periodos.HasValue Then
            SessionHelper.GetFromSession().AnoLectivo.Inicio1PGlobal = _periodos.Value.Inicio1
            SessionHelper.GetFromSession().AnoLectivo.Inicio3PGlobal = _periodos.Value.Inicio3
        End If
        _turma.Dispose()
    End Sub

    ''' <summary>
    ''' Clicks the button (Print(False)), answers its dialog (the window that meets the condition) and reads and closes any
    ''' other window (warning, error, the preview of a PDF sent); returns the printed file's text (Nothing when none came within the seconds), and
    ''' the other windows' texts in avisos.
    ''' </summary>
    Private Shared Function ImprimeNoDialogo(botao As IAmReportButton, condicao As Func(Of Form, Boolean), responde As Action(Of Form),
                                             Optional ByRef avisos As String = Nothing, Optional segundos As Integer = 20) As String
        ' A file that an earlier test's background print still hands on is delivered before this one listens.
        Aguarda(1)
        Dim impresso As New Impresso()
        Dim textos As New List(Of String)
        Dim tratadas As New HashSet(Of Form)
        Dim mostrado As Byte() = Nothing
        Using relogio As New Timer With {.Interval = 50}
            AddHandler relogio.Tick,
                Sub()
                    For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso Not tratadas.Contains(x)).ToList()
                        tratadas.Add(f)
                        If condicao(f) Then
                            ' Answered from a timer of its own: a warning that the answer opens finds this one free.
                            Dim clique As New Timer With {.Interval = 10}
                            AddHandler clique.Tick, Sub()
                                                        clique.Stop()
                                                        Try
                                                            responde(f)
                                                        Catch ex As Exception
                                                            textos.Add(ex.ToString())
                                                        End Try
                                                        If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                                                    End Sub
                            clique.Start()
                        ElseIf TypeOf f Is JShowFile Then
                            ' A PDF sent to the user opens in the preview window, which keeps it in the session while open.
                            mostrado = SessionHelper.GetFromSession().FilePreview
                            f.Close()
                        Else
                            textos.Add(String.Join(" ", Descendentes(f).Where(Function(c) TypeOf c Is TextBox OrElse TypeOf c Is Label).Select(Function(c) c.Text)).Trim())
                            f.Close()
                        End If
                    Next
                End Sub
            relogio.Start()
            MessageBus.Instance.Register(impresso)
            Try
                botao.Print(False)
                Aguarda(segundos, Function() impresso.Ficheiro IsNot Nothing OrElse botao.PDF IsNot Nothing OrElse mostrado IsNot Nothing)
            Finally
                MessageBus.Instance.Unregister(impresso)
            End Try
        End Using
        avisos = If(textos.Count = 0, Nothing, String.Join(" | ", textos))
        Dim ficheiro = If(If(impresso.Ficheiro, botao.PDF), mostrado)
        Return If(ficheiro Is Nothing, Nothing, BotoesEB169AteEB231Tests.Texto(ficheiro))
    End Function

    ''' <summary>The pass request dialog: the rows ticked (by the student's name), the format (PDF, Word or none) and its print button.</summary>
    Private Shared Function Pedido(alunos As String(), formato As String) As Action(Of Form)
        Return Sub(f)
                   Dim dg = Descendentes(f).OfType(Of DataGridView)().Single(Function(c) c.Name = "DG")
                   For Each r As DataGridViewRow In dg.Rows
                       r.Cells("colSelect").Value = alunos.Contains(CStr(r.Cells("colNomeAluno").Value))
                   Next
                   For Each r In Descendentes(f).OfType(Of RadioButton)()
                       r.Checked = r.Name = formato
                   Next
                   CType(Descendentes(f).Single(Function(c) c.Name = "btImprimir"), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>The class's student ticked in the dialog, in PDF: the request prints his name.</summary>
    <Fact>
    Public Sub EB151_imprime_o_pedido_do_aluno_escolhido()
        Dim texto = ImprimeNoDialogo(JanelaPrincipal.NovoBotao(GetType(EB151)), Function(f) TypeOf f Is JOpcoesDeclaracaoPasseEscolar, Pedido({AlunoNaTurma.Nome}, "rbtPDF"))

        Assert.Contains(AlunoNaTurma.Nome, If(texto, "(sem ficheiro)"))
    End Sub

    ''' <summary>The dialog with no format chosen warns; with no student ticked it prints nothing.</summary>
    <Theory>
    <InlineData(True, Nothing, "Tem que selecionar um formato.")>
    <InlineData(False, "rbtPDF", Nothing)>
    Public Sub EB151_sem_formato_ou_sem_aluno_nao_imprime(comAluno As Boolean, formato As String, esperado As String)
        Dim aviso As String = Nothing
        Dim texto = ImprimeNoDialogo(JanelaPrincipal.NovoBotao(GetType(EB151)), Function(f) TypeOf f Is JOpcoesDeclaracaoPasseEscolar,
                                     Pedido(If(comAluno, {AlunoNaTurma.Nome}, {}), formato), aviso, 3)

        Assert.Null(texto)
        Assert.Equal(esperado, aviso)
    End Sub

    ''' <summary>
    ''' The class's instrument subject, with its teacher, and the student's lesson of it on the day given (dbo.horario.dia, a
    ''' date), from the timetable of the regular application (AplicacaoOrigem 2).
    ''' </summary>
    Private Sub AulaDeInstrumento(dia As Date)
        ' The session's terms as the start loads them from the school year (1st from 14 Sep 2026, 3rd from 12 Apr 2027).
        Dim ano = SessionHelper.GetFromSession().AnoLectivo
        _periodos = (ano.Inicio1PGlobal, ano.Inicio3PGlobal)
        ano.Inicio1PGlobal = #9/14/2026# : ano.Inicio3PGlobal = #4/12/2027#
        Executa("INSERT INTO professor (pk_professor, nome, fk_escola) VALUES (@p0, 'Docente Instrumento J4', 1)", Id)
        Executa("INSERT INTO disciplina (pk_disciplina, nome, nomeextenso) VALUES (@p0, 'Instrumento - Violino J4', 'Instrumento - Violino J4')", Id)
        Executa("INSERT INTO matrizcurricular (pk_matrizcurricular, fk_disciplina, ordem) VALUES (@p0, @p0, 1)", Id)
        Executa("INSERT INTO ofertacurricular (pk_ofertacurricular, fk_matrizcurricular, fk_turma) VALUES (@p0, @p0, @p1)", Id, AlunoNaTurma.Id)
        Executa("INSERT INTO ligacaoprofessorturma (fk_professor, fk_turma, fk_disciplina) VALUES (@p0, @p1, @p0)", Id, AlunoNaTurma.Id)
        Executa("INSERT INTO horario (pk_horario, aplicacaoorigem, dia, fk_actividadenaolectiva, fk_disciplina, fk_professor, fk_turma, horainicio, horatermo, listaalunos) " &
                "VALUES (@p0, 2, @p1, 0, @p0, @p0, @p2, '14:00', '14:45', @p3)", Id, dia, AlunoNaTurma.Id, $"[{AlunoNaTurma.Id}]")
    End Sub

    ''' <summary>The date dialog answered with the day (dd-MM-yyyy, the start's pt-PT culture).</summary>
    Private Shared Function Data(texto As String) As Action(Of Form)
        Return Sub(f)
                   Descendentes(f).Single(Function(c) c.Name = "txtData").Text = texto
                   CType(Descendentes(f).Single(Function(c) c.Name = "btnOK"), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>The week of Thursday 8 Oct 2026: the student's lesson on its Tuesday, with its instrument, teacher, weekday (in full or short) and hours.</summary>
    <Theory>
    <InlineData(GetType(EB224), "Terça-feira")>
    <InlineData(GetType(EB226), "Ter")>
    Public Sub Horario_de_instrumentos_imprime_a_aula_da_semana(tipo As Type, dia As String)
        AulaDeInstrumento(#10/6/2026#)

        Dim aviso As String = Nothing
        Dim texto = If(ImprimeNoDialogo(JanelaPrincipal.NovoBotao(tipo), Function(f) TypeOf f Is JInsereData, Data("08-10-2026"), aviso), "(sem ficheiro) " & aviso)

        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Violino J4", texto)
        Assert.Contains("Docente Instrumento J4", texto)
        Assert.Contains($"{dia} 14:00 - 14:45", texto)
    End Sub

    ''' <summary>A lesson of the week after the date given is not in that week's timetable: nothing to print.</summary>
    <Fact>
    Public Sub EB224_aula_de_outra_semana_avisa_que_nao_ha_registos()
        AulaDeInstrumento(#10/13/2026#)
        Dim botao = JanelaPrincipal.NovoBotao(GetType(EB224))
        Dim aviso As String = Nothing

        Assert.Null(ImprimeNoDialogo(botao, Function(f) TypeOf f Is JInsereData, Data("08-10-2026"), aviso, 3))
        Assert.Equal("Não existem registos para imprimir.", aviso)
    End Sub

End Class
