Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports Telerik.Reporting

Namespace PlanoDeTurma

    ''' <summary>
    ''' The characterisation of one class in figures (CT3): for each active question of the class's
    ''' questionnaire, each answer given and how many of the class's students gave it (and the share).
    ''' </summary>
    Public Class GraficosCaracterizacaoService

        ''' <summary>
        ''' Class key used to read the enrolled students.
        ''' </summary>
        Private ReadOnly _idTurma As Integer
        ''' <summary>
        ''' Any application other than Ensino_Basico is treated as vocational teaching below.
        ''' </summary>
        Private ReadOnly _app As AppItem
        ''' <summary>
        ''' Supplies the class's questionnaire id and may be Nothing.
        ''' </summary>
        Private ReadOnly _config As InovarDal.DataStructRegular.ConfigTurmaCaracterizacao

        Public Sub New(idTurma As Integer, app As AppItem, config As InovarDal.DataStructRegular.ConfigTurmaCaracterizacao)
            _idTurma = idTurma
            _app = app
            _config = config
        End Sub

        ''' <summary>The report of the class: parameters (report id, school year, class, questionnaire, financing) and one row per question and answer.</summary>
        Public Function GenerateRptIsolado(anoLetivo As String, idRelatorio As String, nomeTurma As String, turmaFinanciadaPoph As Boolean) As Report
            ' The year is the number in the first four characters: "2023/2024" gives 2023, and an
            ' empty or non-numeric text gives 0.
            Dim ano = CInt(Val(Left(If(anoLetivo, ""), 4)))
            ' Without a configuration, or when it returns Nothing, the id is empty. An empty id
            ' matches a questionnaire only if one has an empty id; otherwise the report has its
            ' parameters but no rows.
            Dim idQuestionario = If(_config Is Nothing, "", If(_config.GetQuestionario(), ""))
            Dim profissional = _app <> AppItem.Ensino_Basico
            ' Students are the distinct non-null process numbers enrolled in the class. They come
            ' from profissional.matricula for vocational applications and from matricula
            ' otherwise.
            Dim processos = SQL.Q(BdItem.Inovar, "SELECT DISTINCT i.numeroprocesso FROM " & If(profissional, "profissional.matricula", "matricula") & " m " &
                                  "JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t AND i.numeroprocesso IS NOT NULL", SQL.Parameter("t", _idTurma)) _
                                  .Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))).ToList()
            ' The whole year's configuration is loaded, and the class's questionnaire is picked
            ' from it by id.
            Dim questionario = New Caracterizacao.Config.ConfigService(ano).GetConfig().FirstOrDefault(Function(q) q.ID = idQuestionario)
            ' Only active questions are kept, in category order and then question order; this
            ' order sets the order of the report rows.
            Dim perguntas = If(questionario Is Nothing, New List(Of Caracterizacao.Config.Pergunta),
                               questionario.Perguntas.Where(Function(p) p.Ativo).OrderBy(Function(p) p.OrdemDaCategoria).ThenBy(Function(p) p.Ordem).ToList())
            ' Answers are filtered by questionnaire, year, process and kind of teaching. Here the
            ' kind is Profissional or PorDefinir, so answers must have been saved under that same
            ' kind to be found.
            Dim respostas As New Caracterizacao.ViewLogic.CaraterizacaoTurma(SQL.GetConnectionString(BdItem.Dinamica), Nothing, Nothing, Nothing, Nothing, processos, ano,
                                                                           If(profissional, Caracterizacao.Helpers.TipoDeEnsino.Profissional, Caracterizacao.Helpers.TipoDeEnsino.PorDefinir), idQuestionario)
            ' One answer dictionary per process. A student with no saved answers gets an empty
            ' dictionary and still counts in the total.
            Return Relatorio(idRelatorio, anoLetivo, "Caracterização da turma " & nomeTurma, nomeTurma, questionario, perguntas,
                             processos.Select(Function(p) respostas.GetCaraterizacaoAluno(p)).ToList(), turmaFinanciadaPoph)
        End Function

        ''' <summary>The report of the students' answers: each answer given to each question, how many gave it and the share.</summary>
        Friend Shared Function Relatorio(idRelatorio As String, anoLetivo As String, documento As String, nomeTurmas As String, questionario As Caracterizacao.Config.Questionario,
                                         perguntas As List(Of Caracterizacao.Config.Pergunta), respostasAlunos As List(Of Dictionary(Of String, String)), turmaFinanciadaPoph As Boolean) As Report
            ' The data table is named after the report id.
            Dim dt As New DataTable(idRelatorio)
            dt.Columns.Add("Categoria", GetType(String))
            dt.Columns.Add("Pergunta", GetType(String))
            dt.Columns.Add("Resposta", GetType(String))
            dt.Columns.Add("Alunos", GetType(Integer))
            dt.Columns.Add("Percentagem", GetType(String))
            ' For each question, counts how often each answer occurs across the students.
            For Each p In perguntas
                Dim contagem As New Dictionary(Of String, Integer)
                For Each aluno In respostasAlunos
                    Dim v As String = Nothing
                    ' A missing property reads as empty and is then counted as "Sem resposta".
                    Dim texto = If(aluno.TryGetValue(p.Propriadade, v), v, "")
                    Dim valores As IEnumerable(Of String) = {texto}
                    ' A JSON array answer counts once per element. With multiple choices, the
                    ' counts for one question can therefore add up to more than the number of
                    ' students.
                    If Caracterizacao.Helpers.Utils.EJson(texto) AndAlso texto.Trim().StartsWith("[") Then valores = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of String))(texto)
                    ' Blank elements become "Sem resposta" and the others are trimmed, so " Sim"
                    ' and "Sim" count as one answer.
                    For Each resp In valores.Select(Function(x) If(String.IsNullOrWhiteSpace(x), "Sem resposta", x.Trim()))
                        contagem(resp) = If(contagem.ContainsKey(resp), contagem(resp), 0) + 1
                    Next
                Next
                ' Most frequent answer first, with ties in alphabetical order.
                For Each c In contagem.OrderByDescending(Function(x) x.Value).ThenBy(Function(x) x.Key)
                    ' The share is taken over students, not answers: 7 of 20 gives 35, printed
                    ' "35%", and 1 of 3 gives 33.333, rounded to "33.3%".
                    dt.Rows.Add(p.Categoria, p.Legenda, c.Key, c.Value, If(respostasAlunos.Count = 0, "0%", Math.Round(100.0 * c.Value / respostasAlunos.Count, 1).ToString("0.#") & "%"))
                Next
            Next
            ' Report parameters carry the heading values; Alunos is the number of answer
            ' dictionaries, that is, the students considered.
            Dim rpt As New Report()
            rpt.Name = idRelatorio
            rpt.DocumentName = documento
            rpt.ReportParameters.Add("IDRelatorio", ReportParameterType.String, idRelatorio)
            rpt.ReportParameters.Add("AnoLetivo", ReportParameterType.String, anoLetivo)
            rpt.ReportParameters.Add("Turma", ReportParameterType.String, nomeTurmas)
            rpt.ReportParameters.Add("Questionario", ReportParameterType.String, If(questionario Is Nothing, "", questionario.Nome))
            rpt.ReportParameters.Add("Alunos", ReportParameterType.Integer, respostasAlunos.Count)
            rpt.ReportParameters.Add("FinanciadaPOPH", ReportParameterType.Boolean, turmaFinanciadaPoph)
            rpt.DataSource = dt
            Return rpt
        End Function

    End Class

End Namespace
