Imports InovarProfissionalDAL.DALDTOs
Imports InovarProfissionalDAL.DAL.DbProfissional

Namespace InovarProfissionalDAL.DAL

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The personal data of the students given (P068), one row each in their order: NumOrdem,
        ''' Processo, NomeAluno, DataNascimento, Sexo, Morada, CodigoPostal, Telefone, Email, Pai,
        ''' Mae, NomeEE, TelefoneEE, EmailEE, Parentesco.
        ''' </summary>
        Public Function ImprimirMapa068(alunos As List(Of DTOListaAlunosDirectorTurma)) As DataTable
            Dim dt = NovaTabela("P068", "NumOrdem:Int32", "Processo:Int32", "NomeAluno", "DataNascimento", "Sexo", "Morada", "CodigoPostal", "Telefone", "Email", "Pai", "Mae",
                                "NomeEE", "TelefoneEE", "EmailEE", "Parentesco")
            Dim us As New UtilService
            For Each a In If(alunos, New List(Of DTOListaAlunosDirectorTurma))
                For Each r As DataRow In PQ("SELECT i.nome, i.residencia, i.id_codigo_postal, i.telemovel, i.email, i.numeroprocesso, i.nascimento, i.sexo, i.pai, i.mae, " &
                                           "coalesce(e.nome, m.encarregadoeducacao, '') AS nomeee, e.telefone AS telefoneee, e.email AS emailee, e.parentesco " &
                                           "FROM matricula m JOIN identaluno i ON i.pk_identaluno = m.fk_aluno LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao " &
                                           "WHERE m.pk_matricula = @m", "m", a.IDMatricula).Rows
                    Dim n = RDN(r, "nascimento")
                    dt.Rows.Add(a.NumOrdem, RI(r, "numeroprocesso"), RS(r, "nome"), If(n.HasValue, n.Value.ToString("dd-MM-yyyy"), ""), RS(r, "sexo"), RS(r, "residencia"),
                                If(RI(r, "id_codigo_postal") > 0, us.DaDadosCodigoPostal(RI(r, "id_codigo_postal")), ""), RS(r, "telemovel"), RS(r, "email"), RS(r, "pai"), RS(r, "mae"),
                                RS(r, "nomeee"), RS(r, "telefoneee"), RS(r, "emailee"), RS(r, "parentesco"))
                Next
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The absences of the kinds given of each student of the class on each day of the month
        ''' (P069): NumMatricula, Nome, Dia1 to Dia31 (in the order of dias, the day numbers that
        ''' ConstroiListaDiasMes gives) and Total. A day counts the lessons missed, or with
        ''' sumariosPorHoraInicioFim the hours missed (from the absence's start and end time); every
        ''' student of the class has a row.
        ''' </summary>
        Public Function ImprimirMapa069(idTurma As Integer, mes As Integer, dias As List(Of String), ano As Integer, sumariosPorHoraInicioFim As Boolean, tiposFalta As List(Of Integer)) As DataTable
            Dim cols As New List(Of String) From {"NumMatricula:Int32", "Nome"}
            For k = 1 To 31
                cols.Add("Dia" & k & ":Double")
            Next
            cols.Add("Total:Double")
            Dim dt = NovaTabela("P069", cols.ToArray())
            Dim numeros = If(dias, New List(Of String)).Select(Function(d) CInt(Val(d))).ToList()
            Dim inicio = New Date(ano, mes, 1)
            Dim faltas = PQ("SELECT lm.fk_matricula, lmf.datafalta::date AS dia, ttf.horainicio, ttf.horatermo FROM linhamatriculafalta lmf " &
                            "JOIN linhamatricula lm ON lm.pk_linhamatricula = lmf.fk_linhamatricula JOIN tempotipofalta ttf ON ttf.fk_linhamatriculafalta = lmf.pk_linhamatriculafalta " &
                            "JOIN matricula m ON m.pk_matricula = lm.fk_matricula WHERE m.fk_turma = @t AND lmf.datafalta >= @i AND lmf.datafalta < @f AND ttf.fk_tipofalta = ANY(@tf)",
                            "t", idTurma, "i", inicio, "f", inicio.AddMonths(1), "tf", PArr(tiposFalta)).Rows.Cast(Of DataRow)().ToList()
            For Each a As DataRow In PQ(SqlAlunosTurma & "WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, i.nome", "t", idTurma).Rows
                Dim idM = RI(a, "pk_matricula")
                Dim doAluno = faltas.Where(Function(f) RI(f, "fk_matricula") = idM).ToList()
                Dim valores(33) As Object
                valores(0) = RI(a, "numeroordemturma")
                valores(1) = RS(a, "nome")
                Dim total As Double = 0
                For k = 0 To 30
                    Dim v As Double = 0
                    If k < numeros.Count Then
                        Dim dia = numeros(k)
                        v = doAluno.Where(Function(f) RDN(f, "dia").HasValue AndAlso RDN(f, "dia").Value.Day = dia).Sum(Function(f) If(sumariosPorHoraInicioFim, Horas(RS(f, "horainicio"), RS(f, "horatermo")), 1.0))
                    End If
                    valores(k + 2) = v
                    total += v
                Next
                valores(33) = total
                dt.Rows.Add(valores)
            Next
            Return dt
        End Function

        Private Shared Function Horas(inicio As String, fim As String) As Double
            Dim i, f As TimeSpan
            If Not TimeSpan.TryParse(inicio, i) OrElse Not TimeSpan.TryParse(fim, f) OrElse f <= i Then Return 0
            Return Math.Round((f - i).TotalHours, 2)
        End Function

    End Class

    Partial Public Class UtilService

        ''' <summary>
        ''' The days of the month (two-digit numbers, "01" to "31"); soDiasUteis leaves Saturdays and
        ''' Sundays out; comDiaSemana adds the weekday's initial ("03 S").
        ''' </summary>
        Public Function ConstroiListaDiasMes(mes As Integer, ano As Integer, soDiasUteis As Boolean, comDiaSemana As Boolean) As List(Of String)
            Dim iniciais = {"D", "S", "T", "Q", "Q", "S", "S"}
            Dim l As New List(Of String)
            For d = 1 To Date.DaysInMonth(ano, mes)
                Dim dia = New Date(ano, mes, d)
                If soDiasUteis AndAlso (dia.DayOfWeek = DayOfWeek.Saturday OrElse dia.DayOfWeek = DayOfWeek.Sunday) Then Continue For
                l.Add(d.ToString("00") & If(comDiaSemana, " " & iniciais(CInt(dia.DayOfWeek)), ""))
            Next
            Return l
        End Function

    End Class

End Namespace

Namespace InovarServices.Profissional

    Partial Public Class P50eP50b

        ''' <summary>The agenda of a course council meeting: Ponto, Descricao (numerar puts the number before the text).</summary>
        Public Shared Function GetOrdemTrabalhosAtaDC(idActa As Integer, numerar As Boolean) As DataTable
            Dim dt = NovaTabela("OrdemTrabalhos", "Ponto:Int32", "Descricao")
            For Each r As DataRow In PQ("SELECT coalesce(numero, 0) AS numero, coalesce(descricao, '') AS descricao FROM actasdireccaocursoordemtrabalhos WHERE fk_acta = @a " &
                                       "ORDER BY numero, pk_actasdireccaocursoordemtrabalhos", "a", idActa).Rows
                dt.Rows.Add(RI(r, "numero"), If(numerar, RI(r, "numero") & ". " & RS(r, "descricao"), RS(r, "descricao")))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The members of a course council meeting: the chair and the secretary, then the teachers
        ''' of the subjects (those of lIdDisciplinas when given) of the class, or with soTurma False
        ''' of all the course's classes of that school year: Professor (the short name with
        ''' nomeReduzido), Disciplina, Funcao.
        ''' </summary>
        Public Shared Function ImprimirActasDC(idActa As Integer, soTurma As Boolean, idTurma As Integer, lIdDisciplinas As List(Of Integer), nomeReduzido As Boolean) As DataTable
            Dim dt = NovaTabela("MembrosConselhoCurso", "Professor", "Disciplina", "Funcao")
            Dim nome = If(nomeReduzido, "coalesce(nullif(p.nomereduzido, ''), p.nome, '')", "coalesce(p.nome, '')")
            For Each r As DataRow In PQ("SELECT " & nome & " AS professor, 'Presidente' AS funcao, 1 AS ordem FROM actasdireccaocurso a JOIN professor p ON p.pk_professor = a.fk_presidente WHERE a.pk_actasdireccaocurso = @a " &
                                       "UNION ALL SELECT " & nome & ", 'Secretário(a)', 2 FROM actasdireccaocurso a JOIN professor p ON p.pk_professor = a.fk_secretario WHERE a.pk_actasdireccaocurso = @a ORDER BY 3",
                                       "a", idActa).Rows
                dt.Rows.Add(RS(r, "professor"), "", RS(r, "funcao"))
            Next
            Dim turmas As New List(Of Integer) From {idTurma}
            If Not soTurma Then
                turmas = PInts("SELECT t2.pk_turma FROM turma t JOIN turma t2 ON t2.fk_curso = t.fk_curso AND t2.anolectivo = t.anolectivo AND coalesce(t2.fk_escola, 0) = coalesce(t.fk_escola, 0) WHERE t.pk_turma = @t",
                               "t", idTurma)
                If Not turmas.Contains(idTurma) Then turmas.Add(idTurma)
            End If
            For Each r As DataRow In PQ("SELECT DISTINCT " & nome & " AS professor, x.nomeextenso, x.ordem FROM professorsumario ps JOIN ofertaturno ot ON ot.pk_ofertaturno = ps.fk_ofertaturno " &
                                       "JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = ot.fk_ofertacurricular JOIN professor p ON p.pk_professor = ps.fk_professor " &
                                       "WHERE ps.fk_turma = ANY(@t) AND (cardinality(@d::int[]) = 0 OR x.pk_disciplina = ANY(@d)) ORDER BY x.ordem, 2, 1",
                                       "t", PArr(turmas), "d", PArr(lIdDisciplinas)).Rows
                dt.Rows.Add(RS(r, "professor"), RS(r, "nomeextenso"), "Docente")
            Next
            Return dt
        End Function

    End Class

End Namespace
