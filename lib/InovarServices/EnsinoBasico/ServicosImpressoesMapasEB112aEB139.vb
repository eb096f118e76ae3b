Namespace InovarServices.EnsinoBasico

    Partial Public Class ImpressoesService

        ''' <summary>The clauses (Numero, Clausula, Texto) of the training contract of the course of an enrolment's class (EB112).</summary>
        Public Function ImprimirMapa112(pkMatricula As Integer) As DataTable
            Return Db.Q("SELECT coalesce(c.ordem, 0) AS ""Numero"", coalesce(c.clausula, '') AS ""Clausula"", coalesce(c.texto, '') AS ""Texto"" FROM contratocursoclausula c " &
                        "WHERE c.fk_curso = (SELECT t.fk_curso FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.pk_matricula = @m) ORDER BY c.ordem, c.pk_contratocursoclausula",
                        "m", pkMatricula)
        End Function

        ''' <summary>The clauses (Numero, Clausula, Texto) of the training contract of a pupil's internship with a company (EB112b).</summary>
        Public Function ImprimirMapa112b(pkEstagioAluno As Integer) As DataTable
            Return Db.Q("SELECT coalesce(c.ordem, 0) AS ""Numero"", coalesce(c.clausula, '') AS ""Clausula"", coalesce(c.texto, '') AS ""Texto"" FROM estagioalunoclausula c " &
                        "WHERE c.fk_estagioaluno = @e ORDER BY c.ordem, c.pk_estagioalunoclausula", "e", pkEstagioAluno)
        End Function

        ''' <summary>
        ''' The pupils of a school year (grade) who take a subject in a school year (of one school
        ''' of the group, when not 0), for an exam or test call (EB134): IdAluno, Numero, Processo,
        ''' Nome, Turma.
        ''' </summary>
        Public Function ImprimirMapa134(pkDisciplina As Integer, pkAno As Integer, anoLectivo As Integer, pkEscola As Integer) As DataTable
            Return Db.Q("SELECT DISTINCT m.fk_aluno AS ""IdAluno"", coalesce(m.numeroordemturma, 0) AS ""Numero"", coalesce(a.numeroprocesso, 0) AS ""Processo"", coalesce(a.nome, '') AS ""Nome"", " &
                        "trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"" " &
                        "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano " &
                        "WHERE t.anolectivo = @l AND coalesce(m.fk_anonaturma, t.fk_ano) = @n AND (@e = 0 OR t.fk_escolaagrupamento = @e OR t.fk_escola = @e) " &
                        "AND coalesce(m.fk_situacaodamatricula, 1) = 1 AND EXISTS (SELECT 1 FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                        "WHERE oc.fk_turma = t.pk_turma AND mc.fk_disciplina = @d) ORDER BY ""Nome""", "d", pkDisciplina, "n", pkAno, "l", anoLectivo, "e", pkEscola)
        End Function

        ''' <summary>
        ''' The pupils inscribed in the equivalence-to-attendance exam (inscricaoprovaequivfreq) of a
        ''' subject (its key, or its official code when the key is 0), level and phase in a school
        ''' year (EB134b): IdAluno, Processo, Nome, Turma, Codigo.
        ''' </summary>
        Public Function ImprimirMapa134b(pkDisciplina As Integer, codigoDisciplina As Integer, pkNivelEnsino As Integer, fase As Integer, anoLectivo As Integer) As DataTable
            Return Db.Q("SELECT DISTINCT a.pk_identaluno AS ""IdAluno"", coalesce(a.numeroprocesso, 0) AS ""Processo"", coalesce(a.nome, '') AS ""Nome"", coalesce(d.codigo, 0) AS ""Codigo"", " &
                        "coalesce((SELECT trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                        "LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano WHERE (m.pk_matricula = i.fk_matricula OR (i.fk_matricula IS NULL AND m.fk_aluno = a.pk_identaluno AND t.anolectivo = @l)) " &
                        "ORDER BY m.pk_matricula DESC LIMIT 1), '') AS ""Turma"" " &
                        "FROM inscricaoprovaequivfreq i JOIN identaluno a ON a.pk_identaluno = i.fk_aluno JOIN disciplina d ON d.pk_disciplina = i.fk_disciplina " &
                        "WHERE i.anolectivo = @l AND (i.fk_disciplina = @d OR (@d = 0 AND d.codigo = @c)) AND (@f = 0 OR i.fase = @f) AND (@n = 0 OR i.fk_nivelensino = @n) ORDER BY ""Nome""",
                        "l", anoLectivo, "d", pkDisciplina, "c", codigoDisciplina, "f", fase, "n", pkNivelEnsino)
        End Function

    End Class

    Partial Public Class ImpressoesServiceNovoLayout

        ''' <summary>
        ''' The support lessons of a pupil in a support record (EB121) between two dates: Data, Hora,
        ''' Sumario, Presente (whether he attended), with the subject, teacher and group given.
        ''' </summary>
        Public Function ImprimeEB121(pkFichaApoio As Integer, idEpoca As Integer, idAluno As Integer, pkDisciplina As Integer, pkProfessor As Integer, grupo As String,
                                     dataInicio As Date, dataFim As Date) As DataTable
            Return Db.Q("SELECT to_char(s.data, 'DD-MM-YYYY') AS ""Data"", coalesce(s.horainicio, '') AS ""Hora"", coalesce(s.sumario, '') AS ""Sumario"", " &
                        "NOT EXISTS (SELECT 1 FROM faltaapoio f JOIN matricula m ON m.pk_matricula = f.fk_matricula WHERE f.fk_sumarioapoio = s.pk_sumarioapoio AND m.fk_aluno = @a) AS ""Presente"", " &
                        "coalesce(d.nomeextenso, '') AS ""Disciplina"", coalesce(p.nome, '') AS ""Professor"", coalesce(s.grupo, '') AS ""Grupo"" " &
                        "FROM sumarioapoio s LEFT JOIN disciplina d ON d.pk_disciplina = s.fk_disciplina LEFT JOIN professor p ON p.pk_professor = s.fk_professor " &
                        "WHERE s.fk_disciplina = @d AND s.fk_professor = @p AND coalesce(s.grupo, '') = coalesce(@g, '') AND s.data::date BETWEEN @i AND @f ORDER BY s.data",
                        "a", idAluno, "d", pkDisciplina, "p", pkProfessor, "g", If(grupo, ""), "i", dataInicio.Date, "f", dataFim.Date)
        End Function

        ''' <summary>The personal data of the pupils of a class (EB139): IdAluno, NumProcesso, Nome, NumBI, NumNIF, NumNIB, NumUtente, NumSS, DataNascimento.</summary>
        Public Function ImprimirMapa139(pkTurma As Integer) As DataTable
            Return Db.Q("SELECT a.pk_identaluno AS ""IdAluno"", coalesce(a.numeroprocesso, 0)::varchar AS ""NumProcesso"", coalesce(a.nome, '') AS ""Nome"", " &
                        "coalesce(nullif(a.bi::varchar, ''), nullif(a.cedula, ''), a.passaporte, a.outrodocident, '') AS ""NumBI"", coalesce(a.nfiscal::varchar, '') AS ""NumNIF"", " &
                        "coalesce(a.nib, '') AS ""NumNIB"", coalesce(a.numsigo, '') AS ""NumUtente"", coalesce(a.n_benef, '') AS ""NumSS"", coalesce(to_char(a.nascimento, 'DD-MM-YYYY'), '') AS ""DataNascimento"" " &
                        "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, a.nome", "t", pkTurma)
        End Function

    End Class

End Namespace
