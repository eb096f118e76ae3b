Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The support proposals of pupils (EB123).</summary>
    Partial Public Class EB123

        Partial Public Class Dados
            ''' <summary>The pupils' support records to print.</summary>
            Public Property l As New List(Of DtoApoiosImpressoes)
            Public Property AnoLectivo As String = ""
            Public Property NomeReduzidoRelatorio As String = ""
            Public Property TipoFicheiro As DownloadContentType = DownloadContentType.PDF
        End Class

        ''' <summary>
        ''' One row per support record given: Aluno, Turma, Disciplina, Grupo, Professor (of the
        ''' support), Dificuldades, Proposta, Data (fichaapoio).
        ''' </summary>
        Public Function Imprimir(d As Dados) As Telerik.Reporting.Report
            Dim fichas = If(d.l, New List(Of DtoApoiosImpressoes))
            Dim info = Db.Q("SELECT f.pk_fichaapoio, coalesce(p.nome, '') AS professor, coalesce(f.dificuldades, '') AS dificuldades, coalesce(f.proposta, '') AS proposta, " &
                            "to_char(f.data, 'DD-MM-YYYY') AS data, coalesce(ds.nomeextenso, '') AS disciplina FROM fichaapoio f LEFT JOIN professor p ON p.pk_professor = f.fk_professorapoio " &
                            "LEFT JOIN disciplina ds ON ds.pk_disciplina = f.fk_disciplina WHERE f.pk_fichaapoio = ANY(@f)", "f", Db.Arr(fichas.Select(Function(x) x.pk_FichaApoio))) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_fichaapoio"))
            Dim dt As New DataTable("EB123")
            For Each c In {"Aluno", "Turma", "Disciplina", "Grupo", "Professor", "Dificuldades", "Proposta", "Data"}
                dt.Columns.Add(c, GetType(String))
            Next
            For Each f In fichas
                Dim r As DataRow = Nothing
                info.TryGetValue(f.pk_FichaApoio, r)
                dt.Rows.Add(f.nomeAluno, Trim(f.ano & " " & f.turma), If(f.nomeDisciplina <> "", f.nomeDisciplina, If(r Is Nothing, "", Db.Str(r, "disciplina"))), f.grupo,
                            If(r Is Nothing, "", Db.Str(r, "professor")), If(r Is Nothing, "", Db.Str(r, "dificuldades")), If(r Is Nothing, "", Db.Str(r, "proposta")), If(r Is Nothing, "", Db.Str(r, "data")))
            Next
            Dim rpt As New Telerik.Reporting.Report With {.Name = If(String.IsNullOrEmpty(d.NomeReduzidoRelatorio), "EB123", d.NomeReduzidoRelatorio), .DocumentName = "Proposta de apoio", .DataSource = dt}
            rpt.ReportParameters("AnoLetivo").Value = d.AnoLectivo
            Return rpt
        End Function

    End Class

    ''' <summary>The absences of the pupils of a class by subject (EB155).</summary>
    Partial Public Class EB155

        Private _contagem As New Dictionary(Of String, Integer)

        ''' <summary>
        ''' The absences (faltaaluno) of the pupils of a class (of one pupil when pkAluno is not 0):
        ''' Numero, Aluno, Disciplina, Data, Tempos, Tipo (Justificada / Injustificada), by pupil,
        ''' subject and date; the totals by kind are kept for ListarContagemDeFaltasTotal.
        ''' </summary>
        Public Function Listar(pkTurma As Integer, pkAluno As Integer) As DataTable
            Dim dt = Db.Q("SELECT coalesce(m.numeroordemturma, 0) AS ""Numero"", coalesce(a.nome, '') AS ""Aluno"", coalesce(d.nomeextenso, '') AS ""Disciplina"", " &
                          "to_char(f.data, 'DD-MM-YYYY') AS ""Data"", coalesce(f.tempos, 1) AS ""Tempos"", CASE WHEN coalesce(f.justificada, false) THEN 'Justificada' ELSE 'Injustificada' END AS ""Tipo"" " &
                          "FROM faltaaluno f JOIN matricula m ON m.pk_matricula = f.fk_matricula JOIN identaluno a ON a.pk_identaluno = m.fk_aluno LEFT JOIN disciplina d ON d.pk_disciplina = f.fk_disciplina " &
                          "WHERE m.fk_turma = @t AND (@a = 0 OR m.fk_aluno = @a) ORDER BY m.numeroordemturma, a.nome, d.nomeextenso, f.data", "t", pkTurma, "a", pkAluno)
            _contagem = dt.Rows.Cast(Of DataRow)().GroupBy(Function(r) Db.Str(r, "Tipo")).ToDictionary(Function(g) g.Key, Function(g) g.Sum(Function(r) Db.I(r, "Tempos")))
            Return dt
        End Function

        ''' <summary>The totals of the absences last listed, by kind: "Injustificada: 3; Justificada: 2".</summary>
        Public Function ListarContagemDeFaltasTotal() As String
            Return String.Join("; ", _contagem.OrderBy(Function(k) k.Key).Select(Function(k) k.Key & ": " & k.Value))
        End Function

    End Class

End Namespace
