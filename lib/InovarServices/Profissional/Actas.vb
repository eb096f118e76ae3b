Namespace InovarServices.Profissional

    ''' <summary>The minutes of the pedagogical teams (P050, P050b).</summary>
    Partial Public Class P50eP50b

        ''' <summary>
        ''' The members of the pedagogical team of a minute: the teachers of the subjects chosen
        ''' (lIdDisciplinas, the dialog's ticked ones) of the minute's classes, with the chair and the
        ''' secretary first when comCargos: Professor (the short name with nomeReduzido),
        ''' Disciplina, Funcao.
        ''' </summary>
        Public Shared Function ImprimirActasDT(idActa As Integer, comCargos As Boolean, lIdDisciplinas As List(Of Integer), nomeReduzido As Boolean) As DataTable
            ' Three text columns: role holders get an empty Disciplina, and teachers get Funcao
            ' "Docente".
            Dim dt = InovarProfissionalDAL.DAL.DbProfissional.NovaTabela("MembrosEquipaPedagogica", "Professor", "Disciplina", "Funcao")
            ' nullif turns an empty short name into NULL so the full name is used instead; either
            ' expression never yields NULL.
            Dim nome = If(nomeReduzido, "coalesce(nullif(p.nomereduzido, ''), p.nome, '')", "coalesce(p.nome, '')")
            ' With comCargos false, the table holds only the teachers.
            If comCargos Then
                ' Chair and secretary come from one UNION ALL sorted by the literal order column,
                ' so the chair always comes first; a role whose key matches no professor adds no
                ' row.
                For Each r As DataRow In InovarProfissionalDAL.DAL.DbProfissional.PQ("SELECT " & nome & " AS professor, 'Presidente' AS funcao, 1 AS ordem FROM equipapedagogicaacta a JOIN professor p ON p.pk_professor = a.fk_presidente WHERE a.pk_equipapedagogicaacta = @a " &
                                                                          "UNION ALL SELECT " & nome & ", 'Secretário(a)', 2 FROM equipapedagogicaacta a JOIN professor p ON p.pk_professor = a.fk_secretario WHERE a.pk_equipapedagogicaacta = @a ORDER BY 3",
                                                                          "a", idActa).Rows
                    dt.Rows.Add(InovarProfissionalDAL.DAL.DbProfissional.RS(r, "professor"), "", InovarProfissionalDAL.DAL.DbProfissional.RS(r, "funcao"))
                Next
            End If
            ' Teachers with summaries in any class linked to the minute, for the chosen subjects
            ' only; DISTINCT keeps one row per teacher and subject however many summaries exist,
            ' sorted by subject order, subject name, then teacher name.
            For Each r As DataRow In InovarProfissionalDAL.DAL.DbProfissional.PQ("SELECT DISTINCT " & nome & " AS professor, x.nomeextenso, x.ordem FROM professorsumario ps JOIN ofertaturno ot ON ot.pk_ofertaturno = ps.fk_ofertaturno " &
                                                                      "JOIN (" & InovarProfissionalDAL.DAL.DbProfissional.SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = ot.fk_ofertacurricular JOIN professor p ON p.pk_professor = ps.fk_professor " &
                                                                      "WHERE ps.fk_turma IN (SELECT fk_turma FROM equipapedagogicaactasturma WHERE fk_equipapedagogicaactas = @a) " &
                                                                      "AND x.pk_disciplina = ANY(@d) ORDER BY x.ordem, 2, 1",
                                                                      "a", idActa, "d", InovarProfissionalDAL.DAL.DbProfissional.PArr(lIdDisciplinas)).Rows
                ' A teacher who is also chair or secretary appears again here, once for each
                ' subject taught.
                dt.Rows.Add(InovarProfissionalDAL.DAL.DbProfissional.RS(r, "professor"), InovarProfissionalDAL.DAL.DbProfissional.RS(r, "nomeextenso"), "Docente")
            Next
            Return dt
        End Function

    End Class

End Namespace
