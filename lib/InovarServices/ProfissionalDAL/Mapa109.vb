Namespace InovarProfissionalDAL.DAL

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The make-up exam calendar of a season by teacher (map 109): one row per exam of the season
        ''' (calendarioepocarecuperacao) of the teacher given, or of every teacher when 0: Docente,
        ''' Disciplina, Modulo, Data, Hora, Sala, Alunos (students with that exam).
        ''' </summary>
        Public Function ImprimirMapa109(idEpoca As Integer, idDocente As Integer) As DataTable
            Dim dt = NovaTabela("Mapa109", "Docente", "Disciplina", "Modulo", "Data", "Hora", "Sala", "Alunos:Int32")
            Dim sp As New ProvasRecuperacaoService
            For Each c As DataRow In PQ("SELECT c.fk_disciplina, c.fk_modulo, coalesce(p.nome, '') AS docente, coalesce(d.nomeextenso, '') AS disciplina, coalesce(mo.codigo, '') AS codigo, " &
                                       "coalesce(mo.designacao, '') AS designacao, c.dataprova, coalesce(c.horaprova, '') AS hora, coalesce(c.salaprova, '') AS sala FROM calendarioepocarecuperacao c " &
                                       "LEFT JOIN disciplina d ON d.pk_disciplina = c.fk_disciplina LEFT JOIN modulocurricular mo ON mo.pk_modulocurricular = c.fk_modulo LEFT JOIN professor p ON p.pk_professor = c.fk_professor " &
                                       "WHERE c.fk_epocarecuperacao = @e AND (@p = 0 OR c.fk_professor = @p) ORDER BY p.nome, c.dataprova, c.horaprova, d.nomeextenso, mo.numero, mo.codigo",
                                       "e", idEpoca, "p", idDocente).Rows
                Dim n = sp.DaListaAlunosClassificacaoProvaRecuperacao(idEpoca, New List(Of Integer) From {RI(c, "fk_disciplina")}, RI(c, "fk_modulo"), False).Count
                Dim d = RDN(c, "dataprova")
                dt.Rows.Add(RS(c, "docente"), RS(c, "disciplina"), (RS(c, "codigo") & " - " & RS(c, "designacao")).Trim(" "c, "-"c),
                            If(d.HasValue, d.Value.ToString("dd-MM-yyyy"), ""), RS(c, "hora"), RS(c, "sala"), n)
            Next
            Return dt
        End Function

    End Class

End Namespace
