Imports InovarServices.EnsinoBasico.Impressao

Namespace InovarServices.EnsinoSecundario.Impressao

    ''' <summary>Shared parts of the evaluation sheets of the professional secondary courses (S24, S25, S26).</summary>
    Friend Module PautasSecundario

        ''' <summary>The pupils of a class (by number) with their latest active secondary qualification and its FCT record.</summary>
        Friend Function AlunosFct(idTurma As Integer) As DataTable
            Return Db.Q("SELECT coalesce(m.numero, 0) AS ""Numero"", coalesce(i.numeroprocesso, 0) AS ""Processo"", coalesce(i.nome, '') AS ""Nome"", " &
                        "coalesce(f.fct10, '') AS ""FCT10"", coalesce(f.fct11, '') AS ""FCT11"", coalesce(f.fct12, '') AS ""FCT12"", coalesce(f.finalfct, '') AS ""FCTFinal"", " &
                        "coalesce(f.horas10, '') AS ""Horas10"", coalesce(f.horas11, '') AS ""Horas11"", coalesce(f.horas12, '') AS ""Horas12"", coalesce(f.entidade, '') AS ""Entidade"" " &
                        "FROM matricula m JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                        "LEFT JOIN LATERAL (SELECT h.pk_habilitacoessecundario FROM habilitacoessecundario h WHERE h.fk_aluno = m.fk_aluno AND coalesce(h.activo, true) " &
                        "ORDER BY h.pk_habilitacoessecundario DESC LIMIT 1) hs ON true LEFT JOIN fct f ON f.fk_habilitacoessecundario = hs.pk_habilitacoessecundario " &
                        "WHERE m.fk_turma = @t ORDER BY coalesce(m.numero, 0), i.nome", "t", idTurma)
        End Function

        ''' <summary>The sheet: title, class, the management body that signs it, the observation, then the rows.</summary>
        Friend Function Pauta(nome As String, titulo As String, idTurma As Integer, tipoOrgaoGestao As String, nomeOrgaoGestao As String, observacao As String, dados As DataTable) As Telerik.Reporting.Report
            Dim r = RelatorioTelerik.Novo(nome, titulo)
            If idTurma <> 0 Then RelatorioTelerik.Campo(r, "Turma", New EnsinoBasico.TurmaService().DaNomeTurmaComAno(idTurma, True))
            RelatorioTelerik.Campo(r, If(tipoOrgaoGestao, ""), If(nomeOrgaoGestao, ""))
            If Not String.IsNullOrEmpty(observacao) Then RelatorioTelerik.Campo(r, "Observações", observacao)
            RelatorioTelerik.Tabela(r, "Alunos", dados)
            Return r
        End Function

    End Module

    ''' <summary>The sheet of the technological aptitude tests (PAT) of the professional courses.</summary>
    Public NotInheritable Class S24

        ''' <summary>The courses (key, name) with classes in the school year.</summary>
        Public Shared Function GetListaCursos(anoLectivo As Integer) As Dictionary(Of Integer, String)
            Return Db.Q("SELECT DISTINCT c.pk_curso, coalesce(c.nome, '') AS nome FROM turma t JOIN curso c ON c.pk_curso = t.fk_curso WHERE t.anolectivo = @a ORDER BY nome",
                        "a", anoLectivo).Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_curso"), Function(r) Db.Str(r, "nome"))
        End Function

        ''' <summary>
        ''' The PAT sheet of the courses given in the school year: each pupil enrolled in a class of
        ''' those courses with the name and grade of his project; signed by the management body and by
        ''' the one named in cargoAssinatura.
        ''' </summary>
        Public Shared Function GenerateReport(idsCursos As List(Of Integer), observacao As String, formato As InovarMais.Core.Shared.DownloadContentType, anoLectivo As Integer,
                                              tipoOrgaoGestao As String, nomeOrgaoGestao As String, cargoAssinatura As String, nomeAssinatura As String) As Byte()
            Dim dados = Db.Q("SELECT coalesce(c.nome, '') AS ""Curso"", coalesce(t.designacao, '') AS ""Turma"", coalesce(i.numeroprocesso, 0) AS ""Processo"", coalesce(i.nome, '') AS ""Nome"", " &
                             "coalesce(h.projecto, '') AS ""Projecto"", coalesce(h.pat::text, '') AS ""PAT"" FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                             "JOIN curso c ON c.pk_curso = t.fk_curso JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                             "LEFT JOIN habilitacoessecundario h ON h.fk_aluno = m.fk_aluno AND coalesce(h.activo, true) " &
                             "WHERE t.anolectivo = @a AND t.fk_curso = ANY(@c) ORDER BY ""Curso"", ""Turma"", ""Nome""", "a", anoLectivo, "c", Db.Arr(idsCursos))
            Dim r = Pauta("S24", "Pauta de avaliação - Prova de aptidão tecnológica", 0, tipoOrgaoGestao, nomeOrgaoGestao, observacao, dados)
            RelatorioTelerik.Campo(r, If(cargoAssinatura, ""), If(nomeAssinatura, ""))
            Return RelatorioTelerik.Exporta(r, formato)
        End Function

    End Class

    ''' <summary>The sheet of the work-context training (FCT) of a class: the grades of each year and the final one.</summary>
    Public NotInheritable Class S25

        Public Shared Function Generate(idTurma As Integer, formato As InovarMais.Core.Shared.DownloadContentType, tipoOrgaoGestao As String, nomeOrgaoGestao As String, observacao As String) As Telerik.Reporting.Report
            Dim dt = AlunosFct(idTurma)
            For Each c In {"Horas10", "Horas11", "Horas12", "Entidade"}
                dt.Columns.Remove(c)
            Next
            Return Pauta("S25", "Pauta de avaliação - formação em contexto de trabalho (FCT)", idTurma, tipoOrgaoGestao, nomeOrgaoGestao, observacao, dt)
        End Function

    End Class

    ''' <summary>The FCT sheet of a class: by host entity and classification, or the map of hours.</summary>
    Public NotInheritable Class S26

        Public Enum Tipo
            EntidadeClassificacao = 1
            MapaHoras = 2
        End Enum

        Public Shared Function Generate(t As Tipo, idTurma As Integer, formato As InovarMais.Core.Shared.DownloadContentType, tipoOrgaoGestao As String, nomeOrgaoGestao As String, observacao As String) As Telerik.Reporting.Report
            Dim dt = AlunosFct(idTurma)
            Dim fora = If(t = Tipo.MapaHoras, {"FCT10", "FCT11", "FCT12", "FCTFinal", "Entidade"}, {"FCT10", "FCT11", "FCT12", "Horas10", "Horas11", "Horas12"})
            For Each c In fora
                dt.Columns.Remove(c)
            Next
            Dim titulo = If(t = Tipo.MapaHoras, "Formação em contexto de trabalho (FCT) - mapa de horas", "Pauta de avaliação - formação em contexto de trabalho (FCT)")
            Return Pauta("S26", titulo, idTurma, tipoOrgaoGestao, nomeOrgaoGestao, observacao, dt)
        End Function

    End Class

End Namespace
