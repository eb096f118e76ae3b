Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs

Namespace InovarServices.Semestres

    Partial Public Class MomentosAvaliacaoHelper

        ''' <summary>From the start of the moment given to the end of the moment after it, among the class's moments.</summary>
        Public Shared Function GetInicioMomentoAtivoFimProximo(momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, idTurma As Integer, app As AppItem) As Tuple(Of Date, Date)
            ' Looks up the class's moment configuration through GetConfig and hands its Periodos
            ' to the overload that takes a list of periods, so the span is computed among that
            ' class's own moments only.
            Return GetInicioMomentoAtivoFimProximo(momento, GetConfig(idTurma, app).Periodos)
        End Function

    End Class

End Namespace

Namespace InovarProfissionalDAL.DALDTOs

    Partial Public Class DTODisciplinaEpocaRecuperacao
        Public Sub New()
        End Sub

        ''' <summary>
        ''' A Nothing list becomes an empty one, so LPKsDisciplina is never Nothing after this
        ''' constructor; the name is stored as given.
        ''' </summary>
        Public Sub New(pksDisciplina As List(Of Integer), nomeDisciplina As String)
            _LPKsDisciplina = If(pksDisciplina, New List(Of Integer))
            _NomeDisciplina = nomeDisciplina
        End Sub
    End Class

End Namespace

Namespace InovarServices.Profissional

    ''' <summary>The minutes of the pedagogical team meetings (P050, P050b, P099).</summary>
    Partial Public Class P50eP50b

        ''' <summary>The agenda of a pedagogical team meeting: Ponto, Descricao (soDescricao leaves the numbers out of the text).</summary>
        Public Shared Function GetOrdemTrabalhosAtaDT(idActa As Integer, soDescricao As Boolean) As DataTable
            Dim dt = NovaTabela("OrdemTrabalhos", "Ponto:Int32", "Descricao")
            ' A missing number becomes 0, so unnumbered points sort first; points with the same
            ' number keep the order of their keys.
            For Each r As DataRow In PQ("SELECT coalesce(numero, 0) AS numero, coalesce(descricao, '') AS descricao FROM equipapedagogicaactaordemtrabalhos WHERE fk_equipapedagogicaacta = @a " &
                                       "ORDER BY numero, pk_equipapedagogicaactaordemtrabalhos", "a", idActa).Rows
                ' Ponto always holds the number; with soDescricao False, number 3 and text
                ' "Aprovação" give Descricao "3. Aprovação", and a point with no number gives "0.
                ' Aprovação".
                dt.Rows.Add(RI(r, "numero"), If(soDescricao, RS(r, "descricao"), RI(r, "numero") & ". " & RS(r, "descricao")))
            Next
            Return dt
        End Function

    End Class

    ''' <summary>The enrolment form of the professional students (P119).</summary>
    Partial Public Class P119

        ''' <summary>
        ''' One table per student given (in a class given, their latest enrolment there): NomeAluno,
        ''' MoradaAluno, CodigoPostal, Telefone, Email, Processo, DataNascimento, Sexo, Turma, Curso,
        ''' NomeEE, MoradaEE, TelefoneEE, EmailEE, Parentesco, Pai, Mae.
        ''' </summary>
        Public Shared Function Imprimir_P119(idsAlunos As List(Of Integer), idsTurmas As List(Of Integer)) As List(Of DataTable)
            ' Each student in idsAlunos gets one table, in list order, and Nothing counts as an
            ' empty list with an empty result; a student with no matching enrolment still gets a
            ' table, with no rows.
            Dim res As New List(Of DataTable)
            Dim ts As New TurmaService, cs As New CursoService, us As New UtilService
            For Each idA In If(idsAlunos, New List(Of Integer))
                Dim dt = NovaTabela("P119", "NomeAluno", "MoradaAluno", "CodigoPostal", "Telefone", "Email", "Processo:Int32", "DataNascimento", "Sexo", "Turma", "Curso",
                                    "NomeEE", "MoradaEE", "TelefoneEE", "EmailEE", "Parentesco", "Pai", "Mae")
                ' An empty idsTurmas makes cardinality(@t) zero and drops the class filter;
                ' ordering by enrolment key descending with LIMIT 1 gives at most one row, the
                ' latest enrolment. The guardian's name falls back from the guardian record to the
                ' enrolment's own field, then to empty.
                For Each r As DataRow In PQ("SELECT i.nome, i.residencia, i.id_codigo_postal, i.telemovel, i.email, i.numeroprocesso, i.nascimento, i.sexo, i.pai, i.mae, m.fk_turma, " &
                                           "coalesce(e.nome, m.encarregadoeducacao, '') AS nomeee, e.morada AS moradaee, e.telefone AS telefoneee, e.email AS emailee, e.parentesco " &
                                           "FROM matricula m JOIN identaluno i ON i.pk_identaluno = m.fk_aluno LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao " &
                                           "WHERE m.fk_aluno = @a AND (cardinality(@t) = 0 OR m.fk_turma = ANY(@t)) ORDER BY m.pk_matricula DESC LIMIT 1", "a", idA, "t", PArr(idsTurmas)).Rows
                    ' The nullable birth date is written as day-month-year, so 5 March 2007
                    ' becomes "05-03-2007"; with no date the cell is empty.
                    Dim n = RDN(r, "nascimento")
                    ' The postal code is looked up only for a positive key; the class name passes
                    ' True as DaNomeDaTurma's second argument, where the one-argument overload
                    ' passes False.
                    dt.Rows.Add(RS(r, "nome"), RS(r, "residencia"), If(RI(r, "id_codigo_postal") > 0, us.DaDadosCodigoPostal(RI(r, "id_codigo_postal")), ""), RS(r, "telemovel"), RS(r, "email"),
                                RI(r, "numeroprocesso"), If(n.HasValue, n.Value.ToString("dd-MM-yyyy"), ""), RS(r, "sexo"), ts.DaNomeDaTurma(RI(r, "fk_turma"), True), cs.DaNomeCursoPelaTurma(RI(r, "fk_turma")),
                                RS(r, "nomeee"), RS(r, "moradaee"), RS(r, "telefoneee"), RS(r, "emailee"), RS(r, "parentesco"), RS(r, "pai"), RS(r, "mae"))
                Next
                res.Add(dt)
            Next
            Return res
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_.Profissional

    ''' <summary>The export of a class's averages and pass rates to Excel (one sheet per table).</summary>
    Partial Public Class ProfissionalMediasAproveitamentoService

        ''' <summary>
        ''' "Médias por aluno": Processo, Nome, one column per subject (final grade), Media;
        ''' "Aproveitamento por disciplina": Disciplina, Alunos, Aprovados, Percentagem, Media.
        ''' </summary>
        Public Shared Function GetDadosMediasAproveitamento(idTurma As Integer) As Dictionary(Of String, DataTable)
            Dim res As New Dictionary(Of String, DataTable)
            ' The grades are gathered from the related classes returned for this class, with
            ' non-positive keys removed and the class itself added when absent.
            Dim turmas = New InovarProfissionalDAL.DAL.TurmaService().DaLista3TurmasCurso(idTurma, 0).Where(Function(t) t > 0).ToList()
            If Not turmas.Contains(idTurma) Then turmas.Add(idTurma)
            Dim notas = NotasModulos(turmas, 0, True)
            ' One row per subject key, the first seen, stands for that subject; the order of first
            ' appearance sets the order of the subject columns.
            Dim disciplinas = notas.Rows.Cast(Of DataRow)().GroupBy(Function(r) RI(r, "pk_disciplina")).Select(Function(g) g.First()).ToList()
            Dim medias As New DataTable("Médias por aluno")
            medias.Columns.Add("Processo", GetType(Integer)) : medias.Columns.Add("Nome", GetType(String))
            For Each disc As DataRow In disciplinas
                Dim nome = If(RS(disc, "sigla") <> "", RS(disc, "sigla"), RS(disc, "nomeextenso"))
                ' Repeated names get trailing spaces to stay unique: two subjects with sigla "MAT"
                ' become columns "MAT" and "MAT ".
                While medias.Columns.Contains(nome) : nome &= " " : End While
                medias.Columns.Add(nome, GetType(String))
            Next
            medias.Columns.Add("Media", GetType(String))
            Dim porDisciplina As New Dictionary(Of Integer, List(Of Double))
            ' Rows come from this class's students only, though the grades may come from the
            ' related classes too.
            For Each a As DataRow In AlunosOrdenados(idTurma, False, False).Rows
                Dim idA = RI(a, "fk_aluno")
                Dim row = medias.NewRow()
                row("Processo") = RI(a, "numeroprocesso") : row("Nome") = RS(a, "nome")
                Dim finais As New List(Of Double)
                For k = 0 To disciplinas.Count - 1
                    Dim idD = RI(disciplinas(k), "pk_disciplina")
                    Dim nf = NotaFinalDisciplina(notas.Rows.Cast(Of DataRow)().Where(Function(r) RI(r, "fk_aluno") = idA AndAlso RI(r, "pk_disciplina") = idD))
                    ' The offset of 2 skips the Processo and Nome columns, so subject k lands in
                    ' the column added for it above.
                    row(k + 2) = nf
                    ' An empty final grade means none; it is left out of both the student's
                    ' average and the subject's list.
                    If nf <> "" Then
                        finais.Add(CDbl(nf))
                        If Not porDisciplina.ContainsKey(idD) Then porDisciplina(idD) = New List(Of Double)
                        porDisciplina(idD).Add(CDbl(nf))
                    End If
                Next
                ' The mean is rounded to one decimal, halves away from zero: grades 11, 12 and 12
                ' average 11.67 and give "11.7"; a student with no grades gets an empty Media.
                row("Media") = If(finais.Count > 0, Math.Round(finais.Average(), 1, MidpointRounding.AwayFromZero).ToString("0.0"), "")
                medias.Rows.Add(row)
            Next
            Dim aprov As New DataTable("Aproveitamento por disciplina")
            aprov.Columns.Add("Disciplina", GetType(String)) : aprov.Columns.Add("Alunos", GetType(Integer)) : aprov.Columns.Add("Aprovados", GetType(Integer))
            aprov.Columns.Add("Percentagem", GetType(Double)) : aprov.Columns.Add("Media", GetType(Double))
            ' Alunos is every listed student, not only those graded in the subject, so ungraded
            ' students count as not approved: with 20 students and 12 grades of 10 or more,
            ' Percentagem is 60.
            Dim total = medias.Rows.Count
            For Each disc As DataRow In disciplinas
                Dim l = If(porDisciplina.ContainsKey(RI(disc, "pk_disciplina")), porDisciplina(RI(disc, "pk_disciplina")), New List(Of Double))
                ' A final grade of 10 or more counts as approved.
                Dim aprovados = l.Where(Function(x) x >= 10).Count()
                ' Percentage and mean use Math.Round's default midpoint rule (to even), unlike the
                ' student averages; with no students or no grades they are 0 rather than empty.
                aprov.Rows.Add(RS(disc, "nomeextenso"), total, aprovados, If(total > 0, Math.Round(aprovados * 100.0 / total, 1), 0), If(l.Count > 0, Math.Round(l.Average(), 1), 0))
            Next
            ' The table names serve as dictionary keys, one per sheet.
            res(medias.TableName) = medias
            res(aprov.TableName) = aprov
            Return res
        End Function

    End Class

End Namespace
