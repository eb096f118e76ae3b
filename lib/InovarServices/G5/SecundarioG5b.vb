Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoSecundario

    ''' <summary>
    ''' The data of the secondary-education certificates and diplomas: the subjects of a
    ''' qualification (table habilitacoessecundariodisciplina) with the grades of the 10th, 11th
    ''' and 12th grades, the exam and the final grade.
    ''' </summary>
    Partial Public Class ImpressoesService

        Private Shared Function Disciplinas(hab As DTOHabilitacoesSecundario, comComponente As Boolean) As DataTable
            Dim dt As New DataTable("Mapa001")
            For Each c In {"Disciplina", "Nota10Ano", "Nota11Ano", "Nota12Ano", "NotaExame", "NotaFinal"}
                dt.Columns.Add(c, GetType(String))
            Next
            If comComponente Then dt.Columns.Add("Componente", GetType(String))
            If hab Is Nothing Then Return dt
            For Each r As DataRow In Db.Q("SELECT coalesce(d.nomeextenso, d.nome, h.disciplina, '') AS disciplina, coalesce(h.componente, '') AS componente, " &
                                          "coalesce(h.nota10ano, '') AS n10, coalesce(h.nota11ano, '') AS n11, coalesce(h.nota12ano, '') AS n12, coalesce(h.notaexame, '') AS ne, " &
                                          "coalesce(h.notafinal, '') AS nf FROM habilitacoessecundariodisciplina h LEFT JOIN disciplina d ON d.pk_disciplina = h.fk_disciplina " &
                                          "WHERE h.fk_habilitacoessecundario = @h ORDER BY coalesce(h.componente, ''), h.ordem, disciplina", "h", hab.PK_HabilitacoesSecundario).Rows
                Dim n = dt.NewRow()
                n("Disciplina") = Db.Str(r, "disciplina") : n("Nota10Ano") = Db.Str(r, "n10") : n("Nota11Ano") = Db.Str(r, "n11") : n("Nota12Ano") = Db.Str(r, "n12")
                n("NotaExame") = Db.Str(r, "ne") : n("NotaFinal") = Db.Str(r, "nf")
                If comComponente Then n("Componente") = Db.Str(r, "componente")
                dt.Rows.Add(n)
            Next
            Return dt
        End Function

        ''' <summary>The subjects of the qualification with their grades (certificate S01).</summary>
        Public Function ImprimirMapa001(hab As DTOHabilitacoesSecundario) As DataTable
            Return Disciplinas(hab, False)
        End Function

        ''' <summary>The same, with the training component of each subject.</summary>
        Public Function ImprimirMapa001Complemento(hab As DTOHabilitacoesSecundario) As DataTable
            Return Disciplinas(hab, True)
        End Function

        ''' <summary>The subjects of the qualification in a curriculum, with their component (certificate S05).</summary>
        Public Function ImprimirMapa005(hab As DTOHabilitacoesSecundario, fkCurriculo As Integer) As DataTable
            If hab IsNot Nothing AndAlso fkCurriculo <> 0 AndAlso hab.FK_Curriculo <> fkCurriculo Then hab = DTOHabilitacoesSecundario.Ler(hab.FK_Aluno, fkCurriculo)
            Return Disciplinas(hab, True)
        End Function

        ''' <summary>
        ''' The certificate of the exams for access (S06): one row per subject chosen (Prova), with the
        ''' pupil's name, process number and parents, the course, the final average and the date of
        ''' the enrolment's school year.
        ''' </summary>
        Public Function ImprimirMapa006(pkMatricula As Integer, fkAnoNaTurma As Integer, anoLectivo As Integer, disciplinas As List(Of DTODisciplinaImpressaoS6)) As DataTable
            Dim dt As New DataTable("Mapa006")
            For Each c In {"Prova", "NomeAluno", "NumProcessAluno", "NomePai", "NomeMae", "Curso", "MediaFinalCurso", "data"}
                dt.Columns.Add(c, GetType(String))
            Next
            Dim al = Db.Q("SELECT coalesce(i.nome, '') AS nome, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.pai, '') AS pai, coalesce(i.mae, '') AS mae, " &
                          "coalesce(c.nome, '') AS curso, coalesce((SELECT h.media::text FROM habilitacoessecundario h WHERE h.fk_aluno = m.fk_aluno AND coalesce(h.activo, true) " &
                          "ORDER BY h.pk_habilitacoessecundario DESC LIMIT 1), '') AS media FROM matricula m JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                          "LEFT JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN curso c ON c.pk_curso = t.fk_curso WHERE m.pk_matricula = @m", "m", pkMatricula)
            If al.Rows.Count = 0 Then Return dt
            Dim a = al.Rows(0)
            Dim fim = Db.S("SELECT p3datafim FROM anolectivo WHERE ano = @a ORDER BY pk_anolectivo LIMIT 1", "a", anoLectivo)
            Dim data = If(fim Is Nothing OrElse IsDBNull(fim), Date.Today, CDate(fim)).ToString("dd-MM-yyyy")
            For Each disc In If(disciplinas, New List(Of DTODisciplinaImpressaoS6)).Where(Function(x) x.DisciplinaSelecionada)
                Dim r = dt.NewRow()
                r("Prova") = disc.NomeExtenso : r("NomeAluno") = Db.Str(a, "nome") : r("NumProcessAluno") = Db.I(a, "processo").ToString()
                r("NomePai") = Db.Str(a, "pai") : r("NomeMae") = Db.Str(a, "mae") : r("Curso") = Db.Str(a, "curso") : r("MediaFinalCurso") = Db.Str(a, "media") : r("data") = data
                dt.Rows.Add(r)
            Next
            Return dt
        End Function

    End Class

End Namespace
