Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The agenda of a pedagogical team meeting's minutes (EB109/EB111): one row per item,
        ''' NumeroPonto then DescricaoPonto, in the order of the items.
        ''' </summary>
        Public Function ImprimeMapa109(pkEquipaPedagogicaActas As Integer) As DataTable
            Return Db.Q("SELECT coalesce(f.numero, row_number() OVER (ORDER BY f.numero, f.pk_ficheirosequipapedagogicaacta))::varchar AS NumeroPonto, " &
                        "coalesce(f.descricao, '') AS DescricaoPonto " &
                        "FROM equipapedagogicaatasficheiro a JOIN ficheirosequipapedagogicaacta f ON f.pk_ficheirosequipapedagogicaacta = a.fk_ficheirosequipapedagogicaactas " &
                        "WHERE a.fk_equipapedagogicaata = @a ORDER BY f.numero, f.pk_ficheirosequipapedagogicaacta", "a", pkEquipaPedagogicaActas)
        End Function

        ''' <summary>
        ''' The members of the class council of a meeting (EB111): one row per subject offered to the
        ''' classes given and teacher of it in those classes, Disciplina then Docente. Only the offers
        ''' given count when any are given; soMostradas keeps only the subjects printed on the minutes.
        ''' </summary>
        Public Function ImprimirMapa111(pkEquipaPedagogicaActas As Integer, pksTurma As List(Of Integer), pksOfertaCurricular As List(Of Integer), Optional soMostradas As Boolean = True) As DataTable
            Dim turmas = If(pksTurma IsNot Nothing AndAlso pksTurma.Count > 0, Db.Arr(pksTurma), Db.Arr(Db.Ints("SELECT fk_turma FROM equipapedagogicaactasturma WHERE fk_equipapedagogicaactas = @a", "a", pkEquipaPedagogicaActas)))
            Dim ofertas = Db.Arr(pksOfertaCurricular)
            Return Db.Q("SELECT coalesce(d.nomeextenso, '') AS Disciplina, coalesce(p.nome, '') AS Docente " &
                        "FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                        "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                        "LEFT JOIN ligacaoprofessorturma l ON l.fk_turma = oc.fk_turma AND l.fk_disciplina = mc.fk_disciplina " &
                        "LEFT JOIN professor p ON p.pk_professor = l.fk_professor " &
                        "WHERE oc.fk_turma = ANY(@t) AND (cardinality(@o) = 0 OR oc.pk_ofertacurricular = ANY(@o)) AND (NOT @m OR coalesce(oc.mostranaimpressao, true)) " &
                        "GROUP BY d.nomeextenso, p.nome, mc.ordem ORDER BY min(mc.ordem), d.nomeextenso, p.nome", "t", turmas, "o", ofertas, "m", soMostradas)
        End Function

        ''' <summary>
        ''' The pupils of a class outside compulsory schooling (EB106): those who are 18 or older at the
        ''' end of the period given (dataTermo), in class order.
        ''' </summary>
        Public Function ImprimeMapa106(pkTurma As Integer, dataInicio As Date, dataTermo As Date) As DataTable
            Return Db.Q("SELECT coalesce(m.numeroordemturma, 0) AS NumeroOrdem, coalesce(a.numeroprocesso, 0) AS Processo, coalesce(a.nome, '') AS Nome, " &
                        "to_char(a.nascimento, 'DD-MM-YYYY') AS DataNascimento, date_part('year', age(@f, a.nascimento))::int AS Idade " &
                        "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno " &
                        "WHERE m.fk_turma = @t AND a.nascimento IS NOT NULL AND a.nascimento <= (@f::date - interval '18 years') AND coalesce(m.datamatricula, @i) <= @f " &
                        "ORDER BY m.numeroordemturma, a.nome", "t", pkTurma, "i", dataInicio, "f", dataTermo)
        End Function

        Private Const SqlApoios As String =
            "SELECT coalesce(a.nome, '') AS Aluno, coalesce(a.numeroprocesso, 0) AS NumeroProcesso, coalesce(t.designacao, '') AS Turma, " &
            "coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') AS Ano, coalesce(d.nomeextenso, '') AS Disciplina, coalesce(ai.grupo, '') AS Grupo, " &
            "to_char(aa.datainicio, 'DD-MM-YYYY') AS Inicio, to_char(aa.datatermo, 'DD-MM-YYYY') AS Termo, " &
            "coalesce(aa.temposdados, 0) AS TemposDados, coalesce(aa.temposfaltas, 0) AS TemposFaltas, coalesce(p.nome, '') AS Docente " &
            "FROM apoioindividualaluno aa JOIN apoioindividual ai ON ai.pk_apoioindividual = aa.fk_apoioindividual " &
            "JOIN matricula m ON m.pk_matricula = aa.fk_matricula JOIN identaluno a ON a.pk_identaluno = m.fk_aluno " &
            "LEFT JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano " &
            "LEFT JOIN disciplina d ON d.pk_disciplina = ai.fk_disciplina LEFT JOIN professor p ON p.pk_professor = ai.fk_professor "

        ''' <summary>The support lessons a teacher gives in a school year (EB124), one row per pupil and support.</summary>
        Public Function ImprimeMapa124(pkProfessor As Integer, anoLectivo As Integer) As DataTable
            Return Db.Q(SqlApoios & "WHERE ai.fk_professor = @p AND ai.anolectivo = @a ORDER BY d.nomeextenso, ai.grupo, a.nome", "p", pkProfessor, "a", anoLectivo)
        End Function

        ''' <summary>The support lessons of the pupils of a class in a school year (EB125), one row per pupil and support.</summary>
        Public Function ImprimeMapa125(pkTurma As Integer, anoLectivo As Integer) As DataTable
            Return Db.Q(SqlApoios & "WHERE m.fk_turma = @t AND ai.anolectivo = @a ORDER BY m.numeroordemturma, a.nome, d.nomeextenso", "t", pkTurma, "a", anoLectivo)
        End Function

    End Class

End Namespace
