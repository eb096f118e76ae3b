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
        ''' Whether a CEF pupil of a school year gets a certificate of habilitation (certidão) rather
        ''' than the certificate of qualifications (CEF003): Item1 when he has a CEF qualification
        ''' record that does not give him the qualification (not every component average, the ECT and
        ''' the PAF at least 3); Item2 1 when the record has the final average of each component
        ''' (CEF005), 2 when not (CEF004).
        ''' </summary>
        Public Function VerificaSeImprimeCertidaoEQual(pkAluno As Integer, fkAno As Integer) As Tuple(Of Boolean, Integer)
            Dim dt = Db.Q("SELECT mediasociocultural, mediacientifica, mediatecnologica, ect, paf FROM habilitacoes3ciclocef WHERE fk_aluno = @a ORDER BY pk_habilitacoes3ciclocef DESC LIMIT 1",
                          "a", pkAluno)
            If dt.Rows.Count = 0 Then Return Tuple.Create(False, 0)
            Dim r = dt.Rows(0)
            Dim completo = {"mediasociocultural", "mediacientifica", "mediatecnologica", "ect"}.All(Function(c) Not IsDBNull(r(c)))
            Dim qualificado = {"mediasociocultural", "mediacientifica", "mediatecnologica", "ect", "paf"}.All(Function(c) Not IsDBNull(r(c)) AndAlso CDbl(r(c)) >= 3)
            Return Tuple.Create(Not qualificado, If(completo, 1, 2))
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
        ''' The pupil's path in the 1st, 2nd and 3rd cycles and in secondary education (every level is
        ''' present): the school years (turma.fk_ano) of his enrolments in classes of the level, and
        ''' whether one of those classes belongs to a CEF course (curso.cef).
        ''' </summary>
        Public Function VerificaPercursoAluno(pkAluno As Integer) As Dictionary(Of EnsinoBasico.NivelEnsino, DALDTOs.DTOVerificaPercurso)
            Dim res As New Dictionary(Of EnsinoBasico.NivelEnsino, DALDTOs.DTOVerificaPercurso)
            For Each n In {EnsinoBasico.NivelEnsino.EB1, EnsinoBasico.NivelEnsino.Segundo_Ciclo, EnsinoBasico.NivelEnsino.Terceiro_Ciclo, EnsinoBasico.NivelEnsino.Secundario}
                res(n) = New DALDTOs.DTOVerificaPercurso
            Next
            For Each r As DataRow In Db.Q("SELECT DISTINCT na.fk_nivelensino, t.fk_ano, coalesce(c.cef, false) AS cef FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                                          "JOIN nivelensinoano na ON na.fk_ano = t.fk_ano LEFT JOIN curso c ON c.pk_curso = t.fk_curso " &
                                          "WHERE m.fk_aluno = @a AND na.fk_nivelensino IN (2, 3, 4, 5) ORDER BY t.fk_ano", "a", pkAluno).Rows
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

Namespace InovarServices.EnsinoBasico

    Partial Public Class UtilService

        ''' <summary>The final grade of a CEF course that ends with the school certificate: the average of the sociocultural and scientific components, rounded.</summary>
        Public Function DaClassificacaoFinalCursoCEF(sociocultural As Integer, cientifica As Integer) As Integer
            Return CInt(Math.Round((sociocultural + cientifica) / 2.0, MidpointRounding.AwayFromZero))
        End Function

    End Class

    Partial Public Class TurmaService

        ''' <summary>The number of school years of the CEF course of a class (curso.duracao; 1 when not set).</summary>
        Public Function Get_NumeroDeAnosTurmaCEFContem(pkTurma As Integer) As Integer
            Dim n = Db.Int("SELECT coalesce(c.duracao, 0) FROM turma t JOIN curso c ON c.pk_curso = t.fk_curso WHERE t.pk_turma = @t", "t", pkTurma)
            Return If(n <= 0, 1, n)
        End Function

    End Class

    Partial Public Class ImpressaoCEFService

        ''' <summary>The summaries written by a teacher in a class between two dates (CEF006).</summary>
        Public Function GetMapaCEF006(pkTurma As Integer, pkProfessor As Integer, inicio As Date, termo As Date) As DataTable
            Dim dt = Db.Q("SELECT s.data AS ""Data"", coalesce(d.nomeextenso, d.nome, '') AS ""Disciplina"", coalesce(s.numero, 0) AS ""Numero"", " &
                          "coalesce(s.horainicio, '') AS ""HoraInicio"", coalesce(s.horatermo, '') AS ""HoraTermo"", coalesce(s.sumario, '') AS ""Sumario"" " &
                          "FROM sumarioturma s LEFT JOIN disciplina d ON d.pk_disciplina = s.fk_disciplina WHERE s.fk_turma = @t AND s.fk_professor = @p " &
                          "AND s.data BETWEEN @i AND @f ORDER BY s.data, s.horainicio", "t", pkTurma, "p", pkProfessor, "i", inicio.Date, "f", termo.Date)
            dt.TableName = "CEF006"
            Return dt
        End Function

        ''' <summary>
        ''' The grade sheet of a CEF class (CEF007): per pupil (by process number or by name when
        ''' asked, else by number) the grade of each subject, one row per pupil and subject; the
        ''' school year's text and the class's name are returned in anoLectivo and turma.
        ''' </summary>
        Public Function GetMapaCEF007(pkTurma As Integer, ByRef anoLectivo As String, ByRef turma As String, numProcesso As Boolean, alfabetica As Boolean) As DataTable
            Dim t = Db.Q("SELECT coalesce(t.designacao, '') AS turma, coalesce(a.anolectivo, t.anolectivo::text, '') AS ano FROM turma t " &
                         "LEFT JOIN anolectivo a ON a.ano = t.anolectivo WHERE t.pk_turma = @t ORDER BY a.pk_anolectivo LIMIT 1", "t", pkTurma)
            If t.Rows.Count > 0 Then turma = Db.Str(t.Rows(0), "turma") : anoLectivo = Db.Str(t.Rows(0), "ano")
            Dim ordem = If(numProcesso, "i.numeroprocesso", If(alfabetica, "i.nome", "coalesce(m.numero, 0), i.nome"))
            Dim dt = Db.Q("SELECT coalesce(m.numero, 0) AS ""Numero"", coalesce(i.numeroprocesso, 0) AS ""Processo"", coalesce(i.nome, '') AS ""Nome"", " &
                          "coalesce(d.nomeextenso, d.nome, '') AS ""Disciplina"", coalesce((SELECT av.nota FROM avaliacaodisciplina av WHERE av.fk_matricula = m.pk_matricula " &
                          "AND av.fk_disciplina = d.pk_disciplina ORDER BY av.periodo DESC LIMIT 1), '') AS ""Nota"" FROM matricula m JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                          "JOIN ofertacurricular oc ON oc.fk_turma = m.fk_turma JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                          "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina WHERE m.fk_turma = @t ORDER BY " & ordem & ", mc.ordem", "t", pkTurma)
            dt.TableName = "CEF007"
            Return dt
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class ImpressaoCEFService

        ''' <summary>
        ''' The formula fields of a CEF certificate or diploma of an enrolment: DisciplinaN and NotaN
        ''' for each subject N of its class (the final grade, else the last term's), and the averages
        ''' of the components, ECT and, when comPAF, PAF of the pupil's CEF qualification.
        ''' </summary>
        Private Shared Function Formulas(pkMatricula As Integer, comPAF As Boolean) As Dictionary(Of String, String)
            Dim res As New Dictionary(Of String, String)
            Dim n = 0
            For Each r As DataRow In Db.Q("SELECT coalesce(d.nomeextenso, d.nome, '') AS nome, coalesce((SELECT av.nota FROM avaliacaodisciplina av WHERE av.fk_matricula = m.pk_matricula " &
                                          "AND av.fk_disciplina = d.pk_disciplina ORDER BY av.periodo DESC LIMIT 1), '') AS nota FROM matricula m JOIN ofertacurricular oc ON oc.fk_turma = m.fk_turma " &
                                          "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                                          "WHERE m.pk_matricula = @m ORDER BY mc.ordem, d.nomeextenso", "m", pkMatricula).Rows
                n += 1
                res("Disciplina" & n) = Db.Str(r, "nome")
                res("Nota" & n) = Db.Str(r, "nota")
            Next
            Dim h = Db.Q("SELECT coalesce(h.mediasociocultural::text, '') AS sc, coalesce(h.mediacientifica::text, '') AS c, coalesce(h.mediatecnologica::text, '') AS t, " &
                         "coalesce(h.ect::text, '') AS ect, coalesce(h.paf::text, '') AS paf FROM habilitacoes3ciclocef h JOIN matricula m ON m.fk_aluno = h.fk_aluno " &
                         "WHERE m.pk_matricula = @m ORDER BY h.pk_habilitacoes3ciclocef DESC LIMIT 1", "m", pkMatricula)
            If h.Rows.Count > 0 Then
                Dim r = h.Rows(0)
                res("MediaSociocultural") = Db.Str(r, "sc") : res("MediaCientifica") = Db.Str(r, "c") : res("MediaTecnologica") = Db.Str(r, "t") : res("ECT") = Db.Str(r, "ect")
                If comPAF Then res("PAF") = Db.Str(r, "paf")
            End If
            Return res
        End Function

        ''' <summary>The formula fields of the CEF diploma (CEF002).</summary>
        Public Function ImprimeMapaCEF002(pkMatricula As Integer) As Dictionary(Of String, String)
            Return Formulas(pkMatricula, True)
        End Function

        ''' <summary>The formula fields of the CEF certificate (CEF003), with the PAF when the pupil sat it.</summary>
        Public Function ImprimeMapaCEF003(pkMatricula As Integer, realizouPAF As Boolean) As Dictionary(Of String, String)
            Return Formulas(pkMatricula, realizouPAF)
        End Function

        ''' <summary>The formula fields of the CEF school certificate (CEF003E): no PAF.</summary>
        Public Function ImprimeMapaCEF003E(pkMatricula As Integer) As Dictionary(Of String, String)
            Return Formulas(pkMatricula, False)
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Habilitacao.DTO

    ''' <summary>A grade of a subject of a CEF qualification (type 4 or complementary training course), with its workload.</summary>
    Public Class CEF_4eCFCNota
        Public Property FK_Disciplina As Integer
        Public Property Disciplina As String = ""
        Public Property Categoria As String = ""
        Public Property CargaHoraria As Integer
        Public Property Nota As String = ""
        Public Property Ordem As Integer
    End Class

    ''' <summary>A pupil's CEF qualification (table habilitacoes3ciclocef) with its subjects; IsNew when he has none.</summary>
    Public Class CEF_4eCFC
        Public Property IsNew As Boolean = True
        Public Property MediaSociocultural As Object
        Public Property MediaCientifica As Object
        Public Property MediaTecnologica As Object
        Public Property ECT As Object
        Public Property PAF As Object
        Public Property Livro As String = ""
        Public Property Folha As String = ""
        Public Property CodigoDocumentoCertificado As String = ""
        Public Property NumeroDocumentoCertificado As String = ""
        Public Property CodigoDocumentoDiploma As String = ""
        Public Property NumeroDocumentoDiploma As String = ""
        Public Property PasseJovemCertificado As Boolean
        Public Property PasseJovemDiploma As Boolean
        Public Property LinkCertificado As String = ""
        Public Property LinkDiploma As String = ""
        Public Property CertificadoDiplomaDL54 As Boolean
        Public Property AreasExperienciasDesenvolvidasPIT As String = ""
        Public Property Disciplinas As New List(Of CEF_4eCFCNota)
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Habilitacao

    ''' <summary>The CEF qualifications of the pupils.</summary>
    Public Class CEF_4eCFC

        ''' <summary>
        ''' The pupil's latest CEF qualification with the subjects of his enrolment in the year
        ''' given (turma.fk_ano), each with its category (training component), weekly workload and
        ''' final grade.
        ''' </summary>
        Public Function GetHabilitationComCargaHoraria(idAluno As Integer, fkAnoNaTurma As Integer) As DTO.CEF_4eCFC
            Dim res As New DTO.CEF_4eCFC
            Dim dt = Db.Q("SELECT * FROM habilitacoes3ciclocef WHERE fk_aluno = @a ORDER BY pk_habilitacoes3ciclocef DESC LIMIT 1", "a", idAluno)
            If dt.Rows.Count > 0 Then
                Dim r = dt.Rows(0)
                Dim v = Function(c As String) As Object
                            Return If(r.Table.Columns.Contains(c) AndAlso Not IsDBNull(r(c)), r(c), Nothing)
                        End Function
                res.IsNew = False
                res.MediaSociocultural = v("mediasociocultural") : res.MediaCientifica = v("mediacientifica") : res.MediaTecnologica = v("mediatecnologica")
                res.ECT = v("ect") : res.PAF = v("paf")
                res.Livro = Db.Str(r, "livro") : res.Folha = Db.Str(r, "folha")
                res.CodigoDocumentoCertificado = Db.Str(r, "codigodocumentocertificado") : res.NumeroDocumentoCertificado = Db.Str(r, "numerodocumentocertificado")
                res.CodigoDocumentoDiploma = Db.Str(r, "codigodocumentodiploma") : res.NumeroDocumentoDiploma = Db.Str(r, "numerodocumentodiploma")
                res.PasseJovemCertificado = Db.B(r, "passejovemcertificado") : res.PasseJovemDiploma = Db.B(r, "passejovemdiploma")
                res.LinkCertificado = Db.Str(r, "linkcertificado") : res.LinkDiploma = Db.Str(r, "linkdiploma")
                res.CertificadoDiplomaDL54 = Db.B(r, "certificadodiplomadl54") : res.AreasExperienciasDesenvolvidasPIT = Db.Str(r, "areaexperienciasdesenvolvidaspit")
                res.DataDiploma = If(v("datadiploma") Is Nothing, "", CDate(v("datadiploma")).ToString("dd-MM-yyyy"))
            End If
            res.Disciplinas = Db.Q("SELECT d.pk_disciplina, coalesce(d.nomeextenso, d.nome, '') AS nome, coalesce(mc.componente, '') AS categoria, " &
                                   "coalesce(mc.cargahorariasemanal, 0)::int AS carga, coalesce(mc.ordem, 0) AS ordem, coalesce((SELECT av.nota FROM avaliacaodisciplina av " &
                                   "WHERE av.fk_matricula = m.pk_matricula AND av.fk_disciplina = d.pk_disciplina ORDER BY av.periodo DESC LIMIT 1), '') AS nota " &
                                   "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma JOIN ofertacurricular oc ON oc.fk_turma = t.pk_turma " &
                                   "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                                   "WHERE m.fk_aluno = @a AND (@ano = 0 OR coalesce(m.fk_anonaturma, t.fk_ano) = @ano) " &
                                   "AND m.pk_matricula = (SELECT max(m2.pk_matricula) FROM matricula m2 JOIN turma t2 ON t2.pk_turma = m2.fk_turma WHERE m2.fk_aluno = @a " &
                                   "AND (@ano = 0 OR coalesce(m2.fk_anonaturma, t2.fk_ano) = @ano)) ORDER BY mc.ordem, d.nomeextenso", "a", idAluno, "ano", fkAnoNaTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTO.CEF_4eCFCNota With {.FK_Disciplina = Db.I(r, "pk_disciplina"), .Disciplina = Db.Str(r, "nome"),
                    .Categoria = Db.Str(r, "categoria"), .CargaHoraria = Db.I(r, "carga"), .Ordem = Db.I(r, "ordem"), .Nota = Db.Str(r, "nota")}).ToList()
            Return res
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class ImpressoesService

        ''' <summary>The pupil's records of participation in the school years of any of the levels given (as the one-level overload).</summary>
        Public Shared Function GetDTRegistoParticipacao(pkAluno As Integer, temProfissional As Boolean, nomeEscolaProfissional As String, anoCurricular123 As Boolean,
                                                        apenasValidados As Boolean, niveis As List(Of Integer)) As DataTable
            Dim dt = GetDTRegistoParticipacao(pkAluno, temProfissional, nomeEscolaProfissional, anoCurricular123, apenasValidados, 0)
            If niveis Is Nothing OrElse niveis.Count = 0 Then Return dt
            Dim fora = Db.Ints("SELECT pk_registoparticipacao FROM registoparticipacao WHERE fk_aluno = @a AND fk_nivelensino IS NOT NULL AND NOT (fk_nivelensino = ANY(@n))",
                               "a", pkAluno, "n", Db.Arr(niveis))
            If fora.Count = 0 Then Return dt
            Dim res = dt.Clone()
            For Each r As DataRow In Db.Q("SELECT coalesce(al.anolectivo, r.anolectivo::text, '') AS ""AnoLectivo"", coalesce(r.tipo, '') AS ""Tipo"", coalesce(r.descricao, '') AS ""Descricao"", " &
                                          "CASE WHEN coalesce(r.profissional, false) THEN @ep ELSE '' END AS ""Escola"" FROM registoparticipacao r LEFT JOIN anolectivo al ON al.ano = r.anolectivo AND al.fk_escola IS NULL " &
                                          "WHERE r.fk_aluno = @a AND (r.fk_nivelensino IS NULL OR r.fk_nivelensino = ANY(@n)) AND (@p OR NOT coalesce(r.profissional, false)) " &
                                          "AND (NOT @v OR coalesce(r.validado, true)) ORDER BY r.anolectivo, r.tipo",
                                          "a", pkAluno, "n", Db.Arr(niveis), "p", temProfissional, "v", apenasValidados, "ep", If(nomeEscolaProfissional, "")).Rows
                res.ImportRow(r)
            Next
            Return res
        End Function

    End Class

    Partial Public Class AlunoService

        ''' <summary>The pupil's path in the 2nd and 3rd cycles and secondary education (see GLOBAL_.AlunoService).</summary>
        Public Function VerificaPercursoAluno(pkAluno As Integer) As Dictionary(Of NivelEnsino, DALDTOs.DTOVerificaPercurso)
            Return New GLOBAL_.AlunoService().VerificaPercursoAluno(pkAluno)
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class ImpressaoCEFService

        ''' <summary>
        ''' The subjects of a CEF enrolment for the 2022 certificates: Pk_Disciplina, Componente
        ''' (training component), Disciplina, Modulo (empty: the subject as a whole), CampoExtra1
        ''' (weekly workload, "--" when none), Classificacao (final grade, else the last term's) and
        ''' Ordem, and Fk_LinhaMatricula (the pupil's enrolment line in the subject, whose modules the
        ''' partial certificate lists; 0 when none). The school year and course given narrow nothing the
        ''' enrolment does not already fix.
        ''' </summary>
        Public Function ImprimeMapaCEF003E_2022(pkMatricula As Integer, Optional anoLectivo As Integer = 0, Optional pkCurso As Integer = 0) As DataTable
            Dim dt = Db.Q("SELECT d.pk_disciplina AS ""Pk_Disciplina"", coalesce(mc.componente, '') AS ""Componente"", coalesce(d.nomeextenso, d.nome, '') AS ""Disciplina"", " &
                          "'' AS ""Modulo"", CASE WHEN coalesce(mc.cargahorariasemanal, 0) = 0 THEN '--' ELSE mc.cargahorariasemanal::text END AS ""CampoExtra1"", " &
                          "coalesce((SELECT av.nota FROM avaliacaodisciplina av WHERE av.fk_matricula = m.pk_matricula AND av.fk_disciplina = d.pk_disciplina " &
                          "ORDER BY av.periodo DESC LIMIT 1), '') AS ""Classificacao"", coalesce(mc.ordem, 0) AS ""Ordem"", " &
                          "coalesce((SELECT lm.pk_linhamatricula FROM linhamatricula lm JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno WHERE lm.fk_matricula = m.pk_matricula " &
                          "AND ot.fk_ofertacurricular = oc.pk_ofertacurricular ORDER BY lm.pk_linhamatricula DESC LIMIT 1), 0) AS ""Fk_LinhaMatricula"" FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                          "JOIN ofertacurricular oc ON oc.fk_turma = t.pk_turma JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                          "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina WHERE m.pk_matricula = @m AND (@a = 0 OR t.anolectivo = @a) AND (@c = 0 OR t.fk_curso = @c) " &
                          "ORDER BY mc.ordem, d.nomeextenso", "m", pkMatricula, "a", anoLectivo, "c", pkCurso)
            dt.TableName = "CEF003"
            Return dt
        End Function

        ''' <summary>The same subjects for the 2022 CEF certificate (CEF003).</summary>
        Public Function ImprimeMapaCEF003_2022(pkMatricula As Integer, anoLectivo As Integer, pkCurso As Integer) As DataTable
            Return ImprimeMapaCEF003E_2022(pkMatricula, anoLectivo, pkCurso)
        End Function

    End Class

End Namespace
