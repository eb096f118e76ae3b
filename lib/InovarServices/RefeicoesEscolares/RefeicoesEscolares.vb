Namespace InovarServices.RefeicoesEscolares

    ''' <summary>The school-meal plan of an enrolment (table refeicoesmatricula): the regime of its lunch and of its snack.</summary>
    Partial Public Class RefeicoesMatricula

        ''' <summary>Where the pupil's meal comes from.</summary>
        Public Enum RegimeAlimentar
            Nenhum = 0
            DoColegio = 1
            TrazDeCasa = 2
            AlmocaEmCasa = 3
        End Enum

        Public Property IDMatricula As Integer
        ''' <summary>The name of the pupil's class ("5.º A").</summary>
        Public Property Turma As String = ""
        Public Property RegimeAlmoco As RegimeAlimentar = RegimeAlimentar.Nenhum
        Public Property RegimeLanche As RegimeAlimentar = RegimeAlimentar.Nenhum

        ''' <summary>True when the lunch or the snack follows the regime given.</summary>
        Public Function Contains(regime As RegimeAlimentar) As Boolean
            Return ContainsAlmoco(regime) OrElse ContainsLanche(regime)
        End Function

        ''' <summary>True when the lunch follows the regime given.</summary>
        Public Function ContainsAlmoco(regime As RegimeAlimentar) As Boolean
            Return RegimeAlmoco = regime
        End Function

        ''' <summary>True when the snack follows the regime given.</summary>
        Public Function ContainsLanche(regime As RegimeAlimentar) As Boolean
            Return RegimeLanche = regime
        End Function

    End Class

    ''' <summary>The school meals of the enrolments.</summary>
    Partial Public Class RefeicoesService

        ''' <summary>A class of the school year, with its year.</summary>
        Partial Public Class Turma
            Public Property IDTurma As Integer
            Public Property IDAno As Integer
            ''' <summary>The short name of the year ("5").</summary>
            Public Property NomeAno As String = ""
            ''' <summary>The class with its year ("5.º A").</summary>
            Public Property Nome As String = ""
        End Class

        ''' <summary>The classes of a school year, with their year.</summary>
        Public Shared Function GetListaDeTurmas(anoLectivo As Integer) As List(Of Turma)
            Return Db.Q("SELECT t.pk_turma, coalesce(t.fk_ano, 0) AS fk_ano, coalesce(nullif(a.nomeabreviadoparaturma, ''), a.designacao, '') AS ano, coalesce(t.designacao, '') AS designacao " &
                        "FROM turma t LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano WHERE t.anolectivo = @a ORDER BY t.fk_ano, t.designacao", "a", anoLectivo) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New Turma With {
                    .IDTurma = Db.I(r, "pk_turma"),
                    .IDAno = Db.I(r, "fk_ano"),
                    .NomeAno = Db.Str(r, "ano").Trim(),
                    .Nome = (Db.Str(r, "ano").Trim() & " " & Db.Str(r, "designacao").Trim()).Trim()}).ToList()
        End Function

        ''' <summary>The class with its year ("5.º A").</summary>
        Public Shared Function GetNomeTurma(idTurma As Integer) As String
            Return (New InovarServices.EnsinoBasico.TurmaService).DaNomeTurmaComAno(idTurma, True)
        End Function

        ''' <summary>The enrolments of a class, in class order.</summary>
        Public Function GetIDsMatriculas(idTurma As Integer) As List(Of Integer)
            Return Db.Ints("SELECT m.pk_matricula FROM matricula m LEFT JOIN identaluno a ON a.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, a.nome", "t", idTurma)
        End Function

        ''' <summary>The meal plan of an enrolment; both regimes Nenhum when none is recorded.</summary>
        Public Function DaMatriculaRefeicoes(idMatricula As Integer) As RefeicoesMatricula
            Dim rm As New RefeicoesMatricula With {.IDMatricula = idMatricula}
            Dim dt = Db.Q("SELECT m.fk_turma, coalesce(r.regimealmoco, 0) AS regimealmoco, coalesce(r.regimelanche, 0) AS regimelanche " &
                          "FROM matricula m LEFT JOIN refeicoesmatricula r ON r.fk_matricula = m.pk_matricula WHERE m.pk_matricula = @m", "m", idMatricula)
            If dt.Rows.Count = 0 Then Return rm
            Dim r = dt.Rows(0)
            rm.Turma = GetNomeTurma(Db.I(r, "fk_turma"))
            rm.RegimeAlmoco = CType(Db.I(r, "regimealmoco"), RefeicoesMatricula.RegimeAlimentar)
            rm.RegimeLanche = CType(Db.I(r, "regimelanche"), RefeicoesMatricula.RegimeAlimentar)
            Return rm
        End Function

        ''' <summary>The process number of the pupil of each enrolment given.</summary>
        Public Function GetIDsMatriculasNumeroProcesso(idsMatricula As List(Of Integer)) As Dictionary(Of Integer, Integer)
            Return Db.Q("SELECT m.pk_matricula, coalesce(a.numeroprocesso, 0) AS numeroprocesso FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno WHERE m.pk_matricula = ANY(@m)",
                        "m", Db.Arr(idsMatricula)).Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_matricula"), Function(r) Db.I(r, "numeroprocesso"))
        End Function

        ''' <summary>The name of the pupil of each enrolment given.</summary>
        Public Function GetIDsMatriculasNome(idsMatricula As List(Of Integer)) As Dictionary(Of Integer, String)
            Return Db.Q("SELECT m.pk_matricula, coalesce(a.nome, '') AS nome FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno WHERE m.pk_matricula = ANY(@m)",
                        "m", Db.Arr(idsMatricula)).Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_matricula"), Function(r) Db.Str(r, "nome"))
        End Function

    End Class

End Namespace
