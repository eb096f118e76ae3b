Namespace InovarServices.EnsinoBasico

    Partial Public Class UtilService

        ''' <summary>The path of the CEF course of a level as the certificates name it (cursoceftipo.percurso); empty when none.</summary>
        Public Function GetTipoPercursoCEF(fkNivel As Integer) As String
            Dim o = Db.S("SELECT coalesce(percurso, '') FROM cursoceftipo WHERE fk_nivel = @n", "n", fkNivel)
            Return If(o Is Nothing OrElse IsDBNull(o), "", CStr(o))
        End Function

        ''' <summary>The qualification level that the CEF course of a level gives (cursoceftipo.nivelqualificacao); empty when none.</summary>
        Public Function GetNivelQualificacaoCEF(fkNivel As Integer) As String
            Dim o = Db.S("SELECT coalesce(nivelqualificacao, '') FROM cursoceftipo WHERE fk_nivel = @n", "n", fkNivel)
            Return If(o Is Nothing OrElse IsDBNull(o), "", CStr(o))
        End Function

    End Class

    Partial Public Class ImpressaoCEFService

        ''' <summary>
        ''' True when the pupil ends his CEF path with a school certificate only: one of his
        ''' enrolments in CEF classes up to the school year of the enrolment given is flagged
        ''' certificadoescolar.
        ''' </summary>
        Public Function VerificaAlunoCerificacaoEscolarNew(pkMatricula As Integer) As Boolean
            Return Db.Int("SELECT count(*) FROM matricula m0 JOIN turma t0 ON t0.pk_turma = m0.fk_turma JOIN matricula m ON m.fk_aluno = m0.fk_aluno " &
                          "JOIN turma t ON t.pk_turma = m.fk_turma JOIN curso c ON c.pk_curso = t.fk_curso AND coalesce(c.cef, false) " &
                          "WHERE m0.pk_matricula = @m AND t.anolectivo <= t0.anolectivo AND coalesce(m.certificadoescolar, false)", "m", pkMatricula) > 0
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Vocacional

    ''' <summary>A module of a vocational subject in a certificate: its place in the list and the hours of its last year.</summary>
    Public Class DTOModulo
        Inherits DTOModuloVocacional

        Public Property OrdemModulo As Integer

        ''' <summary>The hours of the module in the last year of its distribution; Nothing when it has none.</summary>
        Public ReadOnly Property UltimoAnoDaDistribuicao As DTODistribuicaoModulo
            Get
                Return Distribuicao.OrderBy(Function(d) d.Ano).LastOrDefault()
            End Get
        End Property
    End Class

    Partial Public Class CursoService

        ''' <summary>
        ''' The modules of a subject offered to the class (of the option group, when not 0) of the
        ''' class's year and the years before it, by number, each with its hours per year up to the class's year.
        ''' </summary>
        Public Function ListarModulosDaMatrizDoMesmoAnoEAnosAnteriores(pkDisciplina As Integer, pkTurma As Integer, pkGrupoOpcaoDisciplinar As Integer) As List(Of DTOModulo)
            Dim l As New List(Of DTOModulo)
            For Each r As DataRow In Db.Q("SELECT DISTINCT mm.pk_modulomatrizcurricular, coalesce(mm.numero, 0) AS numero, coalesce(mm.cod, '') AS cod, coalesce(mm.designacao, '') AS designacao " &
                                          "FROM modulomatrizcurricular mm JOIN matrizcurricular mc ON mc.pk_matrizcurricular = mm.fk_matrizcurricular " &
                                          "JOIN ofertacurricular oc ON oc.fk_matrizcurricular = mc.pk_matrizcurricular JOIN turma t ON t.pk_turma = oc.fk_turma " &
                                          "WHERE oc.fk_turma = @t AND mc.fk_disciplina = @d AND (@g = 0 OR mc.fk_grupoopcaodisciplinar = @g) " &
                                          "AND (mm.ano IS NULL OR mm.ano <= t.fk_ano) ORDER BY 2, 1", "t", pkTurma, "d", pkDisciplina, "g", pkGrupoOpcaoDisciplinar).Rows
                l.Add(New DTOModulo With {.Pk_MatrizModuloVocacional = Db.I(r, "pk_modulomatrizcurricular"), .Numero = Db.I(r, "numero"),
                                          .Cod = Db.Str(r, "cod"), .Descricao = Db.Str(r, "designacao"), .OrdemModulo = l.Count + 1})
            Next
            PreencheDistribuicao(l.Cast(Of DTOModuloVocacional)().ToList())
            Dim anoTurma = Db.Int("SELECT coalesce(fk_ano, 0) FROM turma WHERE pk_turma = @t", "t", pkTurma)
            For Each m In l
                m.Distribuicao = m.Distribuicao.Where(Function(d) d.Ano <= anoTurma OrElse anoTurma = 0).ToList()
            Next
            Return l
        End Function

    End Class

    Partial Public Class MatriculaService

        ''' <summary>
        ''' The students' latest assessment (avaliacaomodulovocacional) in the module, one for each
        ''' enrolment line given that has one.
        ''' </summary>
        Public Function ListarLinhaMatriculaModulo(pkModulo As Integer, pksLinhaMatricula As IEnumerable(Of Integer)) As List(Of DTO.LinhaMatricula)
            Return Db.Q("SELECT DISTINCT ON (lm.pk_linhamatricula) coalesce(a.nota, '') AS nota FROM linhamatricula lm " &
                        "JOIN avaliacaomodulovocacional a ON a.fk_matricula = lm.fk_matricula AND a.fk_modulomatrizcurricular = @mo " &
                        "WHERE lm.pk_linhamatricula = ANY(@l) ORDER BY lm.pk_linhamatricula, a.data DESC NULLS LAST, a.pk_avaliacaomodulovocacional DESC",
                        "mo", pkModulo, "l", Db.Arr(pksLinhaMatricula)).Rows.Cast(Of DataRow)().Select(Function(r) New DTO.LinhaMatricula With {.Nota = Db.Str(r, "nota").Trim()}).ToList()
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Vocacional.DTO

    ''' <summary>A student's assessment in a module, through his enrolment line.</summary>
    Public Class LinhaMatricula
        Public Property Nota As String = ""
    End Class

End Namespace

Namespace InovarServices.DALDTOs

    ''' <summary>What a place of birth and a place of residence have in common: the county.</summary>
    Public Class DTOMoradaNaturalidadeAluno_Comum
        Public Property Concelho As String = ""
    End Class

    Partial Public Class DTONaturalidadeAluno
        Inherits DTOMoradaNaturalidadeAluno_Comum
    End Class

End Namespace
