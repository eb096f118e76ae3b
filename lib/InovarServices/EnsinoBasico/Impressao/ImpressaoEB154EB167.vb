Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The disciplinary occurrences of a class (EB154): the processes, the measures applied and the pupils involved.</summary>
    Partial Public Class EB154

        ''' <summary>The class's disciplinary processes (processodisciplinar): Numero, Aluno, Data, Descricao, Medida, DataDecisao.</summary>
        Public ReadOnly Property ProcessosDisciplinares As DataTable
        ''' <summary>The measures applied and how many times (Medida, Quantidade).</summary>
        Public ReadOnly Property PemasDisciplinares As DataTable
        ''' <summary>The pupils with processes and how many (Numero, Aluno, Processos).</summary>
        Public ReadOnly Property AlunosEnvolvidos As DataTable

        Public Sub New(pkTurma As Integer)
            _ProcessosDisciplinares = Db.Q("SELECT coalesce(m.numeroordemturma, 0) AS ""Numero"", coalesce(a.nome, '') AS ""Aluno"", to_char(p.data, 'DD-MM-YYYY') AS ""Data"", " &
                                           "coalesce(p.descricao, '') AS ""Descricao"", coalesce(p.medida, '') AS ""Medida"", coalesce(to_char(p.datadecisao, 'DD-MM-YYYY'), '') AS ""DataDecisao"" " &
                                           "FROM processodisciplinar p JOIN matricula m ON m.pk_matricula = p.fk_matricula JOIN identaluno a ON a.pk_identaluno = m.fk_aluno " &
                                           "WHERE m.fk_turma = @t ORDER BY p.data, m.numeroordemturma", "t", pkTurma)
            _PemasDisciplinares = Db.Q("SELECT coalesce(nullif(p.medida, ''), '(sem medida)') AS ""Medida"", count(*)::int AS ""Quantidade"" FROM processodisciplinar p " &
                                       "JOIN matricula m ON m.pk_matricula = p.fk_matricula WHERE m.fk_turma = @t GROUP BY 1 ORDER BY 2 DESC, 1", "t", pkTurma)
            _AlunosEnvolvidos = Db.Q("SELECT coalesce(m.numeroordemturma, 0) AS ""Numero"", coalesce(a.nome, '') AS ""Aluno"", count(*)::int AS ""Processos"" FROM processodisciplinar p " &
                                     "JOIN matricula m ON m.pk_matricula = p.fk_matricula JOIN identaluno a ON a.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t " &
                                     "GROUP BY m.numeroordemturma, a.nome ORDER BY 1, 2", "t", pkTurma)
        End Sub

    End Class

    ''' <summary>The pupils with vocational modules in arrears, by subject (EB167).</summary>
    Partial Public Class EB167

        ''' <summary>
        ''' For the enrolments given: each module of the subjects of the pupil's class (of the class's
        ''' year, when porAno) with no passing evaluation (avaliacaomodulovocacional, grade below 10
        ''' or none): Numero, Aluno, Disciplina, Modulo, Nota.
        ''' </summary>
        Public Function Listar(pksMatricula As IEnumerable(Of Integer), porAno As Boolean) As DataTable
            Return Db.Q("SELECT coalesce(m.numeroordemturma, 0) AS ""Numero"", coalesce(a.nome, '') AS ""Aluno"", coalesce(d.nomeextenso, '') AS ""Disciplina"", " &
                        "trim(coalesce(nullif(mm.cod, ''), mm.numero::varchar, '') || ' ' || coalesce(mm.designacao, '')) AS ""Modulo"", coalesce(av.nota, '') AS ""Nota"" " &
                        "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno JOIN turma t ON t.pk_turma = m.fk_turma JOIN ofertacurricular oc ON oc.fk_turma = m.fk_turma " &
                        "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                        "JOIN modulomatrizcurricular mm ON mm.fk_matrizcurricular = mc.pk_matrizcurricular " &
                        "LEFT JOIN LATERAL (SELECT x.nota FROM avaliacaomodulovocacional x WHERE x.fk_matricula = m.pk_matricula AND x.fk_modulomatrizcurricular = mm.pk_modulomatrizcurricular " &
                        "ORDER BY x.data DESC NULLS LAST, x.pk_avaliacaomodulovocacional DESC LIMIT 1) av ON true " &
                        "WHERE m.pk_matricula = ANY(@m) AND (NOT @ano OR mm.ano IS NULL OR mm.ano = t.fk_ano) " &
                        "AND (av.nota IS NULL OR CASE WHEN av.nota ~ '^[0-9]+([.,][0-9]+)?$' THEN replace(av.nota, ',', '.')::numeric < 10 ELSE true END) " &
                        "ORDER BY m.numeroordemturma, a.nome, mc.ordem, d.nomeextenso, mm.numero", "m", Db.Arr(pksMatricula), "ano", porAno)
        End Function

    End Class

End Namespace
