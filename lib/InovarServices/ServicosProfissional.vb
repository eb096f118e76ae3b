Imports InovarProfissionalDAL.DAL
Imports InovarServices.GLOBAL_.DALDTOsProfissional

Namespace InovarServices.Profissional

    ''' <summary>Grade helpers of the professional courses.</summary>
    Partial Public Class UtilsAvaliacoesService

        ''' <summary>
        ''' The grade history of the module enrolments given, by module enrolment; soComObservacao
        ''' keeps only entries with an observation, maisRecentePrimeiro orders each list newest first.
        ''' </summary>
        Public Function GetLinhaMatriculaModuloHistorico(idsLinhaMatriculaModulo As List(Of Integer), soComObservacao As Boolean, maisRecentePrimeiro As Boolean) As Dictionary(Of Integer, List(Of DTOLinhaMatricModHistorico))
            ' Keyed by module enrolment. An enrolment with no matching history row gets no key at
            ' all, not an empty list, so callers must check ContainsKey before indexing.
            Dim dc As New Dictionary(Of Integer, List(Of DTOLinhaMatricModHistorico))
            ' Both ends of each school year's rows come back in the order wanted here. The array
            ' parameter lets ANY match every module enrolment in one query. "NOT @o OR ..."
            ' applies the observation filter only when soComObservacao is True. Sorting by
            ' fk_linhamatriculamodulo first groups each enrolment's rows together. The chosen
            ' direction is applied to both datanota and datacriacaoregisto, so the creation time
            ' breaks ties on the same grade date. For example, with maisRecentePrimeiro set, of
            ' two entries dated the same day, the one created later comes first.
            Dim dt = PQ("SELECT fk_linhamatriculamodulo, nota, notaobs, datanota, datacriacaoregisto FROM linhamatriculamodulohistorico WHERE fk_linhamatriculamodulo = ANY(@l) " &
                        "AND (NOT @o OR coalesce(notaobs, '') <> '') ORDER BY fk_linhamatriculamodulo, datanota " & If(maisRecentePrimeiro, "DESC", "ASC") & ", datacriacaoregisto " & If(maisRecentePrimeiro, "DESC", "ASC"),
                        "l", PArr(idsLinhaMatriculaModulo), "o", soComObservacao)
            ' Rows are appended in the order the query returns them, so each list keeps the
            ' ordering chosen in the SQL.
            For Each r As DataRow In dt.Rows
                Dim id = RI(r, "fk_linhamatriculamodulo")
                ' The list is created on the first row seen for an enrolment.
                If Not dc.ContainsKey(id) Then dc(id) = New List(Of DTOLinhaMatricModHistorico)
                ' The grade is stored as text and turned into a number by TurmaService.NotaNumero.
                ' Null dates become Date.MinValue rather than Nothing, so callers test against
                ' MinValue.
                dc(id).Add(New DTOLinhaMatricModHistorico With {._FKLinhaMatriculaModulo = id, ._Nota = TurmaService.NotaNumero(RS(r, "nota")), .NotaObs = RS(r, "notaobs"),
                    ._DataNota = If(RDN(r, "datanota"), Date.MinValue), ._DataCriacaoRegisto = If(RDN(r, "datacriacaoregisto"), Date.MinValue)})
            Next
            Return dc
        End Function

    End Class

    ''' <summary>Teachers of the professional classes.</summary>
    Partial Public Class UtilsProfessorService

        ''' <summary>The teachers with lessons in the classes given, by name.</summary>
        Public Function GetListaProfessores(idsTurma As List(Of Integer)) As List(Of InovarServices.DALDTOs.DTOProfessores)
            ' DISTINCT on key and name lists a teacher with summaries in several of the classes
            ' only once. ORDER BY 2 sorts by the name column. Only teachers with at least one
            ' professorsumario row in those classes appear.
            Return PQ("SELECT DISTINCT p.pk_professor, p.nome FROM professorsumario ps JOIN professor p ON p.pk_professor = ps.fk_professor WHERE ps.fk_turma = ANY(@t) ORDER BY 2",
                      "t", PArr(idsTurma)).Rows.Cast(Of DataRow)().Select(Function(r) New InovarServices.DALDTOs.DTOProfessores With {.PK_Professor = RI(r, "pk_professor"), .Nome = RS(r, "nome")}).ToList()
        End Function

    End Class

    Partial Public Class CurriculoService

        ''' <summary>The class name alone (without the curricular year).</summary>
        Public Shared Function GetNomeTurma_ApenasNome(idTurma As Integer) As String
            Return PStr("SELECT designacao FROM turma WHERE pk_turma = @t", "t", idTurma)
        End Function

    End Class

    Partial Public Class RelatoriosHelper

        ''' <summary>The training area of a course: (code, description).</summary>
        Public Shared Function GetAreaFormacao(idCurso As Integer) As Tuple(Of String, String)
            ' Both joins are inner joins, so a course without a training area yields no row, just
            ' like a missing course.
            Dim dt = PQ("SELECT a.codigo, a.descricao FROM curso c JOIN areaformacao a ON a.pk_areaformacao = c.fk_areaformacao WHERE c.pk_curso = @c", "c", idCurso)
            ' The no-row case returns a pair of empty strings, never Nothing.
            If dt.Rows.Count = 0 Then Return Tuple.Create("", "")
            Return Tuple.Create(RS(dt.Rows(0), "codigo"), RS(dt.Rows(0), "descricao"))
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_.Profissional

    ''' <summary>A student who represents the class (delegate or sub-delegate).</summary>
    Public Class DTORepresentanteTurma
        ''' <summary>
        ''' The enrolment key (matricula), not the student key.
        ''' </summary>
        Public Property IDMatricula As Integer
        Public Property NomeAluno As String = ""
        Public Property E_Delegado As Boolean
        Public Property E_SubDelegado As Boolean
    End Class

    Partial Public Class ProfisionalService

        ''' <summary>The class delegate and sub-delegate (turma.fk_delegado, fk_subdelegado).</summary>
        Public Shared Function DaDelegadosERepresentantesPais(idTurma As Integer) As List(Of DTORepresentanteTurma)
            ' The IN join matches only the enrolments that the class points to as delegate or
            ' sub-delegate, so there are at most two rows. When both references are null, the list
            ' is empty. The flags are computed in SQL, so an enrolment referenced twice gets both
            ' flags set. The LEFT JOIN on identaluno keeps an enrolment without an identity row,
            ' with the name "".
            Return PQ("SELECT m.pk_matricula, coalesce(i.nome, '') AS nome, (m.pk_matricula = t.fk_delegado) AS delegado, (m.pk_matricula = t.fk_subdelegado) AS subdelegado " &
                      "FROM turma t JOIN matricula m ON m.pk_matricula IN (t.fk_delegado, t.fk_subdelegado) LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE t.pk_turma = @t", "t", idTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTORepresentanteTurma With {.IDMatricula = RI(r, "pk_matricula"), .NomeAluno = RS(r, "nome"),
                    .E_Delegado = RB(r, "delegado"), .E_SubDelegado = RB(r, "subdelegado")}).ToList()
        End Function

    End Class

    Partial Public Class ProfissionalProvasRecuperacaoService

        ''' <summary>The modules of the subjects given with make-up exams in the school year: IDModulo, FK_Disciplina, Modulo, NomeDisciplina.</summary>
        Public Function DaListaModulosProvaRecuperacao(anoLectivo As Integer, disciplinas As List(Of Integer), idEscola As Integer) As DataSet
            Dim ds As New DataSet
            ' The quoted aliases give the DataTable exactly the mixed-case column names the
            ' summary lists. DISTINCT collapses a module that has many make-up exams into one row.
            ' Periods with no school (fk_escola null) count for every school. ORDER BY 4, 3 sorts
            ' by subject name, then by the "code - designation" text.
            ds.Tables.Add(PQ("SELECT DISTINCT mo.pk_modulocurricular AS ""IDModulo"", mc.fk_disciplina AS ""FK_Disciplina"", coalesce(mo.codigo, '') || ' - ' || coalesce(mo.designacao, '') AS ""Modulo"", " &
                             "coalesce(d.nomeextenso, '') AS ""NomeDisciplina"" FROM provarecuperacao p JOIN epocarecuperacao e ON e.pk_epocarecuperacao = p.fk_epocarecuperacao " &
                             "JOIN linhamatriculamodulo lmm ON lmm.pk_linhamatriculamodulo = p.fk_linhamatriculamodulo JOIN distribuicaomodulo dm ON dm.pk_distribuicaomodulo = lmm.fk_distribuicaomodulo " &
                             "JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular JOIN ofertacurricular oc ON oc.pk_ofertacurricular = dm.fk_ofertacurricular " &
                             "JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular " &
                             "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina WHERE e.anolectivo = @a AND (e.fk_escola = @e OR e.fk_escola IS NULL) AND mc.fk_disciplina = ANY(@d) ORDER BY 4, 3",
                             "a", anoLectivo, "e", idEscola, "d", PArr(disciplinas)))
            Return ds
        End Function

    End Class

End Namespace

Namespace InovarServices

    ''' <summary>Non-teaching activities (cargos) of the teachers and how they count officially.</summary>
    Partial Public Class CorrespondenciaAtividadesNaoLetivaService

        ''' <summary>
        ''' The explicit values fix the integer each member stands for, whatever order the members
        ''' are declared in.
        ''' </summary>
        Public Enum Correspondencia
            DocenteTitular = 1
            DocenteCoadjuvante = 2
        End Enum

        ''' <summary>The summaries of non-teaching activities in a period (table sumarioactividadenaolectiva).</summary>
        Public Shared Function GetSumariosANLecCargosFSE(dataDe As Date, dataAte As Date) As IEnumerable(Of InovarServices.DALDTOs.DTOSumariosActividadesNaoLectivas)
            ' BETWEEN includes both dataDe and dataAte. Rows are ordered by date only, so the
            ' order of summaries within the same day is not fixed by the query.
            Return Db.Q("SELECT fk_professor, fk_turma, fk_actividadenaolectiva, data, horainicio, horatermo FROM sumarioactividadenaolectiva WHERE data BETWEEN @d AND @a ORDER BY data",
                        "d", dataDe, "a", dataAte).Rows.Cast(Of DataRow)().Select(Function(r) New InovarServices.DALDTOs.DTOSumariosActividadesNaoLectivas With {
                            .FK_Professor = Db.I(r, "fk_professor"), .FK_Turma = Db.I(r, "fk_turma"), .FK_ActividadeNaoLectiva = Db.I(r, "fk_actividadenaolectiva"),
                            .DataSumario = Db.D(r, "data"), .HoraInicio = Db.Str(r, "horainicio"), .HoraTermo = Db.Str(r, "horatermo")}).ToList()
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    ''' <summary>The school years (grade keys) of the professional and adult (EFA) classes.</summary>
    Public Enum AnoTurma
        ''' <summary>
        ''' The values are explicit because the summary says they are grade keys, so they must stay
        ''' equal to the stored keys and cannot follow declaration order.
        ''' </summary>
        Ano1AnoEfa = 14
        Ano2AnoEfa = 15
        Ano3AnoEfa = 16
    End Enum

End Namespace
