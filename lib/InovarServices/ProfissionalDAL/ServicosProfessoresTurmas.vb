Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    Partial Public Class UtilService

        ''' <summary>The months of a school year (September to July): PK_Mes (month number), Mes (its name).</summary>
        Public Function DaTabelaMesesLectivos() As DataTable
            Dim dt = NovaTabela("Meses", "PK_Mes:Int32", "Mes")
            For Each m In {9, 10, 11, 12, 1, 2, 3, 4, 5, 6, 7}
                dt.Rows.Add(m, DaNomeMes(m, False, False))
            Next
            Return dt
        End Function

        ''' <summary>The district (MISI) with the code given; 0 when none.</summary>
        Public Function DaIDDistrito(codigo As String) As Integer
            Return PInt("SELECT pk_distritos_misi FROM distritos_misi WHERE codigo = @c ORDER BY pk_distritos_misi LIMIT 1", "c", If(codigo, "").Trim())
        End Function

        ''' <summary>The country of a birthplace abroad (table nacionalidade).</summary>
        Public Function GetNaturalidade(idPais As Integer) As String
            Return PStr("SELECT coalesce(nullif(pais, ''), descricao) FROM nacionalidade WHERE pk_nacionalidade = @p", "p", idPais)
        End Function

        ''' <summary>
        ''' The days of the week of a date, from Monday: to Saturday (six days) when the lessons are
        ''' placed by their start and end hours, to Friday otherwise.
        ''' </summary>
        Public Function DaDatasSemana(umaData As Date, comSabado As Boolean) As List(Of Date)
            Dim d = umaData.Date
            Dim segunda = d.AddDays(-((CInt(d.DayOfWeek) + 6) Mod 7))
            Dim res As New List(Of Date)
            For i = 0 To If(comSabado, 5, 4)
                res.Add(segunda.AddDays(i))
            Next
            Return res
        End Function

        ''' <summary>Each word with a capital first letter and the rest in small letters; short joining words stay small.</summary>
        Public Shared Function ToProperCase(texto As String) As String
            If String.IsNullOrEmpty(texto) Then Return ""
            Dim pequenas = New String() {"de", "da", "do", "das", "dos", "e", "a", "o"}
            Dim partes = texto.ToLower().Split(" "c)
            For i = 0 To partes.Length - 1
                Dim p = partes(i)
                If p = "" Then Continue For
                If i > 0 AndAlso pequenas.Contains(p) Then Continue For
                partes(i) = Char.ToUpper(p(0)) & p.Substring(1)
            Next
            Return String.Join(" ", partes)
        End Function

        ''' <summary>The time between two hours "HH:mm" (none when the end is not after the start).</summary>
        Public Shared Function CalculaDiferencaEntreHoras(horaInicio As String, horaFim As String) As TimeSpan
            Dim i, f As TimeSpan
            If Not TimeSpan.TryParse(If(horaInicio, "").Trim(), i) OrElse Not TimeSpan.TryParse(If(horaFim, "").Trim(), f) Then Return TimeSpan.Zero
            Return If(f > i, f - i, TimeSpan.Zero)
        End Function

    End Class

    Partial Public Class ProfessorService

        ''' <summary>The teachers with subjects in a class: IDProfessor, Professor.</summary>
        Public Function DaListaProfessoresTurma(idTurma As Integer) As DataTable
            Dim dt = NovaTabela("Professores", "IDProfessor:Int32", "Professor")
            For Each r As DataRow In PQ("SELECT DISTINCT p.pk_professor, coalesce(p.nome, '') AS nome FROM professorofertaturno po JOIN ofertaturno ot ON ot.pk_ofertaturno = po.fk_ofertaturno " &
                                       "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular JOIN professor p ON p.pk_professor = po.fk_professor WHERE oc.fk_turma = @t " &
                                       "UNION SELECT DISTINCT p.pk_professor, coalesce(p.nome, '') FROM professorsumario ps JOIN professor p ON p.pk_professor = ps.fk_professor WHERE ps.fk_turma = @t ORDER BY 2",
                                       "t", idTurma).Rows
                dt.Rows.Add(RI(r, "pk_professor"), RS(r, "nome"))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The subject shifts of a teacher in a class, by subject: IDDisciplina,
        ''' IDDisciplinaIDOfertaTurno ("subject#shift"), Disciplina, IDOfertaTurno, IDOfertaCurricular,
        ''' IDComponenteFormacao, Ordem; Abreviatura as an extra column. comTurno adds the shift's name.
        ''' </summary>
        Public Function DaListaDisciplinasProfessor(idProfessor As Integer, idTurma As Integer, comTurno As Boolean) As DataSet
            Dim dt = NovaTabela("Disciplinas", "IDDisciplina:Int32", "IDDisciplinaIDOfertaTurno", "Disciplina", "IDOfertaTurno:Int32", "IDOfertaCurricular:Int32", "IDComponenteFormacao:Int32", "Ordem:Int32", "Abreviatura")
            For Each r As DataRow In PQ("SELECT DISTINCT x.pk_disciplina, x.nomeextenso, x.sigla, ot.pk_ofertaturno, coalesce(ot.designacao, '') AS turno, x.pk_ofertacurricular, x.fk_componenteformacao, x.ordem " &
                                       "FROM (" & SqlDisciplinasOferta & "WHERE oc.fk_turma = @t) x JOIN ofertaturno ot ON ot.fk_ofertacurricular = x.pk_ofertacurricular " &
                                       "WHERE EXISTS (SELECT 1 FROM professorofertaturno po WHERE po.fk_ofertaturno = ot.pk_ofertaturno AND po.fk_professor = @p) " &
                                       "OR EXISTS (SELECT 1 FROM professorsumario ps WHERE ps.fk_ofertaturno = ot.pk_ofertaturno AND ps.fk_professor = @p) ORDER BY x.ordem, x.nomeextenso, ot.pk_ofertaturno",
                                       "t", idTurma, "p", idProfessor).Rows
                Dim nome = RS(r, "nomeextenso") & If(comTurno AndAlso RS(r, "turno") <> "", " (" & RS(r, "turno") & ")", "")
                dt.Rows.Add(RI(r, "pk_disciplina"), RI(r, "pk_disciplina") & "#" & RI(r, "pk_ofertaturno"), nome, RI(r, "pk_ofertaturno"), RI(r, "pk_ofertacurricular"),
                            RI(r, "fk_componenteformacao"), RI(r, "ordem"), If(RS(r, "sigla") <> "", RS(r, "sigla"), RS(r, "nomeextenso")))
            Next
            Dim ds As New DataSet
            ds.Tables.Add(dt)
            Return ds
        End Function

        ''' <summary>The teachers given a subject offer (all its shifts), active or no longer.</summary>
        Public Function DaListaProfessoresTurmaDisciplina(idOfertaCurricular As Integer) As List(Of DTOProfessoresDaDisciplina)
            Return PQ("SELECT po.fk_professor, coalesce(p.nome, '') AS nome, coalesce(p.nomereduzido, '') AS nomereduzido, po.activo, ot.pk_ofertaturno FROM professorofertaturno po " &
                      "JOIN ofertaturno ot ON ot.pk_ofertaturno = po.fk_ofertaturno LEFT JOIN professor p ON p.pk_professor = po.fk_professor " &
                      "WHERE ot.fk_ofertacurricular = @o ORDER BY po.activo DESC, p.nome", "o", idOfertaCurricular).Rows.Cast(Of DataRow)().Select(Function(r) New DTOProfessoresDaDisciplina With {
                          .FK_Professor = RI(r, "fk_professor"), .Nome_Professor = RS(r, "nome"), ._NomeReduzido = RS(r, "nomereduzido"), .Activo = RB(r, "activo"),
                          .FK_OfertaTurno = RI(r, "pk_ofertaturno")}).ToList()
        End Function

    End Class

    Partial Public Class TurmaWebService

        ''' <summary>The school year of a class.</summary>
        Public Function GetAnoLetivoTurma(idTurma As Integer) As Integer
            Return PInt("SELECT anolectivo FROM turma WHERE pk_turma = @t", "t", idTurma)
        End Function

        ''' <summary>A class of a course (the latest).</summary>
        Public Function GetPKTurmaPeloCurso(idCurso As Integer) As Integer
            Return PInt("SELECT pk_turma FROM turma WHERE fk_curso = @c ORDER BY anolectivo DESC, pk_turma DESC LIMIT 1", "c", idCurso)
        End Function

        ''' <summary>The class of the same course offer as the class given that runs in the school year given (the class itself when none).</summary>
        Public Function GetIDTurmaDoAnoLetivoPelaTurmaEAno(idTurma As Integer, anoLectivo As Integer) As Integer
            Dim id = PInt("SELECT t.pk_turma FROM turma t JOIN turma x ON x.pk_turma = @t WHERE t.fk_curso IS NOT DISTINCT FROM x.fk_curso AND t.numeroofertacurso IS NOT DISTINCT FROM x.numeroofertacurso " &
                          "AND t.anolectivo = @a ORDER BY t.pk_turma LIMIT 1", "t", idTurma, "a", anoLectivo)
            Return If(id = 0, idTurma, id)
        End Function

        ''' <summary>The students of a class in work placement (FCT) who have the teacher as a placement tutor (all of them when the teacher is 0).</summary>
        Public Function DaListaAlunosFCT_DoProfessor(idTurma As Integer, idProfessor As Integer) As List(Of DTOAlunosFCT)
            Dim lista = New TurmaService().DaListaAlunosFCT(idTurma, True)
            If idProfessor = 0 Then Return lista
            Dim meus = PInts("SELECT DISTINCT fk_matriculaalunofct FROM alunofctestagio WHERE fk_professororientador = @p", "p", idProfessor)
            Return lista.Where(Function(a) meus.Contains(a.PK_MatriculaAlunoFCT)).ToList()
        End Function

        ''' <summary>
        ''' The students of a class for the grading of the work placement (FCT): the placement grade
        ''' of each curricular year of the course (0 when none); the students given (all when empty);
        ''' of the school idEscola (classes without a school count as its own);
        ''' soComNota keeps those with some grade.
        ''' </summary>
        Public Function DaListaAlunosParaAvaliacaoFCT(idTurma As Integer, idEscola As Integer, alunos As List(Of Integer), soComNota As Boolean) As List(Of DTOAlunoParaAvaliacaoFCT)
            Dim turmas = New TurmaService().DaLista3TurmasCurso(idTurma, 0)
            Dim sqlText = "SELECT m.fk_aluno, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, coalesce(m.numeroordemturma, 0) AS numordem, " &
                          "(SELECT f.nota FROM matriculaalunofct f WHERE f.fk_aluno = m.fk_aluno AND f.fk_turma = @t1 ORDER BY f.pk_matriculaalunofct DESC LIMIT 1) AS n1, " &
                          "(SELECT f.nota FROM matriculaalunofct f WHERE f.fk_aluno = m.fk_aluno AND f.fk_turma = @t2 ORDER BY f.pk_matriculaalunofct DESC LIMIT 1) AS n2, " &
                          "(SELECT f.nota FROM matriculaalunofct f WHERE f.fk_aluno = m.fk_aluno AND f.fk_turma = @t3 ORDER BY f.pk_matriculaalunofct DESC LIMIT 1) AS n3, " &
                          "(SELECT f.pk_matriculaalunofct FROM matriculaalunofct f WHERE f.fk_aluno = m.fk_aluno AND f.fk_turma = @t ORDER BY f.pk_matriculaalunofct DESC LIMIT 1) AS pkfct " &
                          "FROM matricula m JOIN turma tt ON tt.pk_turma = m.fk_turma LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t AND (tt.fk_escola = @e OR tt.fk_escola IS NULL) " &
                          "AND (cardinality(@a) = 0 OR m.fk_aluno = ANY(@a)) ORDER BY m.numeroordemturma, i.nome"
            Dim lista = PQ(sqlText, "t", idTurma, "e", idEscola, "t1", turmas(0), "t2", turmas(1), "t3", turmas(2), "a", PArr(alunos)).Rows.Cast(Of DataRow)().Select(Function(r) New DTOAlunoParaAvaliacaoFCT With {
                .PK_MatriculaAlunoFCT = RI(r, "pkfct"), .FK_Aluno = RI(r, "fk_aluno"), .Processo = RI(r, "processo"), .Nome = RS(r, "nome"), .NumOrdem = RI(r, "numordem"),
                .Nota_1Ano = TurmaService.NotaNumero(RS(r, "n1")), .Nota_2Ano = TurmaService.NotaNumero(RS(r, "n2")), .Nota_3Ano = TurmaService.NotaNumero(RS(r, "n3"))}).ToList()
            If soComNota Then lista = lista.Where(Function(x) x.Nota_1Ano > 0 OrElse x.Nota_2Ano > 0 OrElse x.Nota_3Ano > 0).ToList()
            Return lista
        End Function

    End Class

    Partial Public Class TurmaService

        ''' <summary>The school's classes of a school year in the curricular years (grade keys) given, with their course.</summary>
        Public Function GetListaTurmasDisponiveis(idEscola As Integer, anoLectivo As Integer, anos As List(Of Integer), anoCurricular123 As Boolean) As List(Of DTOTurmas)
            Return PQ("SELECT t.pk_turma, t.designacao, t.fk_ano, coalesce(a.descricao, '') AS ano, a.ordem, coalesce(c.designacao, '') AS curso FROM turma t " &
                      "LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano LEFT JOIN curso c ON c.pk_curso = t.fk_curso " &
                      "WHERE t.anolectivo = @a AND (t.fk_escola = @e OR t.fk_escola IS NULL) AND t.fk_ano = ANY(@n) ORDER BY c.designacao, a.ordem, t.designacao",
                      "a", anoLectivo, "e", idEscola, "n", PArr(anos)).Rows.Cast(Of DataRow)().Select(Function(r) New DTOTurmas With {
                          .PK_Turma = RI(r, "pk_turma"), .Nome_Turma = RS(r, "designacao"), ._FKAnoTurma = RI(r, "fk_ano"), .Nome_Curso = RS(r, "curso"),
                          .Ano_Turma = (If(anoCurricular123 AndAlso RI(r, "ordem") > 0, RI(r, "ordem") & ".º Ano", RS(r, "ano")) & " " & RS(r, "designacao")).Trim()}).ToList()
        End Function

    End Class

    Partial Public Class CursoService

        ''' <summary>The shifts of a subject in a class that the teacher has (all shifts of the subject when the teacher has none of them).</summary>
        Public Function DaListaIDOfertaTurnoDisciplinaComTurnos(idDisciplina As Integer, idTurma As Integer, idProfessor As Integer) As List(Of Integer)
            Dim todos = PInts("SELECT ot.pk_ofertaturno FROM (" & SqlDisciplinasOferta & "WHERE oc.fk_turma = @t AND mc.fk_disciplina = @d) x JOIN ofertaturno ot ON ot.fk_ofertacurricular = x.pk_ofertacurricular ORDER BY 1",
                              "t", idTurma, "d", idDisciplina)
            Dim doProf = PInts("SELECT DISTINCT fk_ofertaturno FROM professorofertaturno WHERE fk_professor = @p AND fk_ofertaturno = ANY(@o) " &
                               "UNION SELECT DISTINCT fk_ofertaturno FROM professorsumario WHERE fk_professor = @p AND fk_ofertaturno = ANY(@o)", "p", idProfessor, "o", PArr(todos))
            Return If(doProf.Count > 0, doProf.OrderBy(Function(x) x).ToList(), todos)
        End Function

        ''' <summary>The shifts of a subject offer.</summary>
        Public Function GetFKsOfertasTurno(idOfertaCurricular As Integer) As List(Of Integer)
            Return PInts("SELECT pk_ofertaturno FROM ofertaturno WHERE fk_ofertacurricular = @o ORDER BY 1", "o", idOfertaCurricular)
        End Function

        ''' <summary>
        ''' The lessons (periods) of a subject of a class: its hours turned into periods of the
        ''' class's school year (lesson length in hours from the formulas by year, else the value
        ''' given, else 45 minutes); when the absences count by school year the hours of that year
        ''' alone, otherwise those of the whole course. With summaries by start and end hour, the hours.
        ''' </summary>
        Public Function DaTotalTemposDisciplinaTurma(idTurma As Integer, idDisciplina As Integer, idOfertaCurricular As Integer, formulas As Dictionary(Of Integer, Double), porAnoLectivo As Boolean,
                                                     idEscola As Integer, valorTempo As Double, porHoraInicioFim As Boolean) As Double
            Dim horas As Double
            If porAnoLectivo Then
                horas = CDbl(If(PS("SELECT dc.cargahoraria FROM ofertacurricular oc JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular WHERE oc.pk_ofertacurricular = @o",
                                   "o", idOfertaCurricular), 0))
                If horas = 0 Then horas = CDbl(If(PS("SELECT sum(x.cargahoraria) FROM (" & SqlDisciplinasOferta & "WHERE oc.fk_turma = @t AND mc.fk_disciplina = @d) x", "t", idTurma, "d", idDisciplina), 0))
            Else
                horas = CDbl(If(PS("SELECT max(mc.cargahoraria) FROM turma t JOIN matrizcurricular mc ON mc.fk_curso = t.fk_curso AND mc.fk_disciplina = @d WHERE t.pk_turma = @t", "t", idTurma, "d", idDisciplina), 0))
            End If
            If porHoraInicioFim Then Return horas
            Dim horasTempo = New UtilService().DaValorFormulaParaMinutosTempoLectivo(idTurma, formulas, valorTempo)
            Return Math.Round(horas * 60 / MinutosDoTempo(horasTempo), 2)
        End Function

        ''' <summary>The minutes of a lesson from a value in hours (below 5) or in minutes; 45 when unset.</summary>
        Friend Shared Function MinutosDoTempo(valor As Double) As Double
            If valor <= 0 Then Return 45
            Return If(valor < 5, valor * 60, valor)
        End Function

        ''' <summary>The hours of the course of a class (sum of its subjects' hours in the curriculum); the periods given are not needed for it.</summary>
        Public Function DaTotalCargaHorariaCurso(idTurma As Integer, idPeriodo1 As Integer, idPeriodo2 As Integer, idPeriodo3 As Integer) As Double
            Return CDbl(If(PS("SELECT sum(coalesce(mc.cargahoraria, 0)) FROM turma t JOIN matrizcurricular mc ON mc.fk_curso = t.fk_curso WHERE t.pk_turma = @t", "t", idTurma), 0))
        End Function

    End Class

    Partial Public Class AlunoService

        ''' <summary>The student's class in the school year (the latest enrolment); 0 when none.</summary>
        Public Function DaIDTurmaAluno(idAluno As Integer, anoLectivo As Integer) As Integer
            Return PInt("SELECT m.fk_turma FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.fk_aluno = @a AND t.anolectivo = @y ORDER BY m.pk_matricula DESC LIMIT 1",
                        "a", idAluno, "y", anoLectivo)
        End Function

        ''' <summary>The student's classes in the school year: "IDTurma#Turma#Curso (Ano)#Portaria".</summary>
        Public Function DaListaIDTurmaCursoAluno(idAluno As Integer, anoLectivo As Integer) As List(Of String)
            Return PQ("SELECT DISTINCT t.pk_turma, coalesce(t.designacao, '') AS turma, coalesce(c.designacao, '') AS curso, coalesce(a.descricao, '') AS ano, coalesce(c.portaria, '') AS portaria " &
                      "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN curso c ON c.pk_curso = t.fk_curso LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano " &
                      "WHERE m.fk_aluno = @a AND t.anolectivo = @y ORDER BY 1", "a", idAluno, "y", anoLectivo).Rows.Cast(Of DataRow)().Select(Function(r)
                          Return RI(r, "pk_turma") & "#" & RS(r, "turma") & "#" & RS(r, "curso") & " (" & RS(r, "ano") & ")#" & RS(r, "portaria")
                      End Function).ToList()
        End Function

        ''' <summary>
        ''' For a transferred student, the date and school of the transfer: "date#school" (with the
        ''' date's parts joined by the separator given); "#" when the student was not transferred.
        ''' </summary>
        Public Function DaSituacaoAlunoSeTransferido(idAluno As Integer, separador As String) As String
            Dim dt = PQ("SELECT m.datasituacao, coalesce(m.escolatransferencia, '') AS escola FROM matricula m JOIN situacaomatricula s ON s.pk_situacaomatricula = m.fk_situacaomatricula " &
                        "WHERE m.fk_aluno = @a AND (upper(s.abreviatura) = 'TR' OR upper(s.descricao) LIKE 'TRANSF%') ORDER BY m.datasituacao DESC LIMIT 1", "a", idAluno)
            If dt.Rows.Count = 0 Then Return "#"
            Dim d = RDN(dt.Rows(0), "datasituacao")
            Return If(d.HasValue, d.Value.ToString("dd" & separador & "MM" & separador & "yyyy"), "") & "#" & RS(dt.Rows(0), "escola")
        End Function

    End Class

    Partial Public Class MatriculaService

        ''' <summary>1 when the enrolment's situation is cancelled (AM) or transferred (TR), 0 otherwise.</summary>
        Public Function VerificaAlunoAM_TR(idMatricula As Integer) As Integer
            Return PInt("SELECT count(*) FROM matricula m JOIN situacaomatricula s ON s.pk_situacaomatricula = m.fk_situacaomatricula " &
                        "WHERE m.pk_matricula = @m AND upper(coalesce(s.abreviatura, '')) IN ('AM', 'TR')", "m", idMatricula)
        End Function

        ''' <summary>The dates of the student's enrolment in the course's classes of the 1st, 2nd and 3rd curricular year ("dd-MM-yyyy", "" when none).</summary>
        Public Function GetDatasMatriculaAluno3Anos(idAluno As Integer, idTurma As Integer) As Tuple(Of String, String, String)
            Dim turmas = New TurmaService().DaLista3TurmasCurso(idTurma, 0)
            Dim datas As New List(Of String)
            For Each t In turmas
                Dim d = PS("SELECT coalesce(datamatricula, datainiciocontrato) FROM matricula WHERE fk_aluno = @a AND fk_turma = @t ORDER BY pk_matricula LIMIT 1", "a", idAluno, "t", t)
                datas.Add(If(d Is Nothing OrElse t = 0, "", CDate(d).ToString("dd-MM-yyyy")))
            Next
            Return Tuple.Create(datas(0), datas(1), datas(2))
        End Function

    End Class

End Namespace

Namespace InovarProfissionalDAL.DALDTOs

    ''' <summary>A teacher given a subject offer's shift.</summary>
    Partial Public Class DTOProfessoresDaDisciplina
        Public Property FK_Professor As Integer
        Public Property Nome_Professor As String = ""
        Public Property _NomeReduzido As String = ""
        Public Property Activo As Boolean
        Public Property FK_OfertaTurno As Integer
    End Class

    ''' <summary>A student of a class with the work placement (FCT) grades of the course's three curricular years.</summary>
    Partial Public Class DTOAlunoParaAvaliacaoFCT
        Public Property PK_MatriculaAlunoFCT As Integer
        Public Property FK_Aluno As Integer
        Public Property Processo As Integer
        Public Property Nome As String = ""
        Public Property NumOrdem As Integer
        Public Property Nota_1Ano As Double
        Public Property Nota_2Ano As Double
        Public Property Nota_3Ano As Double
    End Class

    Partial Public Class DTOTurmas
        Public Property Nome_Curso As String = ""
    End Class

End Namespace
