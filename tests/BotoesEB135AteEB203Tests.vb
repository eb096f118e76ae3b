Imports System.Windows.Forms
Imports InovarMais.Core.Bus

''' <summary>The report buttons EB135bDHW, EB135dWH, EB198, EB203 and EB203b, each through its own print path.</summary>
Public Class BotoesEB135AteEB203Tests
    Implements IDisposable

    ''' <summary>
    ''' The fixture's student and class, owned by this test class and disposed in Dispose when the
    ''' tests end.
    ''' </summary>
    Private ReadOnly _turma As New AlunoNaTurma()

    Public Sub Dispose() Implements IDisposable.Dispose
        _turma.Dispose()
    End Sub

    <Theory>
    <InlineData(GetType(EB203))>
    <InlineData(GetType(EB203b))>
    <InlineData(GetType(EB198))>
    Public Sub Botao_imprime_o_aluno_da_turma(tipo As Type)
        ' Delegates to the shared ImprimeCom helper with the fixture's student name as the text
        ' argument, just as the EB135 tests below pass the subject name they insert.
        BotoesEB003AteEB050Tests.ImprimeCom(tipo, AlunoNaTurma.Nome)
    End Sub

    ''' <summary>
    ''' A class of the 5th year in the data warehouse of the fixture's year, with the fixture's student graded 4
    ''' in one subject in the first period (the periods' dates and the grade bands are the shipped ones); the rows go at the end.
    ''' </summary>
    Private Shared Sub ComArmazem(acao As Action)
        ' Deletes the rows in child-to-parent order: grades, then enrolment, student, class
        ' subjects and class. No delete then removes a row that a remaining row still points at.
        Dim limpa = Sub()
                        Executa("DELETE FROM dw_nota WHERE id_matricula = 98001")
                        Executa("DELETE FROM dw_matricula WHERE id = 98001")
                        Executa("DELETE FROM dw_aluno WHERE id = 98001")
                        Executa("DELETE FROM dw_turma_disciplina WHERE id_turma = '98001'")
                        Executa("DELETE FROM dw_turma WHERE id = '98001'")
                    End Sub
        ' Also runs before the inserts, so rows with the fixed key 98001 left by an interrupted
        ' earlier run cannot make the inserts collide.
        limpa()
        Try
            ' The class's id_ano is 9, the same value as the enrolment's id_ano and as the report
            ' year that the EB135bDHW test sets in the session.
            Executa("INSERT INTO dw_turma (id, ano_letivo, nome, id_ano, tipo_ensino) VALUES ('98001', @p0, 'T8A', 9, 0)", AlunoNaTurma.Ano)
            Executa("INSERT INTO dw_turma_disciplina (id_turma, nome, sigla, ordem) VALUES ('98001', 'Fisica T8X', 'FT8', 1)")
            Executa("INSERT INTO dw_aluno (id, numero, nome, sexo) VALUES (98001, '98001', @p0, 'F')", AlunoNaTurma.Nome)
            ' The enrolment starts on 1 September of the fixture's year.
            Executa("INSERT INTO dw_matricula (id, id_aluno, id_turma, id_ano, data_inicio) VALUES (98001, 98001, '98001', 9, @p0)", New Date(AlunoNaTurma.Ano, 9, 1))
            ' Grade '4' is stored as text in period 1, which is the period that the rbt1Periodo
            ' radio button picks in the EB135bDHW test.
            Executa("INSERT INTO dw_nota (id_matricula, disciplina, sigla, periodo, valor) VALUES (98001, 'Fisica T8X', 'FT8', 1, '4')")
            acao()
        Finally
            ' Runs in Finally, so the rows are removed even when the action's assertions throw.
            limpa()
        End Try
    End Sub

    <Fact>
    Public Sub EB135bDHW_imprime_as_notas_do_ano_escolhido()
        Dim sessao = SessionHelper.GetFromSession()
        ' Saves the session's chosen report year before it is overwritten; the Finally below puts
        ' it back.
        Dim antes = sessao.Report.IDAnoEscolarRelatorioTurmas
        sessao.Report.IDAnoEscolarRelatorioTurmas = 9
        Try
            ' The extra action receives the options form and ticks the first-period radio button.
            ' First throws if the form has no radio button with that name.
            ComArmazem(Sub() BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB135bDHW), "Fisica T8X",
                                        Sub(f) Descendentes(f).OfType(Of RadioButton)().First(Function(r) r.Name = "rbt1Periodo").Checked = True))
        Finally
            sessao.Report.IDAnoEscolarRelatorioTurmas = antes
        End Try
    End Sub

    <Fact>
    Public Sub EB135dWH_imprime_as_notas_da_disciplina_escolhida()
        ComArmazem(Sub() BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB135dWH), "5º Fisica T8X",
                                    Sub(f)
                                        Dim lista = Descendentes(f).OfType(Of ListBox)().First(Function(l) l.Name = "lbDisciplinasDoGrupo")
                                        ' The subject is added to the group's list, and then the
                                        ' last item is selected, which is the one just added. For
                                        ' example, a list holding 2 items has Count 3 after the
                                        ' add, so index 2 is selected.
                                        lista.Items.Add("Fisica T8X")
                                        lista.SetSelected(lista.Items.Count - 1, True)
                                        ' Ticks the first cell of the first row of grid "dg".
                                        ' Rows(0) throws if the grid has no rows.
                                        Descendentes(f).OfType(Of DataGridView)().First(Function(g) g.Name = "dg").Rows(0).Cells(0).Value = True
                                    End Sub))
    End Sub

End Class
