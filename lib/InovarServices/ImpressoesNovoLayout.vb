Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs

    ''' <summary>An enrolment of a pupil printed on the end-of-cycle certificate (EB101).</summary>
    Partial Public Class DTOEB101Helper
        Public Property PK_Matricula As Integer
        Public Property FK_Aluno As Integer
        Public Property FK_Ano As Integer
        Public Property AnoLectivo As Integer
        ''' <summary>True when the enrolment's result is a pass (matricula.transitaextenso "Transitou"/"Aprovado"...).</summary>
        Public Property Transita As Boolean
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    ''' <summary>Printing data (new layout).</summary>
    Partial Public Class ImpressoesServiceNovoLayout

        Private Const SqlEB101 As String =
            "SELECT m.pk_matricula, m.fk_aluno, coalesce(m.fk_anonaturma, t.fk_ano, 0) AS fk_ano, coalesce(t.anolectivo, 0) AS anolectivo, " &
            "(coalesce(m.transitaextenso, '') ILIKE 'transit%' OR coalesce(m.transitaextenso, '') ILIKE 'aprovad%' OR coalesce(m.transitaextenso, '') ILIKE 'conclu%') AS transita " &
            "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma "

        Private Shared Function ToEB101(r As DataRow) As DTOEB101Helper
            Return New DTOEB101Helper With {
                .PK_Matricula = Db.I(r, "pk_matricula"),
                .FK_Aluno = Db.I(r, "fk_aluno"),
                .FK_Ano = Db.I(r, "fk_ano"),
                .AnoLectivo = Db.I(r, "anolectivo"),
                .Transita = Db.B(r, "transita")}
        End Function

        ''' <summary>The enrolments of the pupils of a class, in class order.</summary>
        Public Function DaDadosAlunosEB101(pkTurma As Integer) As List(Of DTOEB101Helper)
            Return Db.Q(SqlEB101 & "LEFT JOIN identaluno a ON a.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, a.nome", "t", pkTurma) _
                .Rows.Cast(Of DataRow)().Select(AddressOf ToEB101).ToList()
        End Function

        ''' <summary>The latest enrolment of a pupil in one of the school years (grades) given; an empty one when none.</summary>
        Public Function DaDadosAlunoEB101(pkAluno As Integer, anos As List(Of Integer)) As DTOEB101Helper
            Dim dt = Db.Q(SqlEB101 & "WHERE m.fk_aluno = @a AND coalesce(m.fk_anonaturma, t.fk_ano) = ANY(@n) ORDER BY t.anolectivo DESC, m.pk_matricula DESC LIMIT 1", "a", pkAluno, "n", Db.Arr(anos))
            If dt.Rows.Count = 0 Then Return New DTOEB101Helper With {.FK_Aluno = pkAluno}
            Return ToEB101(dt.Rows(0))
        End Function

    End Class

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The final grades of an enrolment for the end-of-cycle certificate (EB101): one row per
        ''' subject of the class (Disciplina, Classificacao: the grade of the last term recorded),
        ''' each with the enrolment's result (Mencao) and observations (Observacoes). In the Azores
        ''' (acores) the subjects with no grade are left out.
        ''' </summary>
        Public Function ImprimeMapa101(pkMatricula As Integer, acores As Boolean, idEscola As Integer) As DataTable
            Return Db.Q("SELECT coalesce(d.nomeextenso, '') AS ""Disciplina"", coalesce(n.nota, '') AS ""Classificacao"", " &
                        "coalesce(m.transitaextenso, '') AS ""Mencao"", coalesce(m.observacoes, '') AS ""Observacoes"" " &
                        "FROM matricula m JOIN ofertacurricular oc ON oc.fk_turma = m.fk_turma JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                        "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                        "LEFT JOIN LATERAL (SELECT ad.nota FROM avaliacaodisciplina ad WHERE ad.fk_matricula = m.pk_matricula AND ad.fk_disciplina = d.pk_disciplina " &
                        "AND NOT coalesce(ad.intercalar, false) ORDER BY ad.periodo DESC, ad.pk_avaliacaodisciplina DESC LIMIT 1) n ON true " &
                        "WHERE m.pk_matricula = @m AND coalesce(oc.mostranaimpressao, true) AND (NOT @ac OR n.nota IS NOT NULL) ORDER BY mc.ordem, d.nomeextenso",
                        "m", pkMatricula, "ac", acores)
        End Function

    End Class

End Namespace
