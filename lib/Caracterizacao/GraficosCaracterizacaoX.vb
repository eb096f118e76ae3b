Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports Telerik.Reporting

Namespace PlanoDeTurma

    ''' <summary>
    ''' The characterisation in figures of several classes together (EB193b), regular and
    ''' vocational: for each active question of the questionnaire given, each answer given and how
    ''' many of the classes' students gave it (and the share).
    ''' </summary>
    Public Class GraficosCaracterizacaoXService

        Private ReadOnly _turmas As Dictionary(Of Integer, AppItem)
        Private ReadOnly _idQuestionario As String

        Public Sub New(turmas As Dictionary(Of Integer, AppItem), idQuestionario As String)
            _turmas = If(turmas, New Dictionary(Of Integer, AppItem))
            _idQuestionario = If(idQuestionario, "")
        End Sub

        ''' <summary>The report of the classes: parameters (report id, school year, classes, questionnaire, financing) and one row per question and answer.</summary>
        Public Function GenerateRptIsolado(anoLetivo As String, idRelatorio As String, nomeTurmas As String, turmaFinanciadaPoph As Boolean) As Report
            Dim ano = CInt(Val(Left(If(anoLetivo, ""), 4)))
            Dim questionario = New Caracterizacao.Config.ConfigService(ano).GetConfig().FirstOrDefault(Function(q) q.ID = _idQuestionario)
            Dim perguntas = If(questionario Is Nothing, New List(Of Caracterizacao.Config.Pergunta),
                               questionario.Perguntas.Where(Function(p) p.Ativo).OrderBy(Function(p) p.OrdemDaCategoria).ThenBy(Function(p) p.Ordem).ToList())
            ' The answers of each student, read from the characterisation of his kind of teaching.
            Dim respostasAlunos As New List(Of Dictionary(Of String, String))
            For Each grupo In _turmas.GroupBy(Function(t) t.Value <> AppItem.Ensino_Basico)
                Dim profissional = grupo.Key
                Dim processos = SQL.Q(BdItem.Inovar, "SELECT DISTINCT i.numeroprocesso FROM " & If(profissional, "profissional.matricula", "matricula") & " m " &
                                      "JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE m.fk_turma = ANY(@t) AND i.numeroprocesso IS NOT NULL",
                                      SQL.Parameter("t", grupo.Select(Function(t) t.Key).ToArray())).Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))).ToList()
                Dim respostas As New Caracterizacao.ViewLogic.CaraterizacaoTurma(SQL.GetConnectionString(BdItem.Dinamica), Nothing, Nothing, Nothing, Nothing, processos, ano,
                                                                               If(profissional, Caracterizacao.Helpers.TipoDeEnsino.Profissional, Caracterizacao.Helpers.TipoDeEnsino.PorDefinir), _idQuestionario)
                respostasAlunos.AddRange(processos.Select(Function(p) respostas.GetCaraterizacaoAluno(p)))
            Next
            Return GraficosCaracterizacaoService.Relatorio(idRelatorio, anoLetivo, "Caracterização das turmas " & nomeTurmas, nomeTurmas, questionario, perguntas,
                                                           respostasAlunos, turmaFinanciadaPoph)
        End Function

    End Class

End Namespace
