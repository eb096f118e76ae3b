Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    Partial Public Class HabilitacaoService

        ''' <summary>A student with a 3rd-cycle qualification, with his class of that year.</summary>
        Partial Public Class AlunoTurmaHabilitacoesBasico
            Public Property IdAluno As Integer
            Public Property Processo As Integer
            Public Property Nome As String = ""
            Public Property NomeTurma As String = ""
        End Class

        ''' <summary>
        ''' The students whose 3rd-cycle qualification (regular or CEF) was concluded in the school
        ''' year given (anolectivo9ano), with the class of their latest enrolment of that year.
        ''' </summary>
        Public Shared Function GetAlunosComHabilitacao(anoLetivo As Integer) As List(Of AlunoTurmaHabilitacoesBasico)
            Return Db.Q("SELECT i.pk_identaluno, coalesce(i.numeroprocesso, 0) AS numeroprocesso, coalesce(i.nome, '') AS nome, " &
                        "coalesce((SELECT t.designacao FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.fk_aluno = i.pk_identaluno AND t.anolectivo = @a " &
                        "ORDER BY m.pk_matricula DESC LIMIT 1), '') AS turma " &
                        "FROM identaluno i WHERE i.pk_identaluno IN (SELECT fk_aluno FROM habilitacoes3ciclo WHERE anolectivo9ano = @a " &
                        "UNION SELECT fk_aluno FROM habilitacoes3ciclocef WHERE anolectivo9ano = @a)", "a", anoLetivo).Rows.Cast(Of DataRow)() _
                .Select(Function(r) New AlunoTurmaHabilitacoesBasico With {.IdAluno = Db.I(r, "pk_identaluno"), .Processo = Db.I(r, "numeroprocesso"),
                                                                            .Nome = Db.Str(r, "nome"), .NomeTurma = Db.Str(r, "turma")}).ToList()
        End Function

    End Class

    Partial Public Class ImagensService

        ''' <summary>The latest photo of each student given that has one (table imagem).</summary>
        Public Function DaFotosAlunos(idsAlunos As List(Of Integer)) As Dictionary(Of Integer, Byte())
            Return Db.Q("SELECT DISTINCT ON (fk_aluno) fk_aluno, foto FROM imagem WHERE fk_aluno = ANY(@a) AND foto IS NOT NULL ORDER BY fk_aluno, pk_imagem DESC",
                        "a", Db.Arr(idsAlunos)).Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "fk_aluno"), Function(r) Db.Bytes(r, "foto"))
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoSecundario

    ''' <summary>The secondary-education qualifications (table habilitacoessecundario).</summary>
    Partial Public Class HabilitacoesService

        ''' <summary>A student with a secondary qualification, with his class of that year.</summary>
        Partial Public Class AlunoTurmaHabilitacoesSecundario
            Public Property IdAluno As Integer
            Public Property Processo As Integer
            Public Property Nome As String = ""
            Public Property NomeTurma As String = ""
        End Class

        ''' <summary>
        ''' The students whose active secondary qualification was concluded in the school year given,
        ''' with the class of their latest enrolment of that year.
        ''' </summary>
        Public Shared Function GetAlunosComHabilitacao(anoLetivo As Integer) As List(Of AlunoTurmaHabilitacoesSecundario)
            Return Db.Q("SELECT i.pk_identaluno, coalesce(i.numeroprocesso, 0) AS numeroprocesso, coalesce(i.nome, '') AS nome, " &
                        "coalesce((SELECT t.designacao FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.fk_aluno = i.pk_identaluno AND t.anolectivo = @a " &
                        "ORDER BY m.pk_matricula DESC LIMIT 1), '') AS turma " &
                        "FROM identaluno i WHERE i.pk_identaluno IN (SELECT fk_aluno FROM habilitacoessecundario WHERE anolectivoconclusao = @a AND coalesce(activo, true))",
                        "a", anoLetivo).Rows.Cast(Of DataRow)() _
                .Select(Function(r) New AlunoTurmaHabilitacoesSecundario With {.IdAluno = Db.I(r, "pk_identaluno"), .Processo = Db.I(r, "numeroprocesso"),
                                                                                .Nome = Db.Str(r, "nome"), .NomeTurma = Db.Str(r, "turma")}).ToList()
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class AnoLetivoService

        ''' <summary>
        ''' The school years of the regular and of the professional applications (tables anolectivo),
        ''' newest first: the year it starts in and its text ("2023/2024").
        ''' </summary>
        Public Shared Function GetAnosLectivosAlunosEProfissional() As Dictionary(Of Integer, String)
            Const sel As String = "SELECT DISTINCT ano FROM anolectivo WHERE ano IS NOT NULL"
            Dim anos As New HashSet(Of Integer)(Db.Ints(sel))
            anos.UnionWith(InovarProfissionalDAL.DAL.DbProfissional.PQ(sel).Rows.Cast(Of DataRow)().Where(Function(r) Not IsDBNull(r(0))).Select(Function(r) CInt(r(0))))
            Return anos.OrderByDescending(Function(a) a).ToDictionary(Function(a) a, Function(a) a & "/" & (a + 1))
        End Function

    End Class

    Partial Public Class AlunoService

        ''' <summary>The students given that have no 9th-grade enrolment that concluded the cycle.</summary>
        Public Function AlunosNaoConcluiram3Ciclo(idsAlunos As List(Of Integer), matriculas As Dictionary(Of Integer, DTOMatricula3Ciclo)) As List(Of Integer)
            If idsAlunos Is Nothing Then Return New List(Of Integer)
            If matriculas Is Nothing Then matriculas = GetMatriculas3Ciclo(idsAlunos)
            Return idsAlunos.Where(Function(a) Not (matriculas.ContainsKey(a) AndAlso matriculas(a).Conclui)).Distinct().ToList()
        End Function

    End Class

    Partial Public Class UtilService

        ''' <summary>The districts (table distritos_misi) by key, by name.</summary>
        Public Function Get_Distritos() As Dictionary(Of Integer, String)
            Return Db.Q("SELECT pk_distritos_misi, coalesce(distrito, '') AS nome FROM distritos_misi ORDER BY 2").Rows.Cast(Of DataRow)() _
                .ToDictionary(Function(r) Db.I(r, "pk_distritos_misi"), Function(r) Db.Str(r, "nome"))
        End Function

        ''' <summary>The municipalities of a district (their code starts with the district's code), by name.</summary>
        Public Function Get_Concelhos(pkDistrito As Integer) As Dictionary(Of Integer, String)
            Return Db.Q("SELECT c.pk_concelhos_misi, coalesce(c.concelho, '') AS nome FROM concelhos_misi c JOIN distritos_misi d ON d.pk_distritos_misi = @d " &
                        "WHERE c.codigo LIKE d.codigo || '%' ORDER BY 2", "d", pkDistrito).Rows.Cast(Of DataRow)() _
                .ToDictionary(Function(r) Db.I(r, "pk_concelhos_misi"), Function(r) Db.Str(r, "nome"))
        End Function

        ''' <summary>
        ''' The parishes of a municipality (their code starts with the municipality's code) that are not
        ''' extinct, by name; the parish idFreguesiaAtual is kept even when extinct (-1: none).
        ''' </summary>
        Public Function Get_FreguesiasNaoExtintas(pkConcelho As Integer, idFreguesiaAtual As Integer) As Dictionary(Of Integer, String)
            Return Db.Q("SELECT f.pk_freguesias_misi, coalesce(f.freguesia, '') AS nome FROM freguesias_misi f JOIN concelhos_misi c ON c.pk_concelhos_misi = @c " &
                        "WHERE f.codigo LIKE c.codigo || '%' AND (NOT coalesce(f.extinta, false) OR f.pk_freguesias_misi = @f) ORDER BY 2",
                        "c", pkConcelho, "f", idFreguesiaAtual).Rows.Cast(Of DataRow)() _
                .ToDictionary(Function(r) Db.I(r, "pk_freguesias_misi"), Function(r) Db.Str(r, "nome"))
        End Function

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    Partial Public Class DTODisciplinasTurma
        ''' <summary>The name of the teacher of the subject.</summary>
        Public Property Professor As String = ""
    End Class

End Namespace

Namespace InovarServices.AcessoMenusAlunos

    Partial Public Class ConfiguracaoDeAcesso
        ''' <summary>True when the profile may save: edit or insert.</summary>
        Public ReadOnly Property Gravar As Boolean
            Get
                Return PEditar OrElse PInserir
            End Get
        End Property
    End Class

End Namespace
