' Builds a PDF report for one class that lists each teacher of instrument subjects, the
' instruments they teach in that class and the students in each instrument. The constructor sets
' the button text and wires the click to the parameterless Print. Print reads the class and year
' from the session and runs Imprime in a background task, with PublishReport passed as the
' follow-up. Imprime gets the grouped rows from GetDados, builds the report header and adds the
' page. PublishReport stores the published bytes in _pdf, using the _send flag set by Print(send).
Imports Gizmox.WebGUI.Forms
Imports i9.Services.Reports
Imports InovarDal
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports Relatorios.Alunos.EB227
Imports ServiceStack.Text
Imports Telerik.Reporting

Public Class EB227
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Defaults to True for clicks on the button; Print(send) overwrites it before printing, and
    ''' PublishReport passes it on when publishing.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until PublishReport runs after the background task and fills it with the
    ''' published PDF.
    ''' </summary>
    Private _pdf As Byte()

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' When fromRelatorios is True, the session report's class list is not auto-filled.
    ''' </summary>
    Public Sub New(Optional ByVal fromRelatorios As Boolean = False)
        Dim session As SessionHelper = SessionHelper.GetFromSession
        If Not (fromRelatorios) Then session.Report.TurmasAutoFill()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB227")
        ButtonToolTip = "Docentes de instrumentos e alunos"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Also used as the file name passed to PublishWithFileName in PublishReport.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the send flag so PublishReport can read it once the background task has run.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() _
            {
                NivelEnsino.EB23,
                NivelEnsino.Secundario,
                NivelEnsino.Profissional,
                NivelEnsino.EnsinoMedioPortugues,
                NivelEnsino.EnsinoMedioIngles,
                NivelEnsino.EnsinoMedioPortuguesFrances,
                NivelEnsino.Pre,
                NivelEnsino.EnsinoMedioIBAproximacoesLinguas,
                NivelEnsino.EnsinoMedioIB
            }
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every value of the enum starts as False, and then only Turma is marked True, so a
            ' class is the only input this report asks for.
            Dim dadosNecessarios As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each dataNeeded As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dadosNecessarios(dataNeeded) = False
            Next
            dadosNecessarios(ReportDataNeeded.Turma) = True
            Return dadosNecessarios
        End Get
    End Property

    Private Sub Print()
        Dim session As SessionHelper = SessionHelper.GetFromSession
        ' The year text, the numbering option and the class key are read here and passed as
        ' arguments to Imprime, so the work passed to the task gets plain values.
        Dim anoLetivoTexto As String = session.AnoLectivo.Texto
        Dim numPautaTurmaProcesso As Boolean = ApplicationHelper.GetFromApplication.Config.NumPautaTurmaProcesso
        Dim idTurma As Integer = session.Report.FK_Turma
        ' Imprime is passed as the work and PublishReport as the follow-up; PublishReport
        ' publishes whatever pages Imprime added.
        Call New ASyncTask(300, "", Nothing).Run(
            Sub() Imprime(idTurma, anoLetivoTexto, numPautaTurmaProcesso),
            Sub() PublishReport())
    End Sub

    Private Sub Imprime(idTurma As Integer, anoLetivoTexto As String, numPautaTurmaProcesso As Boolean)
        ' The Finally block restores the cursor on every exit, including the early returns for a
        ' zero class key or no data.
        Cursor = Cursors.WaitCursor
        Try
        If idTurma = 0 Then
            Return
        End If

        Dim turmaService As New InovarServices.EnsinoBasico.TurmaService()
        Dim turmaServiceNew As New TurmaServiceNovoLayout()
        Dim currículoService As New CurriculosService()

        Dim dadosRelatório As List(Of Relatorios.Alunos.EB227.Linha) = Me.GetDados(idTurma, numPautaTurmaProcesso)

        ' With no rows, no page is added, so the follow-up publishes without this report's page.
        If dadosRelatório Is Nothing OrElse Not dadosRelatório.Any Then
            Return
        End If

        ' The header carries the year text plus the class name, class director and course name,
        ' each looked up by class key.
        Dim construtor = New Construtor With {.AnoLetivo = anoLetivoTexto, .Turma = turmaService.DaNomeTurmaComAno(idTurma), .DiretorTurma = turmaServiceNew.DaDirectorTurma(idTurma), .Curso = currículoService.DaNomeCursoDaTurma(idTurma)}

        Dim report As Relatorios.Alunos.EB227.RelatorioEB227 = New Relatorios.Alunos.EB227.RelatorioEB227(construtor, "EB227")

        report.SetToReport(dadosRelatório)
        Me.AddPage(report, DownloadContentType.PDF, False)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Returns one row per teacher, each holding that teacher's instruments sorted by name and each
    ''' instrument's students, with rows sorted by teacher name. A class key of zero gives an empty
    ''' list.
    ''' </summary>
    Private Function GetDados(pkTurma As Integer, ordemProcesso As Boolean) As List(Of Relatorios.Alunos.EB227.Linha)

        Dim linhas As New List(Of Relatorios.Alunos.EB227.Linha)
        If pkTurma = 0 Then

            Return linhas
        End If

        Dim servicoUtil As New GLOBAL_.UtilService()
        Dim turmaServiceNovoLayout As New TurmaServiceNovoLayout()
        Dim professorServiceNovoLayout As New ProfessorServiceNovoLayout()

        'Start search horários
        Dim aplicacaoOrigem As AppItem = AppItem.CC_Assiduidade

        ' listaTurmas holds a bracketed, comma-separated list of class keys. The four patterns
        ' match the key as first, middle, last or sole element. For key 34, "[12,34,56]" matches
        ' the second pattern. Because each pattern includes the brackets or commas around the key,
        ' 134 does not match.
        Dim like1 As String = $"listaTurmas LIKE '[{pkTurma},%'"
        Dim like2 As String = $"listaTurmas LIKE '%,{pkTurma},%'"
        Dim like3 As String = $"listaTurmas LIKE '%,{pkTurma}]'"
        Dim like4 As String = $"cast(listaTurmas as varchar(4000)) = '[{pkTurma}]'"

        ' Selects timetable rows linked to the class directly or through listaTurmas. Rows must
        ' have no non-teaching activity, must have a teacher, and must come from the attendance
        ' application.
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident,
            DALIDENT.DB.
            Select($"{DALIDENT.Horario.Columns.Pk_Horario} Pk_Horario", $"{DALIDENT.Horario.Columns.Fk_Professor} Fk_Professor", $"{DALIDENT.Horario.Columns.Fk_Disciplina} Fk_Disciplina", $"{DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar} Fk_GrupoOpcaoDisciplinar", $"{DALIDENT.Horario.Columns.NumeroTurno} NumeroTurno",
            $"{DALIDENT.Horario.Columns.ListaAlunos} listaAlunos").
            From(DALIDENT.Horario.Schema).BuildSqlStatement() &
            $" WHERE ({DALIDENT.Horario.Columns.Fk_Turma} = {pkTurma} OR ({String.Join(" OR ", {like1, like2, like3, like4})})) " &
            $"AND {DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva} = 0 " &
            $"AND {DALIDENT.Horario.Columns.Fk_Professor} > 0 " &
            $"AND {DALIDENT.Horario.Columns.AplicacaoOrigem} = {CInt(aplicacaoOrigem)}",
            SQL.EmptyParam)

        Dim professoresDaTurma = professorServiceNovoLayout.DaListaProfessoresTurma(pkTurma)
        ' Grouping before ToDictionary keeps the first entry for each teacher key, so duplicate
        ' keys do not throw.
        Dim dictProfessores As Dictionary(Of Integer, DTOProfessoresDaDisciplina) = professoresDaTurma.GroupBy(Function(x) x.FK_Professor).ToDictionary(Function(k) k.Key, Function(v) v.First)

        Dim disciplinasDaTurma = New TurmaServiceNovoLayout().DaListaDisciplinasTurmaEDeEnsinoArticulado(pkTurma, True)
        ' Includes articulated-teaching disciplines; like the teachers, these are keyed by the
        ' first entry per discipline key.
        Dim dictDisciplinas As Dictionary(Of Integer, DTODisciplinasTurma) = disciplinasDaTurma.GroupBy(Function(x) x.PK_Disciplina).ToDictionary(Function(k) k.Key, Function(v) v.First)
        'End search horários

        'Obter Alunos
        'Condição para poder usar as novas estruturas de dados
        Dim usaNovoFormatoNotas As Boolean = New DALENSINOBASICO.Turma(pkTurma).Fk_Ano.IsIn({14, 15, 16})
        ' The new grade format is used when the class year key is 14, 15 or 16; the resulting
        ' student list also decides which students may appear.
        Dim listaAlunosSituacao As List(Of DTOAlunoParaSituacaoDisciplina) = turmaServiceNovoLayout.DaListaSituacoesDisciplinasBasico(pkTurma, ordemProcesso, usaNovoFormatoNotas)
        Dim dictAlunos As Dictionary(Of Integer, DTOAlunoParaSituacaoDisciplina) = listaAlunosSituacao.GroupBy(Function(x) x.PK_Aluno).ToDictionary(Function(k) k.Key, Function(v) v.First)
        'End obter alunos

        Dim profsInstrumento As Dictionary(Of Integer, DALIDENT.Professor) = UtilService.DaIdentProfs(dt.Distinct("Fk_Professor"))

        Dim linhasProcessar As New List(Of Relatorios.Alunos.EB227.Linha)

        For Each row As DataRow In dt.Rows

            ' Missing or null columns fall back to 0, or to an empty string for the student list.
            Dim fkProfessor As Integer = row.Try("Fk_Professor", 0)
            Dim fkDisciplina As Integer = row.Try("Fk_Disciplina", 0)
            Dim fkGrupoOpcaoDisciplinar As Integer = row.Try("Fk_GrupoOpcaoDisciplinar", 0)
            Dim numeroTurno As Integer = row.Try("NumeroTurno", 0)
            Dim listaAlunos As String = row.Try(Of String)("listaAlunos", "")

            Dim disciplina As DTODisciplinasTurma = dictDisciplinas.Try(fkDisciplina, Nothing)

            ' Only subjects whose name contains "instrumento", in any case, are kept. The teacher
            ' must also be one of the class's teachers.
            If disciplina Is Nothing OrElse Not disciplina.Disciplina.ToLower().Contains("instrumento") OrElse dictProfessores.Try(fkProfessor, Nothing) Is Nothing Then
                Continue For
            End If

            Dim professor As DALIDENT.Professor = profsInstrumento.Try(fkProfessor, Nothing)

            Dim alunosDoHorario As New List(Of Integer)

            ' With no stored student list, the students are taken from the class list: those with
            ' a discipline entry that matches this row's discipline, option group and shift.
            If String.IsNullOrWhiteSpace(listaAlunos) Then

                Dim dtos As List(Of DTOAlunoParaSituacaoDisciplina) = listaAlunosSituacao.FindAll(Function(x) x.Disciplinas.Any(Function(z) z.PK_Disciplina = fkDisciplina AndAlso z.FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar AndAlso z.NumeroTurno = numeroTurno))

                If dtos Is Nothing OrElse Not dtos.Any() Then
                    Continue For
                End If

                alunosDoHorario.AddRange(dtos.Select(Function(x) x.PK_Aluno).ToList())

            Else

                ' The stored list is a JSON array of student keys.
                alunosDoHorario.AddRange(listaAlunos.FromJson(Of List(Of Integer)))

            End If

            If alunosDoHorario Is Nothing OrElse Not alunosDoHorario.Any() Then
                Continue For
            End If

            ' Student identity data is loaded once per timetable row for all of that row's
            ' students.
            Dim identAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(alunosDoHorario)

            For Each fkAluno As Integer In alunosDoHorario
                ' Students not in the class situation list are skipped, so students listed for
                ' other classes are left out.
                If dictAlunos.Try(fkAluno, Nothing) IsNot Nothing Then
                    ' The instrument is the text after the last hyphen, trimmed. For example,
                    ' "Instrumento - Piano" gives "Piano", and a name with no hyphen is kept
                    ' whole.
                    Dim instrumento As String = disciplina.Disciplina.Split("-"c).LastOrDefault().Trim()
                    Dim aluno As DALIDENT.IdentAluno = identAlunos.Try(fkAluno, Nothing)

                    Dim linha As New Relatorios.Alunos.EB227.Linha With {
                        .NumeroProcesso = professor.NumeroDeProcesso,
                        .NomeDocente = professor.Nome,
                        .Instrumento = New Relatorios.Alunos.EB227.Instrumento With {
                            .NomeInstrumento = instrumento
                        },
                        .Aluno = New Relatorios.Alunos.EB227.Aluno With {
                            .NomeAluno = aluno.Nome,
                            .NumeroInterno = aluno.NumeroProcesso
                        }
                    }
                    ' At this point there is one flat row per teacher, instrument and student; the
                    ' nesting is built below.
                    linhasProcessar.Add(linha)
                End If
            Next

        Next

        If linhasProcessar Is Nothing OrElse Not linhasProcessar.Any Then
            Return linhas
        End If
        ' Anonymous types with Key fields compare by value. A teacher is therefore identified by
        ' process number plus name.
        For Each grupo In linhasProcessar.GroupBy(Function(x) New With {Key .NumeroProcesso = x.NumeroProcesso, Key .NomeDocente = x.NomeDocente})
            Dim linha As New Relatorios.Alunos.EB227.Linha With {
                .NumeroProcesso = grupo.Key.NumeroProcesso,
                .NomeDocente = grupo.Key.NomeDocente
            }
            Dim grupoInt = grupo
            Dim instrumentosPorNome = grupoInt.GroupBy(Function(x) New With {Key .Instrumento = x.Instrumento.NomeInstrumento}).ToList()
            Dim listaInstrumentos As New List(Of Relatorios.Alunos.EB227.Instrumento)
            For Each subgrupo In instrumentosPorNome
                ' Grouping by name and internal number removes repeats, so a student in several
                ' timetable rows of the same instrument is listed once. The order is the order of
                ' first appearance.
                Dim alunosPorNomeNumero = subgrupo.GroupBy(Function(x) New With {Key .NomeAluno = x.Aluno.NomeAluno, Key .NumeroInterno = x.Aluno.NumeroInterno}).ToList()
                Dim listaAlunos As New List(Of Relatorios.Alunos.EB227.Aluno)
                For Each subGrupoNumeroAluno In alunosPorNomeNumero
                    listaAlunos.Add(New Relatorios.Alunos.EB227.Aluno With {
                        .NomeAluno = subGrupoNumeroAluno.Key.NomeAluno,
                        .NumeroInterno = subGrupoNumeroAluno.Key.NumeroInterno
                    })
                Next
                listaInstrumentos.Add(New Relatorios.Alunos.EB227.Instrumento With {
                    .NomeInstrumento = subgrupo.Key.Instrumento,
                    .Alunos = listaAlunos
                })
            Next

            ' Instruments are sorted by name within each teacher.
            linha.Instrumentos.AddRange(listaInstrumentos.OrderBy(Function(x) x.NomeInstrumento).ToList())
            linhas.Add(linha)
        Next
        ' Teachers are sorted by name; teachers with the same name keep their grouping order.
        Return linhas.OrderBy(Function(x) x.NomeDocente).ToList()
    End Function


    Private Sub PublishReport()
        ' The report's short name is used as the file name, and the send flag decides how the PDF
        ' is delivered.
        Me._pdf = PublishWithFileName(Me._send, DownloadContentType.PDF, "", Me.NomeReduzidoRelatorio, False)

    End Sub

End Class
