Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    ''' <summary>The data of the professional-course reports (one table per report).</summary>
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' Every student of the school's professional classes in the school year: PKAluno,
        ''' Processo, Nome, DataNascimento, Idade, Sexo, Turma, Curso, AnoCurricular, NumOrdem, Situacao.
        ''' </summary>
        Public Function ImprimirListagemGeralAlunosProfissional(anoLectivo As Integer, idEscola As Integer, anoCurricular123 As Boolean) As DataTable
            ' The argument order of dt.Rows.Add below must follow this column order, since
            ' Rows.Add fills columns by position.
            Dim dt = NovaTabela("ListagemAlunos", "PKAluno:Int32", "Processo:Int32", "Nome", "DataNascimento", "Idade:Int32", "Sexo", "Turma", "Curso", "AnoCurricular", "NumOrdem:Int32", "Situacao")
            ' The inner join on turma keeps only enrolments in a class. The other joins are left,
            ' so a row with no identity, course or year still appears with the coalesced defaults.
            ' Classes with no school count for every school, and nascimento stays nullable for the
            ' age.
            Dim src = PQ("SELECT m.fk_aluno, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, i.nascimento, coalesce(i.sexo, '') AS sexo, " &
                         "coalesce(t.designacao, '') AS turma, coalesce(c.designacao, '') AS curso, coalesce(a.descricao, '') AS ano, a.ordem, m.numeroordemturma, coalesce(s.abreviatura, '') AS situacao " &
                         "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno LEFT JOIN curso c ON c.pk_curso = t.fk_curso " &
                         "LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano LEFT JOIN situacaomatricula s ON s.pk_situacaomatricula = m.fk_situacaomatricula " &
                         "WHERE t.anolectivo = @a AND (t.fk_escola = @e OR t.fk_escola IS NULL) ORDER BY c.designacao, a.ordem, t.designacao, m.numeroordemturma, i.nome", "a", anoLectivo, "e", idEscola)
            For Each r As DataRow In src.Rows
                Dim nasc = RDN(r, "nascimento")
                ' Prints the birth date as dd-MM-yyyy or "" and the age as of today. With
                ' anoCurricular123, a positive year order of 2 prints "2.º Ano"; otherwise the
                ' year's description is used.
                dt.Rows.Add(RI(r, "fk_aluno"), RI(r, "processo"), RS(r, "nome"), If(nasc.HasValue, nasc.Value.ToString("dd-MM-yyyy"), ""), Idade(nasc, Date.Today), RS(r, "sexo"),
                            RS(r, "turma"), RS(r, "curso"), If(anoCurricular123 AndAlso RI(r, "ordem") > 0, RI(r, "ordem") & ".º Ano", RS(r, "ano")), RI(r, "numeroordemturma"), RS(r, "situacao"))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' Returns whole years between the birth and data; no birth date gives 0.
        ''' </summary>
        Friend Shared Function Idade(nascimento As Date?, data As Date) As Integer
            If Not nascimento.HasValue Then Return 0
            Dim anos = data.Year - nascimento.Value.Year
            ' Steps back one year when the birthday has not yet come in data's year:
            ' data.AddYears(-anos) is the same day anos years earlier, and a birth after it means
            ' the anniversary is still ahead. A 29 February birth against a 28 February data in a
            ' common year compares with 28 February, so the birthday counts from 1 March.
            If nascimento.Value.Date > data.AddYears(-anos).Date Then anos -= 1
            Return anos
        End Function

        ''' <summary>The students of a class with their identity and contacts: PKAluno, NumOrdem, Processo, Nome, DataNascimento, Idade, Morada, Telemovel, Email, Situacao.</summary>
        Public Function ImprimirRelacaoAlunosTurma(idTurma As Integer) As DataTable
            Dim dt = NovaTabela("AlunosTurma", "PKAluno:Int32", "NumOrdem:Int32", "Processo:Int32", "Nome", "DataNascimento", "Idade:Int32", "Morada", "Telemovel", "Email", "Situacao")
            ' Returns one row per enrolment in the class, ordered by order number then name.
            ' Residence, mobile and email are read without coalesce.
            For Each r As DataRow In PQ("SELECT m.fk_aluno, m.numeroordemturma, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, i.nascimento, i.residencia, i.telemovel, i.email, " &
                                       "coalesce(s.abreviatura, '') AS situacao FROM matricula m LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                                       "LEFT JOIN situacaomatricula s ON s.pk_situacaomatricula = m.fk_situacaomatricula WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, i.nome", "t", idTurma).Rows
                Dim nasc = RDN(r, "nascimento")
                ' Uses the same date and age handling as the general list.
                dt.Rows.Add(RI(r, "fk_aluno"), RI(r, "numeroordemturma"), RI(r, "processo"), RS(r, "nome"), If(nasc.HasValue, nasc.Value.ToString("dd-MM-yyyy"), ""), Idade(nasc, Date.Today),
                            RS(r, "residencia"), RS(r, "telemovel"), RS(r, "email"), RS(r, "situacao"))
            Next
            Return dt
        End Function

        ''' <summary>The guardians of the students of a class: PKEE, PKAluno, NumOrdem, Processo, NomeAluno, NomeEE, Parentesco, Morada, CodigoPostal, Localidade, Telefone, Email.</summary>
        Public Function ImprimirRelacaoEncarregadosEducacao(idTurma As Integer) As DataTable
            Dim dt = NovaTabela("EncarregadosEducacao", "PKEE:Int32", "PKAluno:Int32", "NumOrdem:Int32", "Processo:Int32", "NomeAluno", "NomeEE", "Parentesco", "Morada", "CodigoPostal", "Localidade", "Telefone", "Email")
            ' The guardian name falls back to the text stored on the enrolment when no guardian
            ' record is linked; pk_encarregadoeducacao is then null.
            For Each r As DataRow In PQ("SELECT e.pk_encarregadoeducacao, m.fk_aluno, m.numeroordemturma, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nomealuno, " &
                                       "coalesce(e.nome, m.encarregadoeducacao, '') AS nomeee, e.parentesco, e.morada, e.codigopostal, e.localidade, e.telefone, e.email " &
                                       "FROM matricula m LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao " &
                                       "WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, i.nome", "t", idTurma).Rows
                ' Columns are again filled by position, so the Rows.Add order must match the
                ' NovaTabela columns above.
                dt.Rows.Add(RI(r, "pk_encarregadoeducacao"), RI(r, "fk_aluno"), RI(r, "numeroordemturma"), RI(r, "processo"), RS(r, "nomealuno"), RS(r, "nomeee"), RS(r, "parentesco"),
                            RS(r, "morada"), RS(r, "codigopostal"), RS(r, "localidade"), RS(r, "telefone"), RS(r, "email"))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The teachers of a class with the subjects they teach and the hours summed up (lesson
        ''' times times the length of one, horasPorTempo: its minutes, or its hours when at most 1.5,
        ''' as the module's formula per year gives them): PKProfessor, Nome, Disciplina, Horas, Telefone, Email.
        ''' </summary>
        Public Function ImprimirRelacaoProfessoresTurma(idTurma As Integer, horasPorTempo As Double) As DataTable
            Dim dt = NovaTabela("ProfessoresTurma", "PKProfessor:Int32", "Nome", "Disciplina", "Horas:Double", "Telefone", "Email")
            ' Counts lesson times per teacher and subject from the class's summaries, with a
            ' summary lacking numerotempos counting as one. Rows are ordered by the subject's
            ' order, then by teacher name (column 2).
            For Each r As DataRow In PQ("SELECT p.pk_professor, coalesce(p.nome, '') AS nome, coalesce(x.nomeextenso, '') AS disciplina, sum(coalesce(ps.numerotempos, 1)) AS tempos, " &
                                       "coalesce(p.telefone, '') AS telefone, coalesce(p.email, '') AS email " &
                                       "FROM professorsumario ps JOIN professor p ON p.pk_professor = ps.fk_professor JOIN ofertaturno ot ON ot.pk_ofertaturno = ps.fk_ofertaturno " &
                                       "JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = ot.fk_ofertacurricular WHERE ps.fk_turma = @t " &
                                       "GROUP BY p.pk_professor, p.nome, p.telefone, p.email, x.nomeextenso, x.ordem ORDER BY x.ordem, 2", "t", idTurma).Rows
                ' A horasPorTempo of at most 1.5 is taken as hours per time; larger values are
                ' taken as minutes and divided by 60. So 10 times at 50 give 8.33 hours, and at
                ' 1.5 give 15. The result is rounded to two decimals.
                dt.Rows.Add(RI(r, "pk_professor"), RS(r, "nome"), RS(r, "disciplina"), Math.Round(RD(r, "tempos") * If(horasPorTempo <= 1.5, horasPorTempo, horasPorTempo / 60), 2), RS(r, "telefone"), RS(r, "email"))
            Next
            Return dt
        End Function

        ''' <summary>The students given, six to a row (NumAluno_n, NomeAluno_n, SituacaoAluno_n), by process number or order number, alphabetically when asked.</summary>
        Public Function ImprimirMapa039(alunos As List(Of DTOListaAlunosDirectorTurma), numeroProcesso As Boolean, alfabetica As Boolean) As DataTable
            ' Six slots per row with three columns each, giving 18 columns from NumAluno_1 to
            ' SituacaoAluno_6.
            Dim cols As New List(Of String)
            For n = 1 To 6
                cols.Add("NumAluno_" & n & ":Int32") : cols.Add("NomeAluno_" & n) : cols.Add("SituacaoAluno_" & n)
            Next
            Dim dt = NovaTabela("Mapa039", cols.ToArray())
            ' A Nothing list gives an empty table that still has the 18 columns.
            Dim lista = If(alunos, New List(Of DTOListaAlunosDirectorTurma))
            ' Sorts by name or by order number before slicing into rows, so slot order follows the
            ' chosen sort.
            lista = If(alfabetica, lista.OrderBy(Function(a) a.NomeAluno).ToList(), lista.OrderBy(Function(a) a.NumOrdem).ToList())
            Dim situacoes As New Dictionary(Of Integer, String)
            ' One query fetches the situation of every enrolment in the list, keyed by enrolment
            ' id.
            For Each r As DataRow In PQ("SELECT m.pk_matricula, coalesce(s.abreviatura, '') AS s FROM matricula m LEFT JOIN situacaomatricula s ON s.pk_situacaomatricula = m.fk_situacaomatricula " &
                                       "WHERE m.pk_matricula = ANY(@m)", "m", PArr(lista.Select(Function(a) a.IDMatricula))).Rows
                situacoes(RI(r, "pk_matricula")) = RS(r, "s")
            Next
            ' Each step takes the next six students: 14 students give three rows, the last with
            ' two filled slots and four DBNull slots.
            For i = 0 To lista.Count - 1 Step 6
                Dim row = dt.NewRow()
                For n = 0 To 5
                    ' Stops filling the last row when the list runs out.
                    If i + n >= lista.Count Then Exit For
                    Dim a = lista(i + n)
                    ' The number shown is the process number or the class order number, chosen by
                    ' numeroProcesso.
                    row("NumAluno_" & (n + 1)) = If(numeroProcesso, a.Processo, a.NumOrdem)
                    row("NomeAluno_" & (n + 1)) = a.NomeAluno
                    ' An enrolment the query did not return shows an empty situation.
                    row("SituacaoAluno_" & (n + 1)) = If(situacoes.ContainsKey(a.IDMatricula), situacoes(a.IDMatricula), "")
                Next
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

    End Class

    Partial Public Class TurmaService

        ''' <summary>The class of an enrolment.</summary>
        Public Function DaIDTurmaPelaMatricula(idMatricula As Integer) As Integer
            Return PInt("SELECT fk_turma FROM matricula WHERE pk_matricula = @m", "m", idMatricula)
        End Function

        ''' <summary>The subjects of the class and of the earlier classes of its course offer (factorHoras as in DaListaDisciplinasTurma).</summary>
        Public Function DaListaDisciplinasTurmaComAnosAnteriores(idTurma As Integer, factorHoras As Double) As List(Of DTODisciplinasTurma)
            Dim res As New List(Of DTODisciplinasTurma)
            ' Takes the course's classes from DaLista3TurmasCurso, keeps positive keys not above
            ' idTurma and always adds idTurma itself; Union also removes repeated keys.
            For Each t In DaLista3TurmasCurso(idTurma, 0).Where(Function(x) x > 0 AndAlso x <= idTurma).Union({idTurma})
                For Each d In DaListaDisciplinasTurma(t, factorHoras, False)
                    ' Each subject is kept from the first class in this enumeration that lists it.
                    ' When the same Pk_Disciplina appears in several classes, the later entries
                    ' are ignored.
                    If Not res.Any(Function(x) x.Pk_Disciplina = d.Pk_Disciplina) Then res.Add(d)
                Next
            Next
            ' The final order is by subject order, then by full name.
            Return res.OrderBy(Function(x) x.Ordem).ThenBy(Function(x) x.NomeExtenso).ToList()
        End Function

        ''' <summary>The students of a class in work placement (FCT) with their placements, by process number or order number.</summary>
        Public Function DaListaAlunosFCT(idTurma As Integer, porNumeroProcesso As Boolean) As List(Of DTOAlunosFCT)
            ' Sorts by process number (column 3) or class order number (column 5), then by name.
            ' The enrolment join matches both student and class, and a student without such an
            ' enrolment gets order number 0.
            Dim lista = PQ("SELECT f.pk_matriculaalunofct, f.fk_aluno, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, coalesce(m.numeroordemturma, 0) AS numordem " &
                           "FROM matriculaalunofct f LEFT JOIN identaluno i ON i.pk_identaluno = f.fk_aluno LEFT JOIN matricula m ON m.fk_aluno = f.fk_aluno AND m.fk_turma = f.fk_turma " &
                           "WHERE f.fk_turma = @t ORDER BY " & If(porNumeroProcesso, "3", "5") & ", 4", "t", idTurma).Rows.Cast(Of DataRow)().Select(Function(r) New DTOAlunosFCT With {
                               .PK_MatriculaAlunoFCT = RI(r, "pk_matriculaalunofct"), .FK_Aluno = RI(r, "fk_aluno"), .Processo = RI(r, "processo"), .Nome = RS(r, "nome")}).ToList()
            ' One call fetches the placements of all the students at once.
            Dim estagios = New FCTService().GetEstagiosAlunosFCT(lista.Select(Function(a) a.PK_MatriculaAlunoFCT).ToList())
            For Each a In lista
                Dim id = a.PK_MatriculaAlunoFCT
                ' Each student gets the placements whose _FKMatriculaAlunoFCT equals its own key,
                ' or an empty list when there are none.
                a._Estagio = estagios.Where(Function(e) e._FKMatriculaAlunoFCT = id).ToList()
            Next
            Return lista
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>Texts of the minutes and other printed documents.</summary>
    Partial Public Class Helper

        ''' <summary>A time "HH:mm" in Portuguese words: "14:30" gives "catorze horas e trinta minutos".</summary>
        Public Shared Function GetHoraEMinutosPorExtenso(hora As String) As String
            Dim t As TimeSpan
            ' Blank or unparseable input comes back as given, and Nothing comes back as "".
            If String.IsNullOrWhiteSpace(hora) OrElse Not TimeSpan.TryParse(hora.Trim(), t) Then Return If(hora, "")
            Dim u As New InovarProfissionalDAL.DAL.UtilService
            ' Only the hour and minute parts are used; a parsed day part or seconds are ignored.
            Dim h = t.Hours, m = t.Minutes
            ' Hours 1 and 2 use the feminine forms to agree with hora; other hours come from
            ' PorExtenso2 followed by "horas".
            Dim txt = If(h = 1, "uma hora", If(h = 2, "duas horas", u.PorExtenso2(h) & " horas"))
            ' Zero minutes add nothing, so "9:00" gives only the hours part; one minute is written
            ' "um minuto".
            If m > 0 Then txt &= " e " & If(m = 1, "um minuto", u.PorExtenso2(m) & " minutos")
            Return txt
        End Function

    End Class

End Namespace
