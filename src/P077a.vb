' Produces a class timetable for a chosen week as one merged PDF with a page per selected student,
' built with Crystal Reports. Print reads the class and a reference date from the session into
' fields, then opens a student picker. The picker's EscolheuAlunos event runs VerificaAlunos. For
' school years from 2021 it hands off to VerificaAlunos_2021, which builds per-enrolment tables;
' older years use one timetable and one teacher table for the whole class. Both paths call
' ImprimeMapa077a per student and merge the streams, so Print must run first because later steps
' read _IDTurma and _umaDataDaSemana.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarMais.Reporting.Telerik.ReportDefinitions
Imports ArvoreLista
Imports ArvoreLista.Itens
Imports Reporting.Telerik.ReportDefinitions
Imports System.Collections.Generic
Imports InovarDestaques
Imports MembershipRolesProfiles
Imports Gizmox.WebGUI.Common.Interfaces
Imports System.Data
Imports System.Data.DataTable
Imports InovarProfissionalDAL
Imports System.IO
Imports InovarProfissionalDAL.DAL
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Public Class P077a

    Inherits ButtonReport_Profissional
    Implements IAmReportButton

#Region " Objects and Variables "

    ''' <summary>
    ''' When True the merged PDF is sent to the browser as a download; when False it is published on
    ''' the bus. Only Print(send) changes it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Zero means no class is selected, and Print stops there. Both generation paths and
    ''' ImprimeMapa077a read it, the last for the class name and the course start and end years.
    ''' </summary>
    Private _IDTurma As Integer = 0
    ''' <summary>
    ''' Any date inside the week to print; DaDatasSemana expands it into that week's list of dates.
    ''' </summary>
    Private _umaDataDaSemana As Date
    ''' <summary>
    ''' Both helpers are captured when the button is built; the class, date and school year they
    ''' hold are read only when printing.
    ''' </summary>
    Private mySession As SessionHelper = SessionHelper.GetFromSession()
    Private app As ApplicationHelper = ApplicationHelper.GetFromApplication()

#End Region

    Public Sub New(ByVal nomeMenu As String)

        Me.NomeOriginalBotao = GetType(P077a).Name
        Me.ButtonToolTip = "Horário letivo (para enc. educação)"

        ' The visible label comes from EscolaService, keyed by the menu name and given the type
        ' name for both remaining arguments.
        Me.ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)

        SetActionToPrintClick(AddressOf Print)

    End Sub


    ''' <summary>
    ''' Stores the delivery choice before running the same flow as a click, so the flag must be set
    ''' before the parameterless Print runs.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Starts every ReportDataNeeded value at False, so values added to the enum later default to
    ''' not needed; only Turma is then switched on.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each rt As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(rt) = False
            Next
            d(ReportDataNeeded.Turma) = True
            Return d
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Dim a() As InovarServices.EnsinoBasico.NivelEnsino = {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
            Return a
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()

        _IDTurma = mySession.Report.FK_Turma

        ' A year above 1900 is taken to mean a date was chosen; the default Date value, year 1,
        ' leaves today's date in place.
        _umaDataDaSemana = Date.Now.Date
        If mySession.Report.DataHorario.Year > 1900 Then _umaDataDaSemana = mySession.Report.DataHorario

        'se as condições nao forem cumpridas sai e não faz nada
        If _IDTurma = 0 Then
            ' Warns and returns before any dialog opens, so nothing is generated without a class.
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        ' A new picker is built on each print, so handlers from earlier prints are not reused.
        ' VerificaAlunos uses only the enrolment list it passes back and ignores the extra flags.
        Dim f As New JListaAlunosTurmaProfissional
        f.idTurma = _IDTurma
        f.mapaP018 = False
        ' The handler is attached before PopulateForm and ShowDialog, so a selection made while
        ' the dialog is open reaches VerificaAlunos.
        AddHandler f.EscolheuAlunos, AddressOf VerificaAlunos
        f.PopulateForm()
        f.ShowDialog()

    End Sub

    Private Sub VerificaAlunos(ListaMatriculas As List(Of DALDTOs.DTOListaAlunosDirectorTurma), ModulosSituacaoX As Boolean, ImprimeAlunoPorFolha As Boolean, ImpExcel As Boolean, ModulosAnosAnteriores As Boolean)

        ' The 2021 path sets and restores the cursor itself, so this returns before the wait
        ' cursor is set here.
        If mySession.AnoLectivoProfissional.AnoLectivoInteiro >= 2021 Then
            VerificaAlunos_2021(ListaMatriculas)
            Return
        End If

        ' Set back to Default only at the end of this method.
        Me.Cursor = Cursors.WaitCursor

        Dim ServiceU As New InovarProfissionalDAL.DAL.UtilService
        Dim ServiceC As New InovarProfissionalDAL.DAL.CursoService
        Dim ServiceP As New InovarProfissionalDAL.DAL.ImpressoesService
        Dim ServiceT As New InovarProfissionalDAL.DAL.TurmaService
        Dim ServiceProf As New InovarProfissionalDAL.DAL.ProfessorService

        'vamos os sumários para frente de dois em dois dias
        Dim SumariosPorHoraInicioFim As Boolean = True

        ' The flag is fixed at True. It is passed to DaDatasSemana and also makes the heading end
        ' on the second-to-last date rather than the last.
        Dim umaSemana As List(Of Date) = ServiceU.DaDatasSemana(_umaDataDaSemana, SumariosPorHoraInicioFim)

        ' Stays empty when DaDatasSemana returns no dates, so the report gets a blank week
        ' heading.
        Dim semana As String = ""

        'dia 07 a 12 de novembro de 2018 / changed to: "07 de Outubro a 16 de Novembro de 2018"
        If umaSemana.Count <> 0 Then
            Dim dataInicio As Date = umaSemana.Item(0)
            Dim dataFim As Date = Date.MinValue
            If SumariosPorHoraInicioFim Then
                dataFim = umaSemana(umaSemana.Count - 2)
            Else
                dataFim = umaSemana(umaSemana.Count - 1)
            End If
            ' Builds the week heading in one of three forms, and any day below 10 gets a leading
            ' zero. For 7 to 12 of one month in 2018 it gives "07 a 12 de <month> de 2018". For 28
            ' Oct to 2 Nov it gives "28 de <Oct> a 02 de <Nov> de 2018". When the dates fall in
            ' different years, each side carries its own year.
            If dataInicio.Month = dataFim.Month Then
                semana = If(dataInicio.Day < 10, "0", "") & dataInicio.Day & " a " & If(dataFim.Day < 10, "0", "") & dataFim.Day & " de " & UtilService.DaNomeMes(umaSemana(0).Month, False, True) & " de " & dataInicio.Year
            ElseIf dataInicio.Year = dataFim.Year Then
                semana = If(dataInicio.Day < 10, "0", "") & dataInicio.Day & " de " & UtilService.DaNomeMes(dataInicio.Month, False, True)
                semana += " a " & If(dataFim.Day < 10, "0", "") & dataFim.Day & " de " & UtilService.DaNomeMes(dataFim.Month, False, True) & " de " & dataInicio.Year
            Else
                semana = If(dataInicio.Day < 10, "0", "") & dataInicio.Day & " de " & UtilService.DaNomeMes(dataInicio.Month, False, True) & " de " & dataInicio.Year
                semana += " a " & If(dataFim.Day < 10, "0", "") & dataFim.Day & " de " & UtilService.DaNomeMes(dataFim.Month, False, True) & " de " & dataFim.Year
            End If
        End If

        Dim NomeCurso As String = ServiceC.DaNomeCursoPelaTurma(_IDTurma)

        ' One timetable table serves every student in this path. The hour flag is taken from the
        ' school configuration here, not from the local variable.
        Dim DTHorario As DataTable = ServiceP.ImprimirMapa077(app.Escola.ID, _IDTurma, umaSemana, mySession.AnoLectivoProfissional.AnoLectivoInicio1Periodo, mySession.AnoLectivoProfissional.AnoLectivoFim3Periodo, app.Config_profissional.SumariosPorHoraInicioFim, EnsinoBasico.Vars.SingularCases.EscolaProfissionalIxtalor())

        Dim dtProfessores As New DataTable
        ' The column names must match the fields of subreport 0, which receives this table in
        ' ImprimeMapa077a.
        dtProfessores.Columns.Add("Disciplina", GetType(String))
        dtProfessores.Columns.Add("Professor", GetType(String))
        dtProfessores.AcceptChanges()

        ' Lists the class's disciplines, with the minutes-per-lesson formula taken from the
        ' configuration for the current school year.
        For Each DTODisciplinasTurma In ServiceT.DaListaDisciplinasTurma(_IDTurma, app.Config_profissional.GetValorFormulaParaMinutosTempoLectivo(mySession.AnoLectivoProfissional.AnoLectivoInteiro), False)

            Dim Professores As String = ""
            Dim ListaProfessores As New List(Of Integer)

            ' The discipline with this key gets no row at all in the teacher table.
            If DTODisciplinasTurma.Pk_Disciplina <> 323 Then
                ' Only active teachers are used, and each teacher appears once even if listed
                ' several times, joined with "; ". For active entries A, B, A the result is "A;
                ' B".
                For Each DTOProfessoresDaDisciplina In ServiceProf.DaListaProfessoresTurmaDisciplina(DTODisciplinasTurma.Pk_OfertaCurricular)
                    If DTOProfessoresDaDisciplina.Activo Then
                        If Not ListaProfessores.Contains(DTOProfessoresDaDisciplina.FK_Professor) Then
                            If Trim(Professores) = "" Then
                                Professores = DTOProfessoresDaDisciplina._NomeReduzido
                            Else
                                Professores = Professores & "; " & DTOProfessoresDaDisciplina._NomeReduzido
                            End If
                        End If
                        ListaProfessores.Add(DTOProfessoresDaDisciplina.FK_Professor)
                    End If
                Next

                ' A row is added even when no active teacher was found, leaving the Professor
                ' column empty.
                dtProfessores.Rows.Add(DTODisciplinasTurma.NomeExtenso, Professores)
            End If

        Next
        dtProfessores.AcceptChanges()


        Dim nomeDirector As String = ""
        Dim DirCurso As String = ""
        Dim AnoEscolar As String = ""


        Dim oTurma = New Turma(_IDTurma)
        ' Turma year keys 14, 15 and 16 become 10º, 11º and 12º; any other value leaves AnoEscolar
        ' empty.
        Select Case oTurma.Fk_Ano
            Case 14 : AnoEscolar = "10º"
            Case 15 : AnoEscolar = "11º"
            Case 16 : AnoEscolar = "12º"
        End Select

        ' The name stays empty when the key is absent or the professor record is not found
        ' (IsNew).
        If oTurma.Fk_ProfessorDirectorTurmaHasValue Then
            Dim oProfDT As New InovarProfissionalDAL.DALIDENT.Professor(oTurma.Fk_ProfessorDirectorTurma)
            If Not oProfDT.IsNew Then nomeDirector = oProfDT.Nome
        End If

        If oTurma.Fk_ProfessorDirectorCursoHasValue Then
            Dim oProfDC As New InovarProfissionalDAL.DALIDENT.Professor(oTurma.Fk_ProfessorDirectorCurso)
            If Not oProfDC.IsNew Then DirCurso = oProfDC.Nome
        End If

        Dim ficheiros_A_Juntar As New List(Of Stream)
        Dim pdfStream As Stream

        ' The guardian name is looked up for each enrolment in the same way; it stays empty when
        ' there is none or the record is missing.
        For Each umAlunoM In ListaMatriculas


            Dim NomeEE As String = ""

            Dim oMatricula As New Matricula(umAlunoM.IDMatricula)
            If oMatricula.EncarregadoEducacaoHasValue Then
                Dim oEE = New EncarregadoEducacao(oMatricula.EncarregadoEducacao)
                If Not oEE.IsNew Then NomeEE = oEE.Nome
            End If

            pdfStream = ImprimeMapa077a(DTHorario, dtProfessores, NomeCurso, DirCurso, nomeDirector, NomeEE, umAlunoM.NomeAluno, umAlunoM.Processo, AnoEscolar, semana)

            ' A student whose export returned Nothing adds no page.
            If Not pdfStream Is Nothing Then
                ficheiros_A_Juntar.Add(pdfStream)
            End If

        Next

        ' With no pages nothing is sent or published, so an empty selection produces no output.
        If Not ficheiros_A_Juntar.Count = 0 Then
            'vamos juntar os ficheiros todos
            If _send Then
                ' Both branches merge the streams into one PDF named Horario_Turma.
                SendFile(Utils.JuntarVariosPDFsNumSo(Me, ficheiros_A_Juntar, False), "Horario_Turma" & ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF)
            Else
                Bus.Publish(New Msg.ImprimeRelatorio(Me.SessionId, Utils.JuntarVariosPDFsNumSo(Me, ficheiros_A_Juntar, False), "Horario_Turma", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
            End If
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Uses the same week heading and class lookups as VerificaAlunos, but its timetable and
    ''' teacher tables come per enrolment.
    ''' </summary>
    Private Sub VerificaAlunos_2021(ListaMatriculas As List(Of DALDTOs.DTOListaAlunosDirectorTurma))

        Me.Cursor = Cursors.WaitCursor

        Dim ServiceU As New InovarProfissionalDAL.DAL.UtilService
        Dim ServiceC As New InovarProfissionalDAL.DAL.CursoService
        Dim ServiceP As New InovarProfissionalDAL.DAL.ImpressoesService
        Dim ServiceT As New InovarProfissionalDAL.DAL.TurmaService
        Dim ServiceProf As New InovarProfissionalDAL.DAL.ProfessorService

        'vamos os sumários para frente de dois em dois dias
        Dim SumariosPorHoraInicioFim As Boolean = True

        Dim umaSemana As List(Of Date) = ServiceU.DaDatasSemana(_umaDataDaSemana, SumariosPorHoraInicioFim)

        Dim semana As String = ""

        'dia 07 a 12 de novembro de 2018 / changed to: "07 de Outubro a 16 de Novembro de 2018"
        If umaSemana.Count <> 0 Then
            Dim dataInicio As Date = umaSemana.Item(0)
            Dim dataFim As Date = Date.MinValue
            If SumariosPorHoraInicioFim Then
                dataFim = umaSemana(umaSemana.Count - 2)
            Else
                dataFim = umaSemana(umaSemana.Count - 1)
            End If
            If dataInicio.Month = dataFim.Month Then
                semana = If(dataInicio.Day < 10, "0", "") & dataInicio.Day & " a " & If(dataFim.Day < 10, "0", "") & dataFim.Day & " de " & UtilService.DaNomeMes(umaSemana(0).Month, False, True) & " de " & dataInicio.Year
            ElseIf dataInicio.Year = dataFim.Year Then
                semana = If(dataInicio.Day < 10, "0", "") & dataInicio.Day & " de " & UtilService.DaNomeMes(dataInicio.Month, False, True)
                semana += " a " & If(dataFim.Day < 10, "0", "") & dataFim.Day & " de " & UtilService.DaNomeMes(dataFim.Month, False, True) & " de " & dataInicio.Year
            Else
                semana = If(dataInicio.Day < 10, "0", "") & dataInicio.Day & " de " & UtilService.DaNomeMes(dataInicio.Month, False, True) & " de " & dataInicio.Year
                semana += " a " & If(dataFim.Day < 10, "0", "") & dataFim.Day & " de " & UtilService.DaNomeMes(dataFim.Month, False, True) & " de " & dataFim.Year
            End If
        End If

        Dim NomeCurso As String = ServiceC.DaNomeCursoPelaTurma(_IDTurma)


        Dim nomeDirector As String = ""
        Dim DirCurso As String = ""
        Dim AnoEscolar As String = ""


        Dim oTurma = New Turma(_IDTurma)
        Select Case oTurma.Fk_Ano
            Case 14 : AnoEscolar = "10º"
            Case 15 : AnoEscolar = "11º"
            Case 16 : AnoEscolar = "12º"
        End Select

        If oTurma.Fk_ProfessorDirectorTurmaHasValue Then
            Dim oProfDT As New InovarProfissionalDAL.DALIDENT.Professor(oTurma.Fk_ProfessorDirectorTurma)
            If Not oProfDT.IsNew Then nomeDirector = oProfDT.Nome
        End If

        If oTurma.Fk_ProfessorDirectorCursoHasValue Then
            Dim oProfDC As New InovarProfissionalDAL.DALIDENT.Professor(oTurma.Fk_ProfessorDirectorCurso)
            If Not oProfDC.IsNew Then DirCurso = oProfDC.Nome
        End If

        Dim ficheiros_A_Juntar As New List(Of Stream)

        Dim oHorariosService As New HorariosService
        ' Keyed by enrolment ID, with Item1 holding the timetable and Item2 the teacher table. The
        ' date range runs from the first to the last date of the week, so it includes the last
        ' date, which the heading leaves out.
        Dim TabelasHorario As Dictionary(Of Integer, Tuple(Of DataTable, DataTable)) = oHorariosService.GetDataTableP077a_SumariosInicioFim(ListaMatriculas, _IDTurma, umaSemana(0).Date, umaSemana(umaSemana.Count - 1).Date, EnsinoBasico.Vars.SingularCases.EscolaProfissionalIxtalor())

        For Each umAlunoM In ListaMatriculas
            ' Students without an entry are skipped silently, so the merged PDF can have fewer
            ' pages than the students selected.
            If TabelasHorario.ContainsKey(umAlunoM.IDMatricula) Then 'se um aluno tiver mudado de turmas ao longo do ano pode acontecer que nao haja horario

                Dim DTHorario As DataTable = TabelasHorario(umAlunoM.IDMatricula).Item1
                Dim dtProfessores As DataTable = TabelasHorario(umAlunoM.IDMatricula).Item2

                Dim pdfStream As Stream
                Dim NomeEE As String = ""

                Dim oMatricula As New Matricula(umAlunoM.IDMatricula)
                If oMatricula.EncarregadoEducacaoHasValue Then
                    Dim oEE = New EncarregadoEducacao(oMatricula.EncarregadoEducacao)
                    If Not oEE.IsNew Then NomeEE = oEE.Nome
                End If

                pdfStream = ImprimeMapa077a(DTHorario, dtProfessores, NomeCurso, DirCurso, nomeDirector, NomeEE, umAlunoM.NomeAluno, umAlunoM.Processo, AnoEscolar, semana)

                If Not pdfStream Is Nothing Then
                    ficheiros_A_Juntar.Add(pdfStream)
                End If

            End If
        Next

        If Not ficheiros_A_Juntar.Count = 0 Then
            'vamos juntar os ficheiros todos
            If _send Then
                SendFile(Utils.JuntarVariosPDFsNumSo(Me, ficheiros_A_Juntar, False), "Horario_Turma" & ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF)
            Else
                Bus.Publish(New Msg.ImprimeRelatorio(Me.SessionId, Utils.JuntarVariosPDFsNumSo(Me, ficheiros_A_Juntar, False), "Horario_Turma", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
            End If
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Fills one Crystal report for one student and exports it as a PDF stream. It reads _IDTurma
    ''' for the class name and course years, so Print must have set it.
    ''' </summary>
    Private Function ImprimeMapa077a(ByVal DTHorario As DataTable,
                                     ByVal DTProfessores As DataTable,
                                     ByVal NomeCurso As String,
                                     ByVal DirC As String,
                                     ByVal DirT As String,
                                     ByVal NomeEE As String,
                                     ByVal NomeAluno As String,
                                     ByVal NumeroProcesso As Integer,
                                     ByVal AnoEscolar As String,
                                     ByVal DataHorario As String) As Stream

        Dim oStream As Stream = Nothing

        Dim ServiceT As New InovarProfissionalDAL.DAL.TurmaService

        Dim rptDoc As ReportDocument = New P077a_Horario_Turma
        ' If any timetable row has a non-empty Saturday discipline, the Saturday layout is used
        ' instead; the first document is disposed before it is replaced.
        If DTHorario.Select("Disciplina_Sabado <> ''").Length > 0 Then
            rptDoc.Dispose()
            rptDoc = New P077a_Horario_Turma_Sab
        End If

        ' Disposes the report once the export is done; the returned stream is used after that.
        Using rptDoc
            ' Subreport indices are fixed: 0 takes the teacher table and names, 1 the logos,
            ' school, course and years, and 2 the model and licence footer. Both templates must
            ' keep the same indices and formula names.
            rptDoc.Database.Tables(0).SetDataSource(DTHorario)

            rptDoc.Subreports(1).Database.Tables(0).SetDataSource(app.Escola_Profissional.LogotiposRelatoriosDataTable)
            rptDoc.Subreports(2).Database.Tables(0).SetDataSource(app.Escola_Profissional.LogotiposRelatoriosDataTable) 'n utilizada mas relatorio perdeu vistabilidade

            rptDoc.Subreports(0).Database.Tables(0).SetDataSource(DTProfessores)

            ' Each formula is set as a Crystal string literal, so every value is wrapped in
            ' single quotes. Names, the course and the company go through FazTexto first, while
            ' class and school-body values are inserted as they are.
            rptDoc.Subreports(1).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(app.Escola_Profissional.NomeImpressao) & "'"
            rptDoc.Subreports(1).DataDefinition.FormulaFields.Item("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"

            rptDoc.Subreports(1).DataDefinition.FormulaFields.Item("AnoInicioFim").Text = "'" & ServiceT.DaAnoInicioFimCurso(_IDTurma) & "'"
            rptDoc.DataDefinition.FormulaFields.Item("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(ServiceT.DaNomeDaTurma(_IDTurma, app.Config_profissional.AnoCurricular123)) & "'"

            rptDoc.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" & mySession.AnoLectivoProfissional.AnoLectivoTexto & "'"
            rptDoc.DataDefinition.FormulaFields.Item("Nome_EE").Text = "'" & UtilsProfissional.FazTexto(NomeEE) & "'"
            rptDoc.DataDefinition.FormulaFields.Item("NomeAluno").Text = "'" & UtilsProfissional.FazTexto(NomeAluno) & "'"
            ' The process number is written into the formula as text.
            rptDoc.DataDefinition.FormulaFields.Item("NumAluno").Text = "'" & NumeroProcesso & "'"
            rptDoc.DataDefinition.FormulaFields.Item("AnoEscolar").Text = "'" & AnoEscolar & "'"
            ' Uses the calendar year from the clock, not the school year.
            rptDoc.DataDefinition.FormulaFields.Item("AnoCivilCorrente").Text = "'" & Now.Year & "'"
            rptDoc.DataDefinition.FormulaFields.Item("DiaXaDiaY_Mes_Ano").Text = "'" & DataHorario & "'"
            rptDoc.Subreports(0).DataDefinition.FormulaFields.Item("DirectorCurso").Text = "'" & UtilsProfissional.FazTexto(DirC) & "'"
            rptDoc.Subreports(0).DataDefinition.FormulaFields.Item("DirectorTurma").Text = "'" & UtilsProfissional.FazTexto(DirT) & "'"
            rptDoc.Subreports(0).DataDefinition.FormulaFields.Item("Cargo").Text = "'" & app.Escola.TipoOrgaoGestao & "'"
            rptDoc.Subreports(0).DataDefinition.FormulaFields.Item("Nome_Cargo").Text = "'" & app.Escola.NomeOrgaoGestao & "'"
            rptDoc.Subreports(2).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P077a'"

            rptDoc.Subreports(2).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(app.Config_profissional.LicenciadoNosRelatorios) & "'"
            rptDoc.Subreports(2).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & UtilsProfissional.FazTexto(app.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' This value is not wrapped in quotes, so Crystal reads the configured value as an
            ' expression; an empty string is used when its string form is Nothing.
            rptDoc.Subreports(2).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = If(CStr(app.Config_profissional.MostraLicencaNosRelatorios), "")

            ' The stream is created here and returned to the caller, which collects it for
            ' merging.
            oStream = rptDoc.ExportToStream(ExportFormatType.PortableDocFormat)
        End Using

        Return oStream

    End Function

End Class
