Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    ''' <summary>Queries shared by the report data of the professional courses (reports P051 to P135).</summary>
    Friend Module DadosImpressoes

        ''' <summary>The module grades of the enrolments in the classes given (of one student when given), in the order of the subjects and modules.</summary>
        Public Function NotasModulos(turmas As IEnumerable(Of Integer), idAluno As Integer, ordemNatural As Boolean) As DataTable
            Return PQ("SELECT m.fk_aluno, m.pk_matricula, m.fk_turma, x.pk_disciplina, x.nomeextenso, x.sigla, x.ordem, x.fk_componenteformacao, x.componente, x.pk_ofertacurricular, " &
                      "mo.pk_modulocurricular, coalesce(mo.codigo, '') AS codigo, coalesce(mo.numero, 0) AS numero, coalesce(mo.designacao, '') AS designacao, coalesce(mo.cargahoraria, 0) AS horas, " &
                      "coalesce(mo.ufcd, false) AS ufcd, lmm.pk_linhamatriculamodulo, coalesce(lmm.nota, '') AS nota, lmm.datanota, t.anolectivo, coalesce(a.ordem, 0) AS anoordem " &
                      "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano JOIN linhamatricula lm ON lm.fk_matricula = m.pk_matricula " &
                      "JOIN linhamatriculamodulo lmm ON lmm.fk_linhamatricula = lm.pk_linhamatricula JOIN distribuicaomodulo dm ON dm.pk_distribuicaomodulo = lmm.fk_distribuicaomodulo " &
                      "JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = dm.fk_ofertacurricular " &
                      "WHERE m.fk_turma = ANY(@t) AND (@a = 0 OR m.fk_aluno = @a) ORDER BY x.ordem, x.nomeextenso, " & If(ordemNatural, "mo.numero, dm.ordem, mo.codigo", "dm.ordem, mo.designacao"),
                      "t", PArr(turmas), "a", idAluno)
        End Function

        ''' <summary>
        ''' The final grade of a subject from its modules' grades: the mean weighted by the modules'
        ''' hours, rounded half up, when every module has a grade; "" otherwise.
        ''' </summary>
        Public Function NotaFinalDisciplina(modulos As IEnumerable(Of DataRow)) As String
            Dim l = modulos.ToList()
            If l.Count = 0 OrElse l.Any(Function(r) RS(r, "nota") = "") Then Return ""
            Dim peso = l.Sum(Function(r) If(RD(r, "horas") > 0, RD(r, "horas"), 1))
            Dim soma = l.Sum(Function(r) TurmaService.NotaNumero(RS(r, "nota")) * If(RD(r, "horas") > 0, RD(r, "horas"), 1))
            Return CStr(Math.Round(soma / peso, MidpointRounding.AwayFromZero))
        End Function

        ''' <summary>The students of a class, by name or by order number (or process number).</summary>
        Public Function AlunosOrdenados(idTurma As Integer, alfabetica As Boolean, porProcesso As Boolean) As DataTable
            Return PQ(SqlAlunosTurma & "WHERE m.fk_turma = @t ORDER BY " & If(alfabetica, "i.nome", If(porProcesso, "i.numeroprocesso, i.nome", "m.numeroordemturma, i.nome")), "t", idTurma)
        End Function

        ''' <summary>
        ''' The absences of the students of the classes between two dates (all when no dates): per
        ''' student and subject, the justified, unjustified and total amount (periods, or hours when
        ''' summaries go by start and end hour).
        ''' </summary>
        Public Function FaltasAlunos(turmas As IEnumerable(Of Integer), dataInicio As Date?, dataFim As Date?, porHoras As Boolean) As DataTable
            Dim quantidade = If(porHoras, "coalesce(extract(epoch FROM (nullif(tf.horatermo, '')::time - nullif(tf.horainicio, '')::time)) / 3600.0, 1)", "1")
            Return PQ("SELECT m.fk_aluno, x.pk_disciplina, sum(CASE WHEN coalesce(tp.justificada, false) THEN " & quantidade & " ELSE 0 END) AS fj, " &
                      "sum(CASE WHEN coalesce(tp.justificada, false) THEN 0 ELSE " & quantidade & " END) AS fi, sum(" & quantidade & ") AS ft, " &
                      "sum(CASE WHEN tf.recuperada THEN " & quantidade & " ELSE 0 END) AS recuperadas " &
                      "FROM linhamatriculafalta f JOIN tempotipofalta tf ON tf.fk_linhamatriculafalta = f.pk_linhamatriculafalta LEFT JOIN tipofalta tp ON tp.pk_tipofalta = tf.fk_tipofalta " &
                      "JOIN linhamatricula lm ON lm.pk_linhamatricula = f.fk_linhamatricula JOIN matricula m ON m.pk_matricula = lm.fk_matricula " &
                      "JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = ot.fk_ofertacurricular " &
                      "WHERE m.fk_turma = ANY(@t) AND (@i::date IS NULL OR f.datafalta::date >= @i) AND (@f::date IS NULL OR f.datafalta::date <= @f) GROUP BY m.fk_aluno, x.pk_disciplina",
                      "t", PArr(turmas), "i", If(dataInicio.HasValue, CObj(dataInicio.Value.Date), Nothing), "f", If(dataFim.HasValue, CObj(dataFim.Value.Date), Nothing))
        End Function

        ''' <summary>The lessons given (summaries) between two dates of the classes given, per teacher and subject: periods and hours.</summary>
        Public Function AulasDadas(turmas As IEnumerable(Of Integer), idProfessor As Integer, dataInicio As Date?, dataFim As Date?) As DataTable
            Return PQ("SELECT ps.fk_professor, coalesce(p.nome, '') AS professor, ps.fk_turma, x.pk_disciplina, x.nomeextenso, x.pk_ofertacurricular, ps.datasumario, coalesce(ps.numerotempos, 1) AS tempos, " &
                      "coalesce(extract(epoch FROM (nullif(ps.horafim, '')::time - nullif(ps.horainicio, '')::time)) / 3600.0, 0) AS horas, " &
                      "(SELECT count(*) FROM professorsumario o WHERE o.pk_professorsumario <> ps.pk_professorsumario AND o.fk_turma = ps.fk_turma AND o.datasumario = ps.datasumario " &
                      "AND coalesce(o.horainicio, '') = coalesce(ps.horainicio, '') AND o.fk_ofertaturno = ps.fk_ofertaturno) AS conjuntas " &
                      "FROM professorsumario ps LEFT JOIN professor p ON p.pk_professor = ps.fk_professor JOIN ofertaturno ot ON ot.pk_ofertaturno = ps.fk_ofertaturno " &
                      "JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = ot.fk_ofertacurricular " &
                      "WHERE (cardinality(@t) = 0 OR ps.fk_turma = ANY(@t)) AND (@p = 0 OR ps.fk_professor = @p) AND (@i::date IS NULL OR ps.datasumario::date >= @i) AND (@f::date IS NULL OR ps.datasumario::date <= @f) " &
                      "ORDER BY ps.datasumario, ps.horainicio", "t", PArr(turmas), "p", idProfessor,
                      "i", If(dataInicio.HasValue, CObj(dataInicio.Value.Date), Nothing), "f", If(dataFim.HasValue, CObj(dataFim.Value.Date), Nothing))
        End Function

        ''' <summary>A date from text ("" or not a date gives none).</summary>
        Public Function DataDeTexto(texto As Object) As Date?
            If texto Is Nothing OrElse TypeOf texto Is DBNull Then Return Nothing
            If TypeOf texto Is Date Then Return CDate(texto)
            Dim d As Date
            If Date.TryParse(CStr(texto), d) Then Return d
            Return Nothing
        End Function

        Public Function NumeroDoAluno(r As DataRow, porProcesso As Boolean) As Integer
            Return If(porProcesso, RI(r, "numeroprocesso"), RI(r, "numeroordemturma"))
        End Function

        ''' <summary>The periods of a quantity of hours with lessons of the length given (a value below 5 is in hours, else in minutes).</summary>
        Public Function TemposDeHoras(horas As Double, valorTempo As Double) As Double
            Return Math.Round(horas * 60 / CursoService.MinutosDoTempo(valorTempo), 2)
        End Function

    End Module

End Namespace
