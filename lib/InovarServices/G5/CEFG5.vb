Namespace InovarServices

    Partial Public Class ECTService

        ''' <summary>The name of the pupil of an enrolment in the work-context training (matriculaalunocefect).</summary>
        Public Function Get_NomeAlunoFromPKMatriculaECT(pkMatriculaAlunoCEFECT As Integer) As String
            Dim o = Db.S("SELECT coalesce(i.nome, '') FROM matriculaalunocefect e JOIN identaluno i ON i.pk_identaluno = e.fk_aluno WHERE e.pk_matriculaalunocefect = @e",
                         "e", pkMatriculaAlunoCEFECT)
            Return If(o Is Nothing OrElse IsDBNull(o), "", CStr(o))
        End Function

    End Class

End Namespace

Namespace InovarProfissionalDAL.DAL

    ''' <summary>The companies where the CEF pupils do their work-context training.</summary>
    Partial Public Class EmpresaService

        ''' <summary>The company of an enrolment in the work-context training.</summary>
        Public Function DaNomeEmpresaPelaMatriculaAlunoCEFECT(pkMatriculaAlunoCEFECT As Integer) As String
            Dim o = InovarServices.Db.S("SELECT coalesce(p.designacaosocial, '') FROM matriculaalunocefect e JOIN empresa p ON p.pk_empresa = e.fk_empresa WHERE e.pk_matriculaalunocefect = @e",
                         "e", pkMatriculaAlunoCEFECT)
            Return If(o Is Nothing OrElse IsDBNull(o), "", CStr(o))
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    ''' <summary>The printouts of the education and training courses (CEF).</summary>
    Partial Public Class ImpressaoCEFService

        ''' <summary>
        ''' The summaries of a pupil's work-context training (CEF009): one row per day recorded, with
        ''' the enrolment in the training (FK_MatriculaAlunoCEFECT), the date, the hours and the summary.
        ''' </summary>
        Public Function GetMapaCEF009(idAluno As Integer) As DataTable
            Dim dt = Db.Q("SELECT s.fk_matriculaalunocefect AS ""FK_MatriculaAlunoCEFECT"", s.data::date AS ""Data"", coalesce(s.horas, 0) AS ""Horas"", " &
                          "coalesce(s.sumario, '') AS ""Sumario"" FROM sumarioalunocefect s JOIN matriculaalunocefect e ON e.pk_matriculaalunocefect = s.fk_matriculaalunocefect " &
                          "WHERE e.fk_aluno = @a ORDER BY s.fk_matriculaalunocefect, s.data", "a", idAluno)
            dt.TableName = "CEF009"
            Return dt
        End Function

        ''' <summary>
        ''' The summaries written by a teacher in a class (CEF010): one row per lesson, with the date,
        ''' the subject, the lesson number and the summary.
        ''' </summary>
        Public Function GetMapaCEF010(pkTurma As Integer, pkProfessor As Integer) As DataTable
            Dim dt = Db.Q("SELECT s.data AS ""Data"", coalesce(d.nomeextenso, d.nome, '') AS ""Disciplina"", coalesce(s.numero, 0) AS ""Numero"", " &
                          "coalesce(s.horainicio, '') AS ""HoraInicio"", coalesce(s.horatermo, '') AS ""HoraTermo"", coalesce(s.sumario, '') AS ""Sumario"" " &
                          "FROM sumarioturma s LEFT JOIN disciplina d ON d.pk_disciplina = s.fk_disciplina WHERE s.fk_turma = @t AND s.fk_professor = @p " &
                          "ORDER BY s.data, s.horainicio", "t", pkTurma, "p", pkProfessor)
            dt.TableName = "CEF010"
            Return dt
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class UtilService

        ''' <summary>
        ''' The grade of the practical component of a CEF course: two parts of the work-context
        ''' training (ECT) and one of the final aptitude test (PAF), rounded; the ECT alone when
        ''' there is no PAF.
        ''' </summary>
        Public Function DaMediaComponentePraticaCEF(ect As Integer, paf As Integer) As Integer
            If paf <= 0 Then Return ect
            Return CInt(Math.Round((2 * ect + paf) / 3.0, MidpointRounding.AwayFromZero))
        End Function

        ''' <summary>
        ''' The final grade of a CEF course: the sociocultural, scientific and practical components
        ''' once and the technological one twice, over five, rounded.
        ''' </summary>
        Public Function DaClassificacaoFinalCursoCEF(sociocultural As Integer, cientifica As Integer, tecnologica As Integer, pratica As Integer) As Integer
            Return CInt(Math.Round((sociocultural + cientifica + 2 * tecnologica + pratica) / 5.0, MidpointRounding.AwayFromZero))
        End Function

        ''' <summary>The type of CEF course of a level as the certificates name it (table cursoceftipo); empty when none.</summary>
        Public Function GetTipoTermoCEF(fkNivel As Integer) As String
            Dim o = Db.S("SELECT coalesce(tipo, '') FROM cursoceftipo WHERE fk_nivel = @n", "n", fkNivel)
            Return If(o Is Nothing OrElse IsDBNull(o), "", CStr(o))
        End Function

    End Class

    Partial Public Class ImpressaoCEFService

        ''' <summary>The code and area of education and training of a course (curso.areaformacao); the text given when the course has none.</summary>
        Public Shared Function GetAreaFormacao(pkCurso As Integer, seVazio As String) As String
            Dim o = Db.S("SELECT coalesce(areaformacao, '') FROM curso WHERE pk_curso = @c", "c", pkCurso)
            Dim s = If(o Is Nothing OrElse IsDBNull(o), "", CStr(o)).Trim()
            Return If(s = "", seVazio, s)
        End Function

    End Class

    Partial Public Class ImpressoesServiceNovoLayout

        ''' <summary>
        ''' Whether a CEF pupil of a school year gets a certificate of his qualification: Item1 when
        ''' his CEF qualification record exists and is complete; Item2 1 when it gives the
        ''' qualification diploma (CEF005: it has the final average of each component), 2 when only
        ''' the school certificate (CEF004).
        ''' </summary>
        Public Function VerificaSeImprimeCertidaoEQual(pkAluno As Integer, fkAno As Integer) As Tuple(Of Boolean, Integer)
            Dim dt = Db.Q("SELECT mediasociocultural, mediacientifica, mediatecnologica, ect FROM habilitacoes3ciclocef WHERE fk_aluno = @a ORDER BY pk_habilitacoes3ciclocef DESC LIMIT 1",
                          "a", pkAluno)
            If dt.Rows.Count = 0 Then Return Tuple.Create(False, 0)
            Dim r = dt.Rows(0)
            Dim completo = {"mediasociocultural", "mediacientifica", "mediatecnologica", "ect"}.All(Function(c) Not IsDBNull(r(c)))
            Return Tuple.Create(True, If(completo, 1, 2))
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class UtilService

        Public Function DaMediaComponentePraticaCEF(ect As Integer, paf As Integer) As Integer
            Return New EnsinoBasico.UtilService().DaMediaComponentePraticaCEF(ect, paf)
        End Function

        Public Function DaClassificacaoFinalCursoCEF(sociocultural As Integer, cientifica As Integer, tecnologica As Integer, pratica As Integer) As Integer
            Return New EnsinoBasico.UtilService().DaClassificacaoFinalCursoCEF(sociocultural, cientifica, tecnologica, pratica)
        End Function

        Public Function GetTipoTermoCEF(fkNivel As Integer) As String
            Return New EnsinoBasico.UtilService().GetTipoTermoCEF(fkNivel)
        End Function

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    ''' <summary>A pupil's path in one level of education: the years he attended in it and whether any was in a CEF course.</summary>
    Partial Public Class DTOVerificaPercurso
        Public Property IsCEF As Boolean
        Public Property FK_Anos As New List(Of Integer)
    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class AlunoService

        ''' <summary>
        ''' The pupil's path in the 2nd and 3rd cycles and in secondary education (every level is
        ''' present): the school years (turma.fk_ano) of his enrolments in classes of the level, and
        ''' whether one of those classes belongs to a CEF course (curso.cef).
        ''' </summary>
        Public Function VerificaPercursoAluno(pkAluno As Integer) As Dictionary(Of EnsinoBasico.NivelEnsino, DALDTOs.DTOVerificaPercurso)
            Dim res As New Dictionary(Of EnsinoBasico.NivelEnsino, DALDTOs.DTOVerificaPercurso)
            For Each n In {EnsinoBasico.NivelEnsino.Segundo_Ciclo, EnsinoBasico.NivelEnsino.Terceiro_Ciclo, EnsinoBasico.NivelEnsino.Secundario}
                res(n) = New DALDTOs.DTOVerificaPercurso
            Next
            For Each r As DataRow In Db.Q("SELECT DISTINCT na.fk_nivelensino, t.fk_ano, coalesce(c.cef, false) AS cef FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                                          "JOIN nivelensinoano na ON na.fk_ano = t.fk_ano LEFT JOIN curso c ON c.pk_curso = t.fk_curso " &
                                          "WHERE m.fk_aluno = @a AND na.fk_nivelensino IN (3, 4, 5) ORDER BY t.fk_ano", "a", pkAluno).Rows
                Dim p = res(CType(Db.I(r, "fk_nivelensino"), EnsinoBasico.NivelEnsino))
                If Not p.FK_Anos.Contains(Db.I(r, "fk_ano")) Then p.FK_Anos.Add(Db.I(r, "fk_ano"))
                p.IsCEF = p.IsCEF OrElse Db.B(r, "cef")
            Next
            Return res
        End Function

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    ''' <summary>The enrolment's class, its "transita" text and the date of the pupil's CEF diploma, read from the enrolment.</summary>
    Partial Public Class DTOMatriculaCEFConclusao

        Private _dados As DataRow

        Private ReadOnly Property Dados As DataRow
            Get
                If _dados Is Nothing Then
                    Dim dt = Db.Q("SELECT coalesce(m.fk_turma, 0) AS fk_turma, coalesce(m.transitaextenso, '') AS transitaextenso, " &
                                  "coalesce((SELECT to_char(h.datadiploma, 'DD-MM-YYYY') FROM habilitacoes3ciclocef h WHERE h.fk_aluno = m.fk_aluno " &
                                  "ORDER BY h.pk_habilitacoes3ciclocef DESC LIMIT 1), '') AS datadiploma FROM matricula m WHERE m.pk_matricula = @m", "m", PK_Matricula)
                    If dt.Rows.Count = 0 Then dt.Rows.Add(dt.NewRow())
                    _dados = dt.Rows(0)
                End If
                Return _dados
            End Get
        End Property

        Public ReadOnly Property PK_Turma As Integer
            Get
                Return Db.I(Dados, "fk_turma")
            End Get
        End Property

        Public ReadOnly Property TransitaExtenso As String
            Get
                Return Db.Str(Dados, "transitaextenso")
            End Get
        End Property

        Public ReadOnly Property DataDiploma As String
            Get
                Return Db.Str(Dados, "datadiploma")
            End Get
        End Property

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class ImpressaoCEFService

        ''' <summary>
        ''' The CEF record of a pupil in a level of education (3 = 2nd cycle, 4 = 3rd cycle, 5 =
        ''' secondary): one row per year and subject of his enrolments in CEF classes of the level
        ''' (Ano, AnoLectivo, Disciplina, Nota: the final grade, else the last term's), with, on
        ''' every row, FezNivelEnsinoTodo (he attended every year of the level), AnoLectivoConclusao
        ''' (his last school year in it) and Media (the rounded average of the numeric grades).
        ''' </summary>
        Private Shared Function PercursoCEF(pkAluno As Integer, nivel As Integer) As DataTable
            Dim dt = Db.Q("SELECT coalesce(n.designacao, '') AS ""Ano"", t.anolectivo AS ""AnoLectivo"", coalesce(d.nomeextenso, d.nome, '') AS ""Disciplina"", " &
                          "coalesce((SELECT coalesce(nullif(av.nota, ''), '') FROM avaliacaodisciplina av WHERE av.fk_matricula = m.pk_matricula AND av.fk_disciplina = d.pk_disciplina " &
                          "ORDER BY av.periodo DESC LIMIT 1), '') AS ""Nota"", t.fk_ano FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                          "JOIN curso c ON c.pk_curso = t.fk_curso AND coalesce(c.cef, false) JOIN nivelensinoano na ON na.fk_ano = t.fk_ano AND na.fk_nivelensino = @n " &
                          "LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano JOIN ofertacurricular oc ON oc.fk_turma = t.pk_turma " &
                          "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                          "WHERE m.fk_aluno = @a ORDER BY t.anolectivo, mc.ordem, d.nomeextenso", "a", pkAluno, "n", nivel)
            dt.TableName = "PercursoCEF"
            dt.Columns.Add("FezNivelEnsinoTodo", GetType(Boolean))
            dt.Columns.Add("AnoLectivoConclusao", GetType(Integer))
            dt.Columns.Add("Media", GetType(Integer))
            If dt.Rows.Count = 0 Then Return dt
            Dim anosNivel = Db.Int("SELECT count(*) FROM nivelensinoano WHERE fk_nivelensino = @n", "n", nivel)
            Dim feitos = dt.Rows.Cast(Of DataRow)().Select(Function(r) Db.I(r, "fk_ano")).Distinct().Count()
            Dim notas = dt.Rows.Cast(Of DataRow)().Select(Function(r) Db.Str(r, "Nota").Replace(",", ".")).Where(Function(s) IsNumeric(s)) _
                .Select(Function(s) Double.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToList()
            Dim media = If(notas.Count = 0, 0, CInt(Math.Round(notas.Average(), MidpointRounding.AwayFromZero)))
            Dim ultimo = dt.Rows.Cast(Of DataRow)().Max(Function(r) Db.I(r, "AnoLectivo"))
            For Each r As DataRow In dt.Rows
                r("FezNivelEnsinoTodo") = anosNivel > 0 AndAlso feitos >= anosNivel
                r("AnoLectivoConclusao") = ultimo
                r("Media") = media
            Next
            dt.Columns.Remove("fk_ano")
            Return dt
        End Function

        Public Function ImprimirMapaCEF04_2Ciclo(pkAluno As Integer) As DataTable
            Return PercursoCEF(pkAluno, NivelEnsino.Segundo_Ciclo)
        End Function

        Public Function ImprimirMapaCEF04_3Ciclo(pkAluno As Integer) As DataTable
            Return PercursoCEF(pkAluno, NivelEnsino.Terceiro_Ciclo)
        End Function

        Public Function ImprimirMapaCEF04_SEC(pkAluno As Integer) As DataTable
            Return PercursoCEF(pkAluno, NivelEnsino.Secundario)
        End Function

        Public Function ImprimirMapaCEF05_2Ciclo(pkAluno As Integer) As DataTable
            Return PercursoCEF(pkAluno, NivelEnsino.Segundo_Ciclo)
        End Function

        Public Function ImprimirMapaCEF05_3Ciclo(pkAluno As Integer) As DataTable
            Return PercursoCEF(pkAluno, NivelEnsino.Terceiro_Ciclo)
        End Function

        Public Function ImprimirMapaCEF05_SEC(pkAluno As Integer) As DataTable
            Return PercursoCEF(pkAluno, NivelEnsino.Secundario)
        End Function

    End Class

End Namespace
