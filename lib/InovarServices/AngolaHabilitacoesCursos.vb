Imports System.ComponentModel

Namespace InovarServices.Angola

    Partial Public Class AngolaHelper

        ''' <summary>The school year before the given one (an Angolan year runs inside one calendar year).</summary>
        Public Shared Function GetAnoAnterior(ano As Integer) As Integer
            Dim o = Db.S("SELECT max(ano) FROM anolectivo WHERE ano < @a", "a", ano)
            Return If(o Is Nothing OrElse IsDBNull(o), ano - 1, CInt(o))
        End Function

        ''' <summary>The text of the school year before the given one.</summary>
        Public Shared Function GetRealAnteriorAnoLetivo(ano As Integer) As String
            Return GetRealAnoLetivo(GetAnoAnterior(ano))
        End Function

    End Class

    Partial Public Class DisciplinaAvaliar
        ''' <summary>The term tests (prova trimestral) 1 to 3: the CPP recorded.</summary>
        Public Property PT1 As Object
            Get
                Return CPP1
            End Get
            Set(value As Object)
                CPP1 = value
            End Set
        End Property
        Public Property PT2 As Object
            Get
                Return CPP2
            End Get
            Set(value As Object)
                CPP2 = value
            End Set
        End Property
        Public Property PT3 As Object
            Get
                Return CPP3
            End Get
            Set(value As Object)
                CPP3 = value
            End Set
        End Property
        ''' <summary>The grade of the term asked last: CT3, else CT2, else CT1.</summary>
        ''' <summary>The teacher's tests (prova do professor) 1 to 3: the CPP recorded.</summary>
        Public ReadOnly Property PP1 As Object
            Get
                Return CPP1
            End Get
        End Property
        Public ReadOnly Property PP2 As Object
            Get
                Return CPP2
            End Get
        End Property
        Public ReadOnly Property PP3 As Object
            Get
                Return CPP3
            End Get
        End Property
        Public ReadOnly Property CT As Object
            Get
                Return If(CStr(CT3) <> "", CT3, If(CStr(CT2) <> "", CT2, CT1))
            End Get
        End Property
        ''' <summary>The exam grade (CPE) and the appeal exam grade (CR).</summary>
        Public Property EXA As Object
            Get
                Return CPE
            End Get
            Set(value As Object)
                CPE = value
            End Set
        End Property
        Public Property EXAR As Object
            Get
                Return CR
            End Get
            Set(value As Object)
                CR = value
            End Set
        End Property
    End Class

    Partial Public Class AlunoAvaliar
        ''' <summary>The enrolment's level.</summary>
        Public Property NivelId As Integer
        ''' <summary>The enrolment has an individual curriculum (CEI) or special educational needs.</summary>
        Public Property CEIOuNEE As Boolean
    End Class

    Partial Public Class AvaliacaoPorAlunoBase

        ''' <summary>The curricular matrix line of a subject in a class (0 when the class has none for it).</summary>
        Public Function GetIdMatriz(idDisciplina As Integer, idTurma As Integer, idNivel As Integer) As Integer
            Return Db.Int("SELECT coalesce(min(mc.pk_matrizcurricular), 0) FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                          "WHERE oc.fk_turma = @t AND mc.fk_disciplina = @d", "t", idTurma, "d", idDisciplina)
        End Function

        ''' <summary>Whether a subject (of a group of options, 0 for none) is in the class's official curriculum.</summary>
        Public Function Oficial(idTurma As Integer, idDisciplina As Integer, idGrupo As Integer) As Boolean
            Return Db.Int("SELECT count(*) FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                          "WHERE oc.fk_turma = @t AND mc.fk_disciplina = @d AND (@g = 0 OR coalesce(mc.fk_grupoopcaodisciplinar, 0) = @g)",
                          "t", idTurma, "d", idDisciplina, "g", idGrupo) > 0
        End Function

    End Class

    ''' <summary>
    ''' The record of evaluation of one subject of a class in Angola (all terms): per student of
    ''' the class, in the class's order, MAC, CPP and CT of each term, the exam (CPE), the final
    ''' (CF) and the annual grade (CAP) of the subject.
    ''' </summary>
    Public Class AN_1
        Public Class Aluno
            Public Property ordem As Integer
            Public Property nome As String = ""
            Public Property nee As Boolean
            Public Property mac1t As String = ""
            Public Property mac2t As String = ""
            Public Property mac3t As String = ""
            Public Property cpp1t As String = ""
            Public Property cpp2t As String = ""
            Public Property cpp3t As String = ""
            Public Property ct1t As String = ""
            Public Property ct2t As String = ""
            Public Property ct3t As String = ""
            Public Property cpe As String = ""
            Public Property cf As String = ""
            Public Property cap As String = ""
        End Class

        Public ReadOnly turma As InovarDal.DALENSINOBASICO.Turma
        Public ReadOnly lAlunos As New List(Of Aluno)

        Public Sub New(fkTurma As Integer, fkDisciplina As Integer)
            turma = New InovarDal.DALENSINOBASICO.Turma(fkTurma)
            Dim aval As New AvaliacaoPorAluno()
            For Each r As DataRow In AlunosTurma(fkTurma).Rows
                Dim a = aval.GetAluno(Db.I(r, "fk_aluno"), turma.AnoLectivo, fkTurma)
                Dim d = a.Disciplinas.Find(Function(x) x.DisciplinaId = fkDisciplina)
                Dim al As New Aluno With {.ordem = Db.I(r, "numero"), .nome = a.Nome, .nee = Db.B(r, "nee")}
                If d IsNot Nothing Then
                    al.mac1t = CStr(d.MAC1) : al.mac2t = CStr(d.MAC2) : al.mac3t = CStr(d.MAC3)
                    al.cpp1t = CStr(d.CPP1) : al.cpp2t = CStr(d.CPP2) : al.cpp3t = CStr(d.CPP3)
                    al.ct1t = CStr(d.CT1) : al.ct2t = CStr(d.CT2) : al.ct3t = CStr(d.CT3)
                    al.cpe = CStr(d.CPE) : al.cf = CStr(d.CF) : al.cap = CStr(d.CAP)
                End If
                lAlunos.Add(al)
            Next
        End Sub

        ''' <summary>The students enrolled in the class, by their number in it.</summary>
        Friend Shared Function AlunosTurma(fkTurma As Integer) As DataTable
            Return Db.Q("SELECT m.pk_matricula, m.fk_aluno, coalesce(m.numero, 0) AS numero, (coalesce(m.alunocomnee, false) OR coalesce(m.cei, false)) AS nee " &
                        "FROM matricula m JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t ORDER BY coalesce(m.numero, 0), i.nome", "t", fkTurma)
        End Function
    End Class

    ''' <summary>
    ''' The record of the evaluation parameters of one subject of a class in one term (Angola):
    ''' the subject's parameters (parametrocurriculodisciplina of its matrix line) and, per
    ''' student, the grade of each parameter and the term grade.
    ''' </summary>
    Public Class AN_3
        Public Class Parametro
            Public Property Id As Integer
            Public Property Parametro As String = ""
        End Class

        Public Class Aluno
            Public Property ordem As Integer
            Public Property nome As String = ""
            Public Property aval As String = ""
            Public Property dicParametros As New Dictionary(Of Parametro, String)
        End Class

        Public ReadOnly turma As InovarDal.DALENSINOBASICO.Turma
        Public ReadOnly lAlunos As New List(Of Aluno)
        Public ReadOnly lParametros As New List(Of Parametro)

        Public Sub New(fkTurma As Integer, fkDisciplina As Integer, periodo As Integer)
            turma = New InovarDal.DALENSINOBASICO.Turma(fkTurma)
            For Each r As DataRow In Db.Q("SELECT p.pk_parametrocurriculodisciplina, coalesce(p.parametro, '') AS parametro FROM parametrocurriculodisciplina p " &
                                          "JOIN ofertacurricular oc ON oc.fk_matrizcurricular = p.fk_matrizcurricular JOIN matrizcurricular mc ON mc.pk_matrizcurricular = p.fk_matrizcurricular " &
                                          "WHERE oc.fk_turma = @t AND mc.fk_disciplina = @d AND (p.anolectivo IS NULL OR p.anolectivo = @a) ORDER BY p.ordem, p.pk_parametrocurriculodisciplina",
                                          "t", fkTurma, "d", fkDisciplina, "a", turma.AnoLectivo).Rows
                lParametros.Add(New Parametro With {.Id = Db.I(r, "pk_parametrocurriculodisciplina"), .Parametro = Db.Str(r, "parametro")})
            Next
            For Each r As DataRow In AN_1.AlunosTurma(fkTurma).Rows
                Dim mat = Db.I(r, "pk_matricula")
                Dim al As New Aluno With {.ordem = Db.I(r, "numero"),
                    .nome = CStr(If(Db.S("SELECT nome FROM identaluno WHERE pk_identaluno = @a", "a", Db.I(r, "fk_aluno")), "")),
                    .aval = CStr(If(Db.S("SELECT nota FROM avaliacaodisciplina WHERE fk_matricula = @m AND fk_disciplina = @d AND periodo = @p LIMIT 1",
                                          "m", mat, "d", fkDisciplina, "p", periodo), ""))}
                For Each p In lParametros
                    al.dicParametros(p) = CStr(If(Db.S("SELECT nota FROM avaliacaoparametro WHERE fk_matricula = @m AND fk_parametrocurriculodisciplina = @p AND periodo = @t LIMIT 1",
                                                        "m", mat, "p", p.Id, "t", periodo), ""))
                Next
                lAlunos.Add(al)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' The qualifications of the technical-professional education (RETEP) of Angola: the
    ''' qualification of a student (table angolahabilitacao) and its subjects with final grades.
    ''' </summary>
    Public Class GestorDeHabilitacoes

        Public Class Habilitacao
            Public Property IsNew As Boolean = True
            Public Property Id As Integer
            Public Property Fk_Aluno As Integer
            Public Property CodInterno As Integer
            Public Property Folha As String = ""
            Public Property Livro As String = ""
            Public Property Media As String = ""
            Public Property Pat As String = ""
        End Class

        Public Class DisciplinaHabilitacao
            Public Property Fk_Disciplina As Integer
            Public Property Disciplina As String = ""
            Public Property Final As String = ""
        End Class

        Public Class HabilitacaoRetep
            Public Property Habs As New Habilitacao
            Public Property Disciplinas As New List(Of DisciplinaHabilitacao)
        End Class

        Public Function GetHabilitacaoRetep(idAluno As Integer) As HabilitacaoRetep
            Dim res As New HabilitacaoRetep
            res.Habs.Fk_Aluno = idAluno
            Dim dt = Db.Q("SELECT pk_angolahabilitacao, coalesce(codinterno, 0) AS codinterno, coalesce(folha, '') AS folha, coalesce(livro, '') AS livro, " &
                          "coalesce(media, '') AS media, coalesce(pat, '') AS pat FROM angolahabilitacao WHERE fk_aluno = @a ORDER BY pk_angolahabilitacao DESC LIMIT 1", "a", idAluno)
            If dt.Rows.Count = 0 Then Return res
            Dim r = dt.Rows(0)
            res.Habs = New Habilitacao With {.IsNew = False, .Id = Db.I(r, "pk_angolahabilitacao"), .Fk_Aluno = idAluno, .CodInterno = Db.I(r, "codinterno"),
                .Folha = Db.Str(r, "folha"), .Livro = Db.Str(r, "livro"), .Media = Db.Str(r, "media"), .Pat = Db.Str(r, "pat")}
            res.Disciplinas = Db.Q("SELECT h.fk_disciplina, coalesce(d.nomeextenso, d.nome, '') AS nome, coalesce(h.final, '') AS final FROM angolahabilitacaodisciplina h " &
                                   "LEFT JOIN disciplina d ON d.pk_disciplina = h.fk_disciplina WHERE h.fk_angolahabilitacao = @h ORDER BY h.ordem, d.nomeextenso", "h", res.Habs.Id) _
                .Rows.Cast(Of DataRow)().Select(Function(x) New DisciplinaHabilitacao With {.Fk_Disciplina = Db.I(x, "fk_disciplina"), .Disciplina = Db.Str(x, "nome"), .Final = Db.Str(x, "final")}).ToList()
            Return res
        End Function

    End Class

End Namespace

Namespace InovarServices.Cursos

    ''' <summary>The training components of a technical course of Angola.</summary>
    Public Enum ComponenteFormacao
        <Description("Sociocultural")> SocioCultural = 1
        <Description("Científica")> Cientifica = 2
        <Description("Técnica, Tecnológica e Prática")> Tecnica = 3
    End Enum

    ''' <summary>A technical course of Angola (table angolacurso) with its subjects and the components they belong to in each year.</summary>
    Public Class Curso

        Public Class Distribuicao
            Public Property Ano As Integer
            Public Property Componentes As New List(Of ComponenteFormacao)
        End Class

        Public Class DisciplinaCurso
            Public Property IDDisciplina As Integer
            Public Property Distribuicao As New List(Of Distribuicao)
        End Class

        Public Property Id As Integer
        Public Property Nome As String = ""
        Public Property AreaFormacao As String = ""
        Public Property Disciplinas As New List(Of DisciplinaCurso)

        Public Function CursoByID(id As Integer) As Curso
            Dim c As New Curso With {.Id = id}
            Dim dt = Db.Q("SELECT coalesce(nome, '') AS nome, coalesce(areaformacao, '') AS areaformacao FROM angolacurso WHERE pk_angolacurso = @c", "c", id)
            If dt.Rows.Count > 0 Then c.Nome = Db.Str(dt.Rows(0), "nome") : c.AreaFormacao = Db.Str(dt.Rows(0), "areaformacao")
            For Each g In Db.Q("SELECT fk_disciplina, coalesce(ano, 0) AS ano, coalesce(componente, 0) AS componente FROM angolacursodisciplina WHERE fk_angolacurso = @c ORDER BY fk_disciplina, ano",
                               "c", id).Rows.Cast(Of DataRow)().GroupBy(Function(r) Db.I(r, "fk_disciplina"))
                c.Disciplinas.Add(New DisciplinaCurso With {.IDDisciplina = g.Key,
                    .Distribuicao = g.GroupBy(Function(r) Db.I(r, "ano")).Select(Function(a) New Distribuicao With {.Ano = a.Key,
                        .Componentes = a.Select(Function(r) CType(Db.I(r, "componente"), ComponenteFormacao)).ToList()}).ToList()})
            Next
            Return c
        End Function

    End Class

End Namespace

Namespace InovarServices.Angola

    ''' <summary>The situations of an enrolment (situacaodamatricula keys) that the Angolan reports annotate.</summary>
    Public Enum EstadoMatricula
        Normal = 1
        Anulada = 2
        Transferido = 3
        MudouTurma = 7
        Assistente = 9
        Abandono = 10
        ExcluidoPorFaltas = 11
    End Enum

End Namespace
