' Builds a PDF report of a class's weekly instrument timetable, listing each student with
' instrument, teacher, grade and lesson slots. Clicking print opens a date dialog, and the chosen
' date goes to Imprime(Date). That method reads session values and runs the heavy Imprime overload
' on an ASyncTask, followed by PublishReport. The heavy overload checks the date, expands it to
' its Monday–Saturday week and calls GetDados, which turns timetable rows into one line per
' student, instrument and teacher. PublishReport stores the produced bytes in _pdf, which the PDF
' property exposes, and the send flag set by Print(send) reaches that publish call.
Imports Telerik.Reporting
Imports Relatorios.Alunos.EB224
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Reporting
Imports InovarDal
Imports ServiceStack.Text
Imports Relatorios.Common

Public Class EB224
    Inherits ButtonTelerik
    Implements IAmReportButton
    ''' <summary>
    ''' Print(send) overwrites this flag before the dialog opens, and PublishReport later hands it
    ''' to PublishWithFileName; calls that never pass through Print(send) keep the default True.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' This flag chooses abbreviated or full weekday text when rows are built, and it is also
    ''' handed to RelatorioEB224.
    ''' </summary>
    Public isEB226 As Boolean = False
    ''' <summary>
    ''' When fromRelatorios is False, the session's report class list is auto-filled before the
    ''' button text, tooltip and click action are set.
    ''' </summary>
    Public Sub New(Optional fromRelatorios As Boolean = False)
        Dim s = SessionHelper.GetFromSession
        If Not fromRelatorios Then
            s.Report.TurmasAutoFill()
        End If
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EA224")
        ButtonToolTip = "Horário de instrumentos das disciplinas de prática individualizada"
        SetActionToPrintClick(AddressOf Print)
    End Sub
#Region "IAmReportButton"
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' This name serves both as the report title argument to RelatorioEB224 and as the file
            ' name given to PublishWithFileName.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
        End Get
    End Property
    ''' <summary>
    ''' The flag is stored first so that the publish step, which runs after the dialog and the
    ''' background task, sees the caller's value.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Basico_1_Ciclo,
                    InovarServices.EnsinoBasico.NivelEnsino.Basico_2_Ciclo,
                    InovarServices.EnsinoBasico.NivelEnsino.Basico_3_Ciclo,
                    InovarServices.EnsinoBasico.NivelEnsino.Secundario_Cientifico_Humanistico,
                    InovarServices.EnsinoBasico.NivelEnsino.Secundario_Artistico_Especializado,
                    InovarServices.EnsinoBasico.NivelEnsino.EnsinoBasicoMusical_Ciclo,
                    InovarServices.EnsinoBasico.NivelEnsino.EnsinoSecundarioMusical,
                    InovarServices.EnsinoBasico.NivelEnsino.ModalidadeEducacaoBasica,
                    InovarServices.EnsinoBasico.NivelEnsino.ModalidadeEducacaoSecundaria}
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value is first set to False so the dictionary holds a key for each,
    ''' and then only Turma is marked as required.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dadosNecessarios As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                dadosNecessarios(item) = False
            Next
            dadosNecessarios(ReportDataNeeded.Turma) = True

            Return dadosNecessarios
        End Get
    End Property
#End Region
    Private Sub Print()
        ' The dialog is prefilled with today's date, and its NovaData callback passes the
        ' confirmed date on to Imprime.
        Dim form = New JInsereData With {.NovaData = Sub(a) Imprime(a)}
        form.PopulateForm(True, Date.Now.To_ddmmyyyy_ZeroPadded)
        form.ShowDialog()
    End Sub

    Public Function DataForaDosLimites(data As Date, dataMinima As Date, dataMaxima As Date) As Boolean
        ' Only the date part is compared, so a time of day never pushes a date out of range; the
        ' edge days follow IsBetween's rule.
        Return Not data.Date.IsBetween(dataMinima, dataMaxima)
    End Function

    Private Sub Imprime(data As Date)
        ' Session and application values are read here, before the async task starts, and passed
        ' by value into the worker overload. The allowed range runs from the start of period 1 to
        ' the start of period 3.
        Dim s = SessionHelper.GetFromSession,
            [global] = ApplicationHelper.GetFromApplication,
            anoLetivoTexto = s.AnoLectivo.Texto,
            dataInicio = s.AnoLectivo.InicioPeriodo(1).Date,
            dataTermo = s.AnoLectivo.InicioPeriodo(3).Date,
            numPautaTurmaProcesso = [global].Config.NumPautaTurmaProcesso,
            pkTurma = s.Report.FK_Turma

        ' The first delegate builds and adds the report page, and the second publishes it through
        ' PublishReport.
        Dim at As New ASyncTask(300)
        at.Run(
            Sub()
                Imprime(data, dataInicio, dataTermo, pkTurma, anoLetivoTexto, numPautaTurmaProcesso)
            End Sub,
            Sub()
                PublishReport()
            End Sub)
    End Sub

    Private Sub Imprime(data As Date, dataMinima As Date, dataMaxima As Date, idTurma As Integer, anoLetivoTexto As String, numPautaTurmaProcesso As Boolean)
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        ' A date outside the range ends the run silently with the cursor restored, so no page is
        ' added; a date after period 3 has started is rejected, for example.
        If DataForaDosLimites(data, dataMinima, dataMaxima) Then
            Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            Return
        End If

        Dim ser As New InovarServices.GLOBAL_.UtilService
        ' The week returned for the date must contain a Monday and a Saturday, because First picks
        ' them as di and df. Both then bound the query and fill the header's week fields.
        Dim lstDatasSemana As List(Of Date) = ser.DaDatasSemana(data, False)
        Dim di As Date = lstDatasSemana.Where(Function(x) x.DayOfWeek = DayOfWeek.Monday).First
        Dim df As Date = lstDatasSemana.Where(Function(x) x.DayOfWeek = DayOfWeek.Saturday).First

        Dim dados = GetDados(idTurma, di, df, numPautaTurmaProcesso)
        ' When no student lines result, nothing is added and the cursor is reset.
        If dados Is Nothing OrElse Not dados.Any Then
            Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            Exit Sub
        End If

        Dim eB224Data = New Construtor With {
            .AnoLetivo = anoLetivoTexto,
            .Turma = New InovarServices.EnsinoBasico.TurmaService().DaNomeTurmaComAno(idTurma),
            .DiretorTurma = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaDirectorTurma(idTurma),
            .Curso = New InovarServices.EnsinoBasico.CurriculosService().DaNomeCursoDaTurma(idTurma),
            .SemanaDe = di.To_ddmmyyyy_ZeroPadded,
            .SemanaAte = df.To_ddmmyyyy_ZeroPadded
        }

        Dim report As Telerik.Reporting.Report = New RelatorioEB224(eB224Data, NomeReduzidoRelatorio, isEB226)
        report.SetToReport(dados)
        AddPage(report, DownloadContentType.Pdf, False)

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub

    Private Function GetDados(pkTurma As Integer, dataInicio As Date, dataTermo As Date, ordemProcesso As Boolean) As List(Of Linha)
        ' A class id of 0 short-circuits to an empty list, so no query runs.
        If pkTurma = 0 Then Return New List(Of Linha)
        Dim res As New List(Of Linha)

        Dim ser As New InovarServices.GLOBAL_.UtilService

        Dim ser1 = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout()
        Dim ser3 = New InovarServices.EnsinoBasico.ProfessorServiceNovoLayout()

        Dim AppOrigem As InovarMais.Core.Shared.AppItem = 2

        ' These patterns are built from the class id and tested against listaTurmas, so a
        ' timetable row can match through a class list as well as its own Fk_Turma. The last one
        ' compares the whole list text exactly, for example '[7]' for class 7.
        Dim stringLike1 = $"listaTurmas LIKE '[{pkTurma},%'"
        Dim stringLike2 = $"listaTurmas LIKE '%,{pkTurma},%'"
        Dim stringLike3 = $"listaTurmas LIKE '%,{pkTurma}]'"
        Dim stringLike4 = $"cast(listaTurmas as varchar(4000)) = '[{pkTurma}]'"

        ' Rows must also fall within dataInicio–dataTermo, have Fk_ActividadeNaoLectiva 0, a
        ' teacher id above 0 and the given AplicacaoOrigem. Column aliases match the names read
        ' through row.Try below.
        Dim horarios As DataTable = InovarMais.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, $"{DALIDENT.DB.Select($"{DALIDENT.Horario.Columns.Pk_Horario} Pk_Horario", $"{DALIDENT.Horario.Columns.Dia} Dia", $"{DALIDENT.Horario.Columns.HoraInicio} HoraInicio", $"{DALIDENT.Horario.Columns.HoraTermo} HoraTermo", $"{DALIDENT.Horario.Columns.Fk_Professor} Fk_Professor", $"{DALIDENT.Horario.Columns.Fk_Disciplina} Fk_Disciplina", $"{DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar} Fk_GrupoOpcaoDisciplinar", $"{DALIDENT.Horario.Columns.NumeroTurno} NumeroTurno", $"{DALIDENT.Horario.Columns.ListaAlunos} listaAlunos").From(DALIDENT.Horario.Schema).BuildSqlStatement} WHERE ({DALIDENT.Horario.Columns.Fk_Turma} = {pkTurma} OR ({String.Join(" OR ", {stringLike1, stringLike2, stringLike3, stringLike4})})) AND {ser.SQLIsBetween(DALIDENT.Horario.Columns.Dia, dataInicio, dataTermo)} AND {DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva} = 0 AND {DALIDENT.Horario.Columns.Fk_Professor} > 0 AND {DALIDENT.Horario.Columns.AplicacaoOrigem} = {CInt(AppOrigem)}", InovarMais.Core.SQL.EmptyParam)

        ' Grouping by id and taking First leaves one entry per teacher and per discipline, so
        ' duplicate ids from the services cannot make ToDictionary throw.
        Dim dictPrefessores = ser3.DaListaProfessoresTurma(pkTurma).GroupBy(Function(x) x.FK_Professor).ToDictionary(Function(k) k.Key, Function(v) v.First)
        Dim dictDisciplinasTurma = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaListaDisciplinasTurmaEDeEnsinoArticulado(pkTurma, True).GroupBy(Function(x) x.PK_Disciplina).ToDictionary(Function(k) k.Key, Function(v) v.First)

        ' Whether the class's Fk_Ano is 14, 15 or 16 is passed to the situations service together
        ' with the numbering-order setting.
        Dim isEB225 = New InovarDal.DALENSINOBASICO.Turma(pkTurma).Fk_Ano.IsIn({14, 15, 16})
        Dim situacoesDisciplinas = ser1.DaListaSituacoesDisciplinasBasico(pkTurma, ordemProcesso, isEB225)

        ' Only a student's first situation is kept, and it is used for name, number and enrolment
        ' lookups.
        Dim dictAlunosSituacoes = situacoesDisciplinas.
            GroupBy(Function(x) x.PK_Aluno).
            ToDictionary(Function(x) x.Key, Function(z) z.First)

        Dim l As New List(Of Linha)
        For Each row As DataRow In horarios.Rows
            ' Missing values fall back to today's date, the current time text, 0 for ids and an
            ' empty student list.
            Dim diaHorario = row.Try("Dia", Now.Date)
            Dim horaInicio = row.Try("HoraInicio", Now.ToShortTimeString)
            Dim horaTermo = row.Try("HoraTermo", Now.ToShortTimeString)
            Dim pkProfessor = row.Try("Fk_Professor", 0)
            Dim pkDisciplina = row.Try("Fk_Disciplina", 0)
            Dim pkGrupoOpcionalDisciplina = row.Try("Fk_GrupoOpcaoDisciplinar", 0)
            Dim numTurno = row.Try("NumeroTurno", 0)
            Dim listaAlunosJson = row.Try("listaAlunos", "")

            Dim disciplina = dictDisciplinasTurma.Try(pkDisciplina, Nothing)

            ' Only rows whose discipline belongs to the class, has a name containing "instrumento"
            ' in any case, and has a teacher known to the class produce lines; all other rows are
            ' skipped without notice.
            If disciplina IsNot Nothing AndAlso disciplina.Disciplina.ToLower.Contains("instrumento") Then
                Dim professor = dictPrefessores.Try(pkProfessor, Nothing)

                If professor IsNot Nothing Then
                    Dim lstAlunos As New List(Of Integer)
                    ' Without a stored student list, students are taken from situations whose
                    ' disciplines match on discipline, option group and shift number. Otherwise,
                    ' the JSON array of student ids is used exactly as stored.
                    If String.IsNullOrWhiteSpace(listaAlunosJson) Then
                        Dim alunos = situacoesDisciplinas.FindAll(
                                Function(x) x.Disciplinas.Any(
                                    Function(z) z.PK_Disciplina = pkDisciplina AndAlso
                                        z.FK_GrupoOpcaoDisciplinar = pkGrupoOpcionalDisciplina AndAlso
                                        z.NumeroTurno = numTurno
                                )
                            )
                        If alunos Is Nothing OrElse Not alunos.Any Then Continue For

                        lstAlunos.AddRange(alunos.Select(Function(x) x.PK_Aluno).ToList)
                    Else
                        lstAlunos.AddRange(listaAlunosJson.FromJson(Of List(Of Integer)))
                    End If

                    If lstAlunos IsNot Nothing AndAlso lstAlunos.Any Then
                        For Each idAluno In lstAlunos
                            ' A student id that has no situation in the class is skipped, so
                            ' listed ids outside the class produce no line.
                            Dim aluno = dictAlunosSituacoes.Try(idAluno, Nothing)
                            If aluno Is Nothing Then Continue For

                            ' A grade of 0 is shown as "--", and any other value gets the ordinal
                            ' sign, so 3 becomes "3º".
                            Dim grau = InovarServices.EnsinoArtistico.ArtisticoServiceNew.GetGrauPeloIdMatricula(aluno.PK_Matricula)

                            Dim novaLinha As New Linha With {
                                .IdProfessorInstrumento = professor.FK_Professor,
                                .NomeProfessorInstrumento = professor.Professor,
                                .IdInstrumento = disciplina.PK_Disciplina,
                                .NomeInstrumento = disciplina.Disciplina.Split("-"c).LastOrDefault().Trim(),
                                .IdAluno = aluno.PK_Aluno,
                                .NomeAluno = aluno.Nome,
                                .Grau = If(grau = 0, "--", grau & "º"),
                                .NumeroAluno = aluno.Ordem,
                                .Dia = New Dia With {
                                    .DayOfWeek = diaHorario.DayOfWeek,
                                    .Data = diaHorario.To_ddmmyyyy_ZeroPadded,
                                    .Dia = If(isEB226,
                                        ser.DaDiaSemanaTextoAbreviado(diaHorario.DayOfWeek + 1),
                                        ser.DaDiaSemanaTexto(diaHorario.DayOfWeek + 1)),
                                    .Hora = horaInicio & " - " & horaTermo
                                }
                            }
                            l.Add(novaLinha)
                        Next
                    End If
                End If
            End If
        Next

        If l Is Nothing OrElse Not l.Any Then Return res

        ' At this point each line covers one student and one timetable slot. Grouping on every
        ' student, instrument and teacher field merges a student's two piano lessons with the same
        ' teacher into one line with two slots.
        Dim grupos = l.GroupBy(Function(x) New With {
            Key x.IdAluno,
            Key x.NomeAluno,
            Key x.NumeroAluno,
            Key x.Grau,
            Key x.IdInstrumento,
            Key x.NomeInstrumento,
            Key x.IdProfessorInstrumento,
            Key x.NomeProfessorInstrumento
        })

        For Each grupo In grupos
            Dim novaLinha = New Linha With {
                .IdProfessorInstrumento = grupo.Key.IdProfessorInstrumento,
                .NomeProfessorInstrumento = grupo.Key.NomeProfessorInstrumento,
                .IdInstrumento = grupo.Key.IdInstrumento,
                .NomeInstrumento = grupo.Key.NomeInstrumento,
                .IdAluno = grupo.Key.IdAluno,
                .NomeAluno = grupo.Key.NomeAluno,
                .Grau = grupo.Key.Grau,
                .NumeroAluno = grupo.Key.NumeroAluno
            }

            Dim diasHoras As New List(Of Dia)
            ' Slots with the same weekday, date, label and hours collapse into one, such as a
            ' student id repeated in a stored list.
            Dim diasDistinct = grupo.GroupBy(Function(x) New With {
                Key x.Dia.DayOfWeek,
                Key x.Dia.Data,
                Key x.Dia.Dia,
                Key x.Dia.Hora
            }).ToList

            For Each item In diasDistinct
                diasHoras.Add(New Dia With {
                    .DayOfWeek = item.Key.DayOfWeek,
                    .Data = item.Key.Data,
                    .Dia = item.Key.Dia,
                    .Hora = item.Key.Hora
                })
            Next

            ' Hours are compared as text, so within a day "09:00 - 10:00" comes before "14:00 -
            ' 15:00" only because of the zero padding.
            novaLinha.Dias.AddRange(diasHoras.OrderBy(Function(x) x.DayOfWeek).ThenBy(Function(x) x.Hora).ToList)

            res.Add(novaLinha)
        Next

        ' Lines are sorted by student number, then instrument, then grade text, then teacher name.
        Return res.OrderBy(Function(x) x.NumeroAluno).ThenBy(Function(x) x.NomeInstrumento).ThenBy(Function(x) x.Grau).ThenBy(Function(x) x.NomeProfessorInstrumento).ToList
    End Function


    Private Sub PublishReport()
        ' _pdf stays Nothing until this publish step runs after the background build.
        _pdf = PublishWithFileName(_send, DownloadContentType.Pdf, "", NomeReduzidoRelatorio, False)
    End Sub

    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

End Class
