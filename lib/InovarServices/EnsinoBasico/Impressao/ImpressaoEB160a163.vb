Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The teachers of a class (EB160).</summary>
    Partial Public Class EB160

        ''' <summary>The teachers of a class with their subjects and contacts: IdProfessor, Professor, Disciplina, Email, Telefone.</summary>
        Public Function ListaProfessores(pkTurma As Integer) As DataTable
            Return Db.Q("SELECT p.pk_professor AS ""IdProfessor"", coalesce(p.nome, '') AS ""Professor"", coalesce(string_agg(DISTINCT d.nomeextenso, ', '), '') AS ""Disciplina"", " &
                        "coalesce(p.email, '') AS ""Email"", coalesce(p.telefone, '') AS ""Telefone"" FROM ligacaoprofessorturma l JOIN professor p ON p.pk_professor = l.fk_professor " &
                        "LEFT JOIN disciplina d ON d.pk_disciplina = l.fk_disciplina WHERE l.fk_turma = @t GROUP BY p.pk_professor, p.nome, p.email, p.telefone ORDER BY 2", "t", pkTurma)
        End Function

    End Class

    ''' <summary>The dates the evaluations of the classes were locked (EB161).</summary>
    Partial Public Class EB161

        ''' <summary>For the classes of a school year, the locking date of each term's proposals (bloqueiopropostasturma): Turma, Periodo, DataBloqueio.</summary>
        Public Function GetData(anoLectivo As Integer) As DataTable
            Return Db.Q("SELECT trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", b.periodo AS ""Periodo"", " &
                        "to_char(b.databloqueio, 'DD-MM-YYYY HH24:MI') AS ""DataBloqueio"" FROM bloqueiopropostasturma b JOIN turma t ON t.pk_turma = b.fk_turma " &
                        "LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano WHERE t.anolectivo = @a ORDER BY t.fk_ano, t.designacao, b.periodo", "a", anoLectivo)
        End Function

    End Class

    ''' <summary>The grade proposals of the pupils of a subject offered to a class (EB162).</summary>
    Partial Public Class EB162

        ''' <summary>The pupils of the offer's class who take its subject: Numero, Nome, P1, P2, P3 (the final proposals of the three terms).</summary>
        Public Function GetData(pkOfertaCurricular As Integer) As DataTable
            Return Db.Q("SELECT DISTINCT coalesce(m.numeroordemturma, 0) AS ""Numero"", coalesce(a.nome, '') AS ""Nome"", " &
                        "coalesce((SELECT p.nota FROM propostaavaliacao p WHERE p.fk_matricula = m.pk_matricula AND p.fk_disciplina = mc.fk_disciplina AND p.periodo = 1 AND NOT coalesce(p.intercalar, false) ORDER BY p.pk_propostaavaliacao DESC LIMIT 1), '') AS ""P1"", " &
                        "coalesce((SELECT p.nota FROM propostaavaliacao p WHERE p.fk_matricula = m.pk_matricula AND p.fk_disciplina = mc.fk_disciplina AND p.periodo = 2 AND NOT coalesce(p.intercalar, false) ORDER BY p.pk_propostaavaliacao DESC LIMIT 1), '') AS ""P2"", " &
                        "coalesce((SELECT p.nota FROM propostaavaliacao p WHERE p.fk_matricula = m.pk_matricula AND p.fk_disciplina = mc.fk_disciplina AND p.periodo = 3 AND NOT coalesce(p.intercalar, false) ORDER BY p.pk_propostaavaliacao DESC LIMIT 1), '') AS ""P3"" " &
                        "FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN matricula m ON m.fk_turma = oc.fk_turma " &
                        "JOIN identaluno a ON a.pk_identaluno = m.fk_aluno WHERE oc.pk_ofertacurricular = @o AND (NOT EXISTS (SELECT 1 FROM linhamatricula l WHERE l.fk_matricula = m.pk_matricula) " &
                        "OR EXISTS (SELECT 1 FROM linhamatricula l JOIN ofertaturno ot ON ot.pk_ofertaturno = l.fk_ofertaturno WHERE l.fk_matricula = m.pk_matricula AND ot.fk_ofertacurricular = oc.pk_ofertacurricular)) " &
                        "ORDER BY 1, 2", "o", pkOfertaCurricular)
        End Function

    End Class

    ''' <summary>The pupils not approved in a school year (EB163): results "Não transitou", "Não aprovado", "Retido"...</summary>
    Partial Public Class EB163

        Private Const SqlNaoAprovados As String =
            "SELECT coalesce(ea.nome, '') AS ""Escola"", trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", " &
            "coalesce(m.numeroordemturma, 0) AS ""Numero"", coalesce(a.numeroprocesso, 0) AS ""Processo"", coalesce(a.nome, '') AS ""Nome"", coalesce(m.transitaextenso, '') AS ""Resultado"" " &
            "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano " &
            "LEFT JOIN escolaagrupamento ea ON ea.pk_escolaagrupamento = t.fk_escolaagrupamento " &
            "WHERE t.anolectivo = @a AND (m.transitaextenso ILIKE 'não%' OR m.transitaextenso ILIKE 'nao%' OR m.transitaextenso ILIKE 'retid%' OR m.transitaextenso ILIKE 'reprov%') "

        ''' <summary>The pupils not approved in the classes of a school of the group in a school year: Escola, Turma, Numero, Processo, Nome, Resultado.</summary>
        Public Function Listar(pkEscolaAgrupamento As Integer, anoLectivo As Integer) As DataTable
            Return Db.Q(SqlNaoAprovados & "AND t.fk_escolaagrupamento = @e ORDER BY 2, 3, 5", "a", anoLectivo, "e", pkEscolaAgrupamento)
        End Function

        ''' <summary>The same for all the schools.</summary>
        Public Function ListarTodos(anoLectivo As Integer) As DataTable
            Return Db.Q(SqlNaoAprovados & "ORDER BY 1, 2, 3, 5", "a", anoLectivo)
        End Function

    End Class

End Namespace
