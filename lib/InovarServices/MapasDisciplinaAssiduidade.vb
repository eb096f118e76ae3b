Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs

Namespace InovarServices.SemestresProfissional

    Partial Public Class P051

        ''' <summary>
        ''' The synthesis of a student in a term (or moment: idPeriodo) for the P051d sheet: the
        ''' modules of the class's subjects with their grades up to the end date (only graded modules),
        ''' as InovarServices.Profissional.P051.GetDados gives them.
        ''' </summary>
        Public Function ImprimirSintesesAluno_P051d(idTurma As Integer, idEscola As Integer, idAluno As Integer, dataInicio As Date, dataFim As Date, ordemNatural As Boolean, valorTempo As Double,
                                                    anoCurricular123 As Boolean, mostraFCTPAP As Boolean, codigoMISI As String, idPeriodo As Integer, mostraDominios As Boolean, idAno As Integer) As DataTable
            ' When the student has more than one enrolment in the class, the one with the highest
            ' pk_matricula is the one whose synthesis is printed.
            Dim idMatricula = PInt("SELECT pk_matricula FROM matricula WHERE fk_aluno = @a AND fk_turma = @t ORDER BY pk_matricula DESC LIMIT 1", "a", idAluno, "t", idTurma)
            ' Only the Sinteses table of what Monta builds is returned. The arguments are passed
            ' by position, so any change to Monta's parameter order must be matched here.
            Return InovarServices.Profissional.P051.Monta(idTurma, idEscola, idAluno, idMatricula, idPeriodo, 0, dataInicio, dataFim, ordemNatural, False, Nothing, valorTempo, True,
                                                          False, mostraFCTPAP, False, False, mostraDominios).Sinteses
        End Function

    End Class

End Namespace

Namespace InovarProfissionalDAL.Impressao

    ''' <summary>The discipline monitoring of a class (P113): its disciplinary processes, the measures applied and the students involved.</summary>
    Public Class P113

        ''' <summary>
        ''' These three tables are filled once, in the constructor, from a single query on the
        ''' class's disciplinary processes.
        ''' </summary>
        Public ReadOnly Property ProcessosDisciplinares As DataTable
        ''' <summary>
        ''' This table holds only the processes whose measure is not empty, so it can have fewer
        ''' rows than ProcessosDisciplinares.
        ''' </summary>
        Public ReadOnly Property PemasDisciplinares As DataTable
        Public ReadOnly Property AlunosEnvolvidos As DataTable

        Public Sub New(idTurma As Integer)
            ' The left joins keep processes with no participant or no student; coalesce turns
            ' their missing text into '' and the process number into 0. The ORDER BY (date of
            ' occurrence, then name) sets the row order of the first two tables.
            Dim src = PQ("SELECT p.pk_processodisciplinar, p.dataocorrencia, coalesce(p.descricao, '') AS descricao, coalesce(pr.nome, '') AS participante, coalesce(p.medida, '') AS medida, " &
                         "p.datamedida, coalesce(p.estado, '') AS estado, p.fk_aluno, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome FROM processodisciplinar p " &
                         "LEFT JOIN professor pr ON pr.pk_professor = p.fk_professor LEFT JOIN identaluno i ON i.pk_identaluno = p.fk_aluno WHERE p.fk_turma = @t ORDER BY p.dataocorrencia, i.nome", "t", idTurma)
            ' Dates go into text columns as dd-MM-yyyy, and an empty string when the date is null.
            ProcessosDisciplinares = NovaTabela("ProcessosDisciplinares", "Data", "Processo:Int32", "Nome", "Participante", "Descricao", "Estado")
            PemasDisciplinares = NovaTabela("PenasDisciplinares", "Data", "Processo:Int32", "Nome", "Medida")
            AlunosEnvolvidos = NovaTabela("AlunosEnvolvidos", "Processo:Int32", "Nome", "Ocorrencias:Int32")
            For Each r As DataRow In src.Rows
                Dim d = RDN(r, "dataocorrencia"), dm = RDN(r, "datamedida")
                ProcessosDisciplinares.Rows.Add(If(d.HasValue, d.Value.ToString("dd-MM-yyyy"), ""), RI(r, "processo"), RS(r, "nome"), RS(r, "participante"), RS(r, "descricao"), RS(r, "estado"))
                ' A measure's date is printed empty when it has none, even though the measure
                ' itself is printed.
                If RS(r, "medida") <> "" Then PemasDisciplinares.Rows.Add(If(dm.HasValue, dm.Value.ToString("dd-MM-yyyy"), ""), RI(r, "processo"), RS(r, "nome"), RS(r, "medida"))
            Next
            ' Each fk_aluno gives one row, counting that student's processes. For example, three
            ' processes of one student print Ocorrencias 3. The groups are sorted by the name on
            ' their first row, and students with the same name keep the order in which they first
            ' appear.
            For Each g In src.Rows.Cast(Of DataRow)().GroupBy(Function(r) RI(r, "fk_aluno")).OrderBy(Function(g2) RS(g2.First(), "nome"))
                AlunosEnvolvidos.Rows.Add(RI(g.First(), "processo"), RS(g.First(), "nome"), g.Count())
            Next
        End Sub

    End Class

End Namespace

Namespace InovarServices.Profissional

    ''' <summary>The monthly attendance map of a class (P125): the lessons of the month, each student's absences in it and in the year.</summary>
    Public Class P125

        ''' <summary>The map's heading.</summary>
        Public Class Cabecalho
            Public Property Turma As String = ""
            Public Property Curso As String = ""
            Public Property AnoInicioFim As String = ""
            Public Property Mes As String = ""
            Public Property AnoLetivo As String = ""
            Public Property DirectorTurma As String = ""
            ''' <summary>
            ''' This is the month's total of lessons, in hours or in tempos as Quantidade chooses,
            ''' rounded to two decimals.
            ''' </summary>
            Public Property TemposMes As Double
            Public Property Notas As String = ""
        End Class

        ''' <summary>
        ''' _anoLetivo is the year in which the school year starts. InicioMes combines it with _mes
        ''' to get the calendar month.
        ''' </summary>
        Private ReadOnly _idTurma, _mes, _anoLetivo, _idEscola As Integer
        Private ReadOnly _desdeInicioAno, _anoCurricular123, _porAnoLectivo, _porHoraInicioFim, _ordemNatural, _alfabetica, _contaPelasHoras As Boolean
        Private ReadOnly _formulas As Dictionary(Of Integer, Double)
        Private ReadOnly _valorTempo As Double

        Public Sub New(idTurma As Integer, mes As Integer, desdeInicioAno As Boolean, anoLetivo As Integer, anoCurricular123 As Boolean, idEscola As Integer, formulas As Dictionary(Of Integer, Double),
                       porAnoLectivo As Boolean, valorTempo As Double, porHoraInicioFim As Boolean, ordemNatural As Boolean, alfabetica As Boolean, contaPelasHoras As Boolean)
            _idTurma = idTurma : _mes = mes : _desdeInicioAno = desdeInicioAno : _anoLetivo = anoLetivo : _anoCurricular123 = anoCurricular123 : _idEscola = idEscola
            _formulas = formulas : _porAnoLectivo = porAnoLectivo : _valorTempo = valorTempo : _porHoraInicioFim = porHoraInicioFim : _ordemNatural = ordemNatural
            _alfabetica = alfabetica : _contaPelasHoras = contaPelasHoras
        End Sub

        Private ReadOnly Property InicioMes As Date
            Get
                ' Months 9 to 12 fall in _anoLetivo and months 1 to 8 in the next calendar year.
                ' With _anoLetivo 2023, _mes 3 gives 1 March 2024 and _mes 10 gives 1 October
                ' 2023. Out-of-range months are clamped: _mes 0 gives January 2024 and _mes 13
                ' gives December 2023.
                Return New Date(If(_mes >= 9, _anoLetivo, _anoLetivo + 1), Math.Max(1, Math.Min(12, _mes)), 1)
            End Get
        End Property

        Private Function Quantidade(horas As Double, tempos As Integer) As Double
            ' Both the heading and the table count through this method, so the lessons and the
            ' absences always use the same unit.
            Return If(_porHoraInicioFim OrElse _contaPelasHoras, horas, tempos)
        End Function

        Public Function GetDadosCabecalho(notas As String) As Cabecalho
            ' The end date is the month's last day. For February 2024, adding one month to 1
            ' February and taking away a day gives 29 February.
            Dim aulas = AulasDadas({_idTurma}, 0, InicioMes, InicioMes.AddMonths(1).AddDays(-1))
            Return New Cabecalho With {
                .Turma = New TurmaService().DaNomeDaTurma(_idTurma, _anoCurricular123), .Curso = New CursoService().DaNomeCursoPelaTurma(_idTurma),
                .AnoInicioFim = New TurmaService().DaAnoInicioFimCurso(_idTurma), .Mes = UtilService.DaNomeMes(InicioMes.Month, False, False) & " de " & InicioMes.Year,
                .AnoLetivo = FCTService.AnoLectivoTexto(_anoLetivo), .DirectorTurma = New TurmaWebService().DaNomeDirectorTurmaTurma(_idTurma, False),
                .TemposMes = Math.Round(aulas.Rows.Cast(Of DataRow)().Sum(Function(r) Quantidade(RD(r, "horas"), RI(r, "tempos"))), 2), .Notas = If(notas, "")}
        End Function

        ''' <summary>NumOrdem, Processo, Nome, FaltasMes, FaltasJustificadasMes, FaltasAcumuladas (from the start of the year, or of the month), Percentagem (of the month's lessons).</summary>
        Public Function GetDadosTabela() As DataTable
            Dim dt = NovaTabela("P125", "NumOrdem:Int32", "Processo:Int32", "Nome", "FaltasMes:Double", "FaltasJustificadasMes:Double", "FaltasAcumuladas:Double", "Percentagem:Double")
            Dim fimMes = InicioMes.AddMonths(1).AddDays(-1)
            Dim porHoras = _porHoraInicioFim OrElse _contaPelasHoras
            ' The porHoras flag given to FaltasAlunos is the same condition Quantidade tests, so
            ' absences and lessons agree in unit.
            Dim mes = FaltasAlunos({_idTurma}, InicioMes, fimMes, porHoras)
            ' With _desdeInicioAno the start is passed as Nothing. Otherwise the range is the
            ' month's own, so FaltasAcumuladas then equals the month's total absences.
            Dim acumulado = FaltasAlunos({_idTurma}, If(_desdeInicioAno, CType(Nothing, Date?), InicioMes), fimMes, porHoras)
            Dim aulas = AulasDadas({_idTurma}, 0, InicioMes, fimMes).Rows.Cast(Of DataRow)().Sum(Function(r) Quantidade(RD(r, "horas"), RI(r, "tempos")))
            ' The student list and its order come from AlumnosOrdenados with _alfabetica, not from
            ' the absence rows, so a student with no absences still gets a row, with zeros.
            For Each a As DataRow In AlunosOrdenados(_idTurma, _alfabetica, False).Rows
                Dim idA = RI(a, "fk_aluno")
                Dim fm = mes.Rows.Cast(Of DataRow)().Where(Function(x) RI(x, "fk_aluno") = idA).ToList()
                ' The month's query can give several rows for a student; ft and fj are summed
                ' across them.
                Dim ft = fm.Sum(Function(x) RD(x, "ft")), fj = fm.Sum(Function(x) RD(x, "fj"))
                Dim fa = acumulado.Rows.Cast(Of DataRow)().Where(Function(x) RI(x, "fk_aluno") = idA).Sum(Function(x) RD(x, "ft"))
                ' The percentage is the month's absences over the month's lessons. For example, 6
                ' missed out of 120 gives 5. When there were no lessons it is 0, which avoids
                ' dividing by zero. Justified absences are printed but do not change the
                ' percentage.
                dt.Rows.Add(RI(a, "numeroordemturma"), RI(a, "numeroprocesso"), RS(a, "nome"), Math.Round(ft, 2), Math.Round(fj, 2), Math.Round(fa, 2), If(aulas > 0, Math.Round(ft * 100 / aulas, 2), 0))
            Next
            Return dt
        End Function

    End Class

End Namespace
