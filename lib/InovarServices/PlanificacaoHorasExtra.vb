Imports InovarMais.Core.Shared

Namespace InovarServices.GLOBAL_.ConteudosProgramaticos

    ''' <summary>One planned content of a subject: the content (and sub-content), the lesson times to teach and its order.</summary>
    Public Class PlanificacaoConteudo
        Public Property Conteudo As String = ""
        Public Property SubConteudo As String = ""
        Public Property TotalSumarios As Integer
        Public Property NumeroOrdem As Integer

        ''' <summary>"Content - sub-content", or the content alone.</summary>
        Public ReadOnly Property GetConteudoSubConteudo As String
            Get
                Return If(String.IsNullOrWhiteSpace(SubConteudo), Conteudo, Conteudo & " - " & SubConteudo)
            End Get
        End Property
    End Class

    ''' <summary>The planning of the subjects' programme contents (table planificacaoconteudo).</summary>
    Public NotInheritable Class PlanificacaoConteudosService
        Private Sub New()
        End Sub

        Private Const Campos As String = "SELECT coalesce(conteudo, '') AS conteudo, coalesce(subconteudo, '') AS subconteudo, coalesce(totalsumarios, 0) AS totalsumarios, " &
                                         "coalesce(numeroordem, 0) AS numeroordem FROM planificacaoconteudo "

        Private Shared Function Lista(dt As DataTable) As List(Of PlanificacaoConteudo)
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) New PlanificacaoConteudo With {.Conteudo = Db.Str(r, "conteudo"), .SubConteudo = Db.Str(r, "subconteudo"),
                                                                                                .TotalSumarios = Db.I(r, "totalsumarios"), .NumeroOrdem = Db.I(r, "numeroordem")}).ToList()
        End Function

        ''' <summary>The planning of a subject of a course's curriculum in a school year (of the year of the course given), in teaching order.</summary>
        Public Shared Function DaPlanificacaoDisciplina(idCurso As Integer, idAno As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, idMatrizModuloVocacional As Integer,
                                                        anoLetivo As Integer, app As AppItem) As List(Of PlanificacaoConteudo)
            Return Lista(Db.Q(Campos & "WHERE anolectivo = @l AND profissional = @p AND fk_turma = 0 AND fk_curso = @c AND fk_ano = @a AND fk_disciplina = @d " &
                              "AND fk_grupoopcaodisciplinar = @g AND fk_tipodisciplina = @tp AND fk_matrizmodulovocacional = @mm ORDER BY numeroordem, pk_planificacaoconteudo",
                              "l", anoLetivo, "p", app = AppItem.Profissional, "c", idCurso, "a", idAno, "d", idDisciplina, "g", idGrupo, "tp", idTipo, "mm", idMatrizModuloVocacional))
        End Function

        ''' <summary>The course (Item1) and school year (Item2) of a class.</summary>
        Public Shared Function DaCursoEAnoDaTurma(idTurma As Integer, app As AppItem) As Tuple(Of Integer, Integer)
            Dim dt = Db.Q("SELECT coalesce(fk_curso, 0) AS fk_curso, coalesce(fk_ano, 0) AS fk_ano FROM " & If(app = AppItem.Profissional, "profissional.", "") & "turma WHERE pk_turma = @t", "t", idTurma)
            If dt.Rows.Count = 0 Then Return Tuple.Create(0, 0)
            Return Tuple.Create(Db.I(dt.Rows(0), "fk_curso"), Db.I(dt.Rows(0), "fk_ano"))
        End Function

        ''' <summary>
        ''' The planning of a subject of a class: the class's own planning when it has one, else the
        ''' planning of the subject in the class's course and year.
        ''' </summary>
        Public Shared Function DaPlanificacaoDisciplinaTurma(idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, idMatrizModuloVocacional As Integer,
                                                             anoLetivo As Integer, app As AppItem) As List(Of PlanificacaoConteudo)
            Dim daTurma = Lista(Db.Q(Campos & "WHERE anolectivo = @l AND profissional = @p AND fk_turma = @t AND fk_disciplina = @d AND fk_grupoopcaodisciplinar = @g " &
                                     "AND fk_tipodisciplina = @tp AND fk_matrizmodulovocacional = @mm ORDER BY numeroordem, pk_planificacaoconteudo",
                                     "l", anoLetivo, "p", app = AppItem.Profissional, "t", idTurma, "d", idDisciplina, "g", idGrupo, "tp", idTipo, "mm", idMatrizModuloVocacional))
            If daTurma.Any() Then Return daTurma
            Dim ca = DaCursoEAnoDaTurma(idTurma, app)
            Return DaPlanificacaoDisciplina(ca.Item1, ca.Item2, idDisciplina, idGrupo, idTipo, idMatrizModuloVocacional, anoLetivo, app)
        End Function

    End Class

End Namespace

Namespace InovarServices.Pessoal

    ''' <summary>The teachers' overtime as registered (table horaextraprofessor).</summary>
    Public NotInheritable Class ImportacaoHorasExtraService
        Private Sub New()
        End Sub

        ''' <summary>The teachers with overtime registered between the dates.</summary>
        Public Shared Function GetIdsProfessorComHorasExtraPorPeriodo(dataInicio As Date, dataFim As Date) As List(Of Integer)
            Return Db.Ints("SELECT DISTINCT fk_professor FROM horaextraprofessor WHERE data BETWEEN @i AND @f ORDER BY fk_professor", "i", dataInicio.Date, "f", dataFim.Date)
        End Function

    End Class

    ''' <summary>The export of the teachers' overtime (EB233) as a workbook.</summary>
    Public Class ExportacaoHorasExtraService

        ''' <summary>
        ''' One row per teacher and day between the dates with the overtime hours (only those
        ''' taught with apenasLecionadas), and the teacher's total.
        ''' </summary>
        Public Function Print(idsProfessor As List(Of Integer), dataInicio As Date, dataFim As Date, apenasLecionadas As Boolean) As Byte()
            Dim linhas = Db.Q("SELECT coalesce(p.nome, '') AS professor, h.data, sum(h.horas)::float8 AS horas, string_agg(coalesce(h.descricao, ''), '; ') AS descricao " &
                              "FROM horaextraprofessor h LEFT JOIN professor p ON p.pk_professor = h.fk_professor " &
                              "WHERE h.fk_professor = ANY(@p) AND h.data BETWEEN @i AND @f AND (NOT @l OR h.lecionada) GROUP BY 1, 2 ORDER BY 1, 2",
                              "p", Db.Arr(If(idsProfessor, New List(Of Integer))), "i", dataInicio.Date, "f", dataFim.Date, "l", apenasLecionadas)
            Dim dt As New DataTable("HorasExtra")
            dt.Columns.Add("Docente", GetType(String))
            dt.Columns.Add("Data", GetType(String))
            dt.Columns.Add("Horas", GetType(Double))
            dt.Columns.Add("Descricao", GetType(String))
            For Each g In linhas.Rows.Cast(Of DataRow)().GroupBy(Function(r) Db.Str(r, "professor"))
                For Each r In g
                    dt.Rows.Add(g.Key, Db.D(r, "data").ToString("dd-MM-yyyy"), CDbl(r("horas")), Db.Str(r, "descricao"))
                Next
                dt.Rows.Add(g.Key, "Total", g.Sum(Function(r) CDbl(r("horas"))), "")
            Next
            Dim rpt As New Telerik.Reporting.Report() With {.Name = "EB233", .DocumentName = "Horas extraordinárias"}
            rpt.ReportParameters.Add("Periodo", Telerik.Reporting.ReportParameterType.String, dataInicio.ToString("dd-MM-yyyy") & " a " & dataFim.ToString("dd-MM-yyyy"))
            rpt.ReportParameters.Add("Tipo", Telerik.Reporting.ReportParameterType.String, If(apenasLecionadas, "Lecionadas", "Registadas"))
            rpt.DataSource = dt
            Return InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Exporta(rpt, DownloadContentType.Excel)
        End Function

    End Class

End Namespace

Namespace InovarConstants.EnsinoBasico

    ''' <summary>The kinds of course, keyed as their teaching level (InovarServices.EnsinoBasico.NivelEnsino).</summary>
    Public Enum CursoTipo
        CURSOS_CTeSP = InovarServices.EnsinoBasico.NivelEnsino.CTeSP
        CURSOS_VOC = InovarServices.EnsinoBasico.NivelEnsino.Vocacional
        PROF = InovarServices.EnsinoBasico.NivelEnsino.Profissional
    End Enum

End Namespace
