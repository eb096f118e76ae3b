' Builds the evaluation sheet for recovery-period modules for one class, with one page per module,
' as PDF or Word. Print checks that the session holds recovery-period disciplines, then opens a
' module chooser whose callback is ImprimeMapa074. ImprimeMapa074 loads the modules of those
' disciplines and, unless all are wanted, keeps only the selected one. For each module it fills a
' shared DataTable with the class's recovery results and passes it to Imprime, which gathers names
' and adds one Telerik page. After the loop, all pages are published together and the result is
' kept in _pdf. _ImpWord must be set before Imprime runs, because both Imprime and the final
' publish read it.
Imports InovarMais.Core.Shared
Imports System.IO
Imports Gizmox.WebGUI.Forms

Imports InovarServices.EnsinoBasico
Imports InovarMais.Core
Imports Gizmox.WebGUI.Common.Resources
Imports ServiceStack.Text
Imports InovarServices.EnsinoBasico.DTO
Imports InovarServices.EnsinoBasico.DAO
Imports System.ComponentModel

Public Class P074
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton


    ''' <summary>
    ''' The button text comes from EscolaService, using the menu name and "P074". A click runs the
    ''' parameterless Print.
    ''' </summary>
    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P074"
        Me.ButtonToolTip = "Pauta de avaliação por módulo - Época de recuperação (por turma)"

        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)

        Me.SetActionToPrintClick(AddressOf Me.Print)
    End Sub

    ''' <summary>
    ''' Passed to PublishWithFileName at the end of ImprimeMapa074 to choose the delivery mode.
    ''' Unlike the other reports, it is not reset after use.
    ''' </summary>
    Private _send As Boolean = True
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Dim _pdf() As Byte
    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Each call returns a new dictionary in which every ReportDataNeeded value maps to False.
    ''' </summary>
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim a As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each n As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                a(n) = False
            Next

            Return a

        End Get
    End Property

    ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino._9_10_11_12}
        End Get
    End Property

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()
        Dim session = SessionHelper.GetFromSession()
        Dim application = ApplicationHelper.GetFromApplication()
        ' An empty discipline list stops before the dialog opens, so ImprimeMapa074 always has at
        ' least one discipline ID.
        If session.ReportProfissional.Reporting_FK_Disciplina_EpocaRecuperacao.Count = 0 Then
            MyMsg.W("Não indicou a disciplina.", "Impressões")
            Exit Sub
        End If

        ' The Excel option is hidden, while the class, professor and Word options are shown. The
        ' dialog passes the user's choices to ImprimeMapa074.
        Dim EscolherModulos = New JEscolherModulos_PorTurma() With {
            .mostraTurmas = True,
            .mostraOpcaoProfessor = True,
            .mostraOpcaoWord = True,
            .mostraOpcaoExcel = False,
            .PodeImprimir = AddressOf ImprimeMapa074
        }
        EscolherModulos.PopulateForm(False)
        EscolherModulos.ShowDialog()
    End Sub

    ''' <summary>
    ''' Provides the module history grades that are shown for students who failed.
    ''' </summary>
    Private sAval As New InovarServices.Profissional.UtilsAvaliacoesService
    ''' <summary>
    ''' Set at the start of each run. It makes every page and the final publish use Word when True
    ''' and PDF otherwise.
    ''' </summary>
    Private _ImpWord As Boolean = False

    Private Sub ImprimeMapa074(IDTurma As Integer, Todos As Boolean, SoPositivas As Boolean, TodosResultados As Boolean, MostraLivroFolha As Boolean, ProfessorDaProva As Boolean, ImpWord As Boolean, ImpExcel As Boolean, ImprimeData As Boolean)
        Me.Cursor = Cursors.WaitCursor

        Dim service As New InovarProfissionalDAL.DAL.ProvasRecuperacaoService
        Dim session = SessionHelper.GetFromSession()
        Dim application = ApplicationHelper.GetFromApplication()
        Dim AllStreams As New List(Of System.IO.Stream)

        Dim servicoHabilitacao As New InovarProfissionalDAL.DAL.HabilitacaoService

        ' "-1" means the exam professor was not looked up. Imprime then lists the active
        ' professors of the class and discipline instead.
        Dim nomeProfProva As String = "-1"

        _ImpWord = ImpWord

        ' One table is reused for every module. It is cleared at the top of each pass, and its six
        ' columns match the values added per student.
        Dim dt As New DataTable
        dt.Columns.Add("NumProcesso", GetType(Integer))
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("ClassificacaoFinal", GetType(String))
        dt.Columns.Add("Aprovado", GetType(String))
        dt.Columns.Add("Livro", GetType(String))
        dt.Columns.Add("Folha", GetType(String))
        dt.AcceptChanges()


        Dim IDDisciplina As List(Of Integer) = session.ReportProfissional.Reporting_FK_Disciplina_EpocaRecuperacao
        Dim EpocaRecuperacao = service.DaEpocaRecuperacaoActiva(application.Escola.ID, session.AnoLectivoProfissional.AnoLectivoInteiro)

        Dim NomeDisc = ""
        Dim DataProva = ""


        Dim myModulos As DataSet = New InovarServices.GLOBAL_.Profissional.ProfissionalProvasRecuperacaoService().DaListaModulosProvaRecuperacao(
            session.AnoLectivoProfissional.AnoLectivoInteiro,
            IDDisciplina,
            application.Escola.ID)


        If Not Todos Then
            ' A module ID of 0 means none was chosen. The cursor is reset here because the method
            ' set the wait cursor on entry.
            If session.ReportProfissional.Reporting_FK_Modulo_EpocaRecuperacao = 0 Then
                MyMsg.W("Não seleccionou o módulo.", "Impressões")
                Me.Cursor = Cursors.Default
                Exit Sub
            Else
                ' Delete only marks the rows, so the For Each is not disturbed. AcceptChanges then
                ' removes them, leaving only the chosen module.
                For Each row As DataRow In myModulos.Tables(0).Rows
                    If Not CInt(row("IDModulo")) = session.ReportProfissional.Reporting_FK_Modulo_EpocaRecuperacao Then
                        row.Delete()
                    End If
                Next
                myModulos.AcceptChanges()
            End If
        End If

        For Each row As DataRow In myModulos.Tables(0).Rows
            dt.Clear()
            nomeProfProva = "-1"
            NomeDisc = ""
            'Aqui recolhemos a Disciplina e Data Prova (Feita lá na secretaria...
            Dim IDDisc As Integer = row("FK_Disciplina")
            ' The discipline name is read for each module, so every page shows its own
            ' discipline.
            If Trim(NomeDisc) = "" Then
                NomeDisc = New InovarProfissionalDAL.DAL.Disciplina(IDDisc).NomeExtenso
            End If

            ' The students of the recovery exam for this year, discipline, module and school. The
            ' list can include other classes, which are filtered out below.
            Dim myTable = service.DaListaAlunosProvaRecuperacao(session.AnoLectivoProfissional.AnoLectivoInteiro, IDDisc, CInt(row("IDModulo")), application.Escola.ID)


            Dim DTOLinhas As New List(Of Integer)
            Dim dicNotasMod As New Dictionary(Of Integer, List(Of InovarServices.GLOBAL_.DALDTOsProfissional.DTOLinhaMatricModHistorico))

            ' History is fetched only when there are rows. The line IDs are made distinct first,
            ' and the result is keyed by FK_LinhaMatriculaModulo.
            If myTable.Count > 0 Then
                DTOLinhas = myTable.Select(Function(x) x.FK_LinhaMatriculaModulo).Distinct().ToList()
                dicNotasMod = sAval.GetLinhaMatriculaModuloHistorico(DTOLinhas, False, True)
            End If

            For Each DTO In myTable
                If TodosResultados OrElse DTO.FK_EpocaRecuperacao = EpocaRecuperacao.PK_EpocaRecuperacao Then
                    'confirmar qual foi o professor que fez a prova - começa por ir ver ao BD da Prova, no Secretario!!! e não temos na pauta....
                    If ProfessorDaProva AndAlso nomeProfProva = "-1" Then
                        ' Because nomeProfProva is reset for each module, this lookup runs at most
                        ' once per module. It can be triggered by a row from any class.
                        nomeProfProva = service.GetNomeProfessorDaProva(EpocaRecuperacao.PK_EpocaRecuperacao, IDDisc, CInt(row("IDModulo")))
                    End If

                    If DTO.FK_Turma = IDTurma Then
                        Dim Net As Boolean = True
                        ' With SoPositivas, a grade of 9 is skipped, while a grade of 10 is kept.
                        If SoPositivas And DTO.Nota < 10 Then
                            Net = False
                        End If

                        If Net Then
                            Dim sitFinal = ""
                            Dim NotaExtenso = GetNotaExtenso(DTO.Nota)

                            Dim StrLivro As String = ""
                            Dim StrFolha As String = ""

                            If MostraLivroFolha Then
                                ' The first item of the result is the book and the second is the
                                ' sheet.
                                Dim res As List(Of String) = servicoHabilitacao.GetLivroFolhaTermos(DTO.FK_Aluno)
                                StrLivro = res(0)
                                StrFolha = res(1)
                            End If

                            ' For example, 12 becomes "12 (", then the words from
                            ' GetNotaExtenso(12), then ")".
                            Dim strNota As String = DTO.Nota & " (" & NotaExtenso & ")"

                            ' A missed exam overrides the grade. The grade shows "--" and the
                            ' status shows "Faltou".
                            If DTO.Faltou_Prova Then
                                sitFinal = "Faltou"
                                strNota = "--"
                            Else
                                ' Grades above 9 pass. For example, 10 gives Aprovado and 9 gives
                                ' Reprovado.
                                If DTO.Nota > 9 Then
                                    sitFinal = "Aprovado"
                                Else
                                    sitFinal = "Reprovado"

                                    ' iremos ver se existe uma entrada na tabela DTOLinhasMatricModHistorico (ja tem a preferencia de notas!!!)
                                    If dicNotasMod.ContainsKey(DTO.FK_LinhaMatriculaModulo) Then
                                        ' For a failed student with history, the first history
                                        ' entry's grade replaces the recovery grade, but the
                                        ' status stays Reprovado.
                                        Dim notaModHist = dicNotasMod(DTO.FK_LinhaMatriculaModulo)(0)._Nota
                                        strNota = notaModHist & " (" & GetNotaExtenso(notaModHist) & ")"
                                    End If
                                End If
                            End If

                            ' Keeps the date of the last dated row, converted to a string. This
                            ' date is passed to Imprime with the page.
                            If DTO.Data.HasValue Then
                                DataProva = DTO.Data.Value
                            End If

                            dt.Rows.Add(
                                DTO.Processo,
                                DTO.Nome,
                                strNota,
                                sitFinal,
                                StrLivro,
                                StrFolha)
                            dt.AcceptChanges()
                        End If
                    End If
                End If
            Next

            ' A module with no matching rows adds no page.
            If Not dt.Rows.Count = 0 Then
                Dim Modulo = New InovarProfissionalDAL.DAL.ModuloCurricular(CInt(row("IDModulo")))
                Dim StrModulo = Modulo.Codigo & " - " & Modulo.Designacao
                ' When ConfigOrdemNAturalModulos is off, the module code is dropped and only the
                ' designation is shown.
                If Not application.Config_profissional.ConfigOrdemNAturalModulos Then
                    StrModulo = Modulo.Designacao
                End If

                Imprime(dt, IDTurma, StrModulo, IDDisc, NomeDisc, DataProva, True, MostraLivroFolha, nomeProfProva)
            End If
        Next

        ' Publishes every page added by Imprime as one file, in Word or PDF, and keeps the
        ' returned bytes in _pdf.
        _pdf = PublishWithFileName(_send, If(_ImpWord, DownloadContentType.Word, DownloadContentType.Pdf), "", "Pauta_Recuperacao_Turma", False)

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The grade is converted to text using the current culture and then split on a comma. For
    ''' example, 12,5 gives "12" and "5", each spelled out by PorExtenso2 and joined with " vírgula
    ''' ". A whole number gives one part. Any other number of parts returns an empty string.
    ''' </summary>
    Private Function GetNotaExtenso(Nota As Double) As String
        Dim StrNota As String = Nota
        Dim Notas = Split(StrNota, ",")

        Dim retValue As String

        Dim servicoUtil As New InovarProfissionalDAL.DAL.UtilService
        If Notas.Length = 1 Then
            retValue = servicoUtil.PorExtenso2(Notas(0))
        ElseIf Notas.Length = 2 Then
            retValue = servicoUtil.PorExtenso2(Notas(0)) & " vírgula " & servicoUtil.PorExtenso2(Notas(1))
        Else
            retValue = ""
        End If

        Return retValue
    End Function

    ''' <summary>
    ''' Gathers the teacher and director names and the course data for one module page. It then
    ''' builds a Telerik report from DT and adds it as a page, leaving publishing to the caller.
    ''' </summary>
    Private Sub Imprime(DT As DataTable, IDTurma As Integer, Modulo As String, IDDisciplina As Integer, NomeDisciplina As String, DataProva As String, GravarFicheiro As Boolean, MostrarLivroFolha As Boolean, NomeProfessorDaProva As String)
        Me.Cursor = Cursors.WaitCursor

        Dim ServicoTurma = New InovarProfissionalDAL.DAL.TurmaWebService
        Dim servicoCalendario = New InovarProfissionalDAL.DAL.TurmaService
        Dim servicoCursos = New InovarProfissionalDAL.DAL.CursoService
        Dim servicoProfessor = New InovarProfissionalDAL.DAL.ProfessorService

        Dim session = SessionHelper.GetFromSession()
        Dim application = ApplicationHelper.GetFromApplication()

        ' The class-year ID is used for the curricular offering and the directors. The plain class
        ' ID is used for the course name, the years and the class name.
        Dim IDTurmaAno = ServicoTurma.GetIDTurmaDoAnoLetivoPelaTurmaEAno(IDTurma, session.AnoLectivoProfissional.AnoLectivoInteiro)
        Dim IDOfertaCurricular As Integer = servicoCursos.DaIDOfertaCurricularPelaTurmaDisciplina(IDTurmaAno, IDDisciplina)
        Dim Professor As String = ""
        Dim Director As String = ""
        Dim DiretorCurso As String = ""

        Dim LstIDProf As New List(Of Integer) 'Esta lista de ID Profs para ir verificando se já encontrou o mesmo Prof

        ' When a name for the exam professor was found, it is used instead of the list of class
        ' professors.
        If NomeProfessorDaProva <> "-1" Then
            Professor = NomeProfessorDaProva
        Else
            For Each incdt In servicoProfessor.DaListaProfessoresTurmaDisciplina(IDOfertaCurricular)
                ' Only active IDs are recorded, so each active professor is shown once.
                If Not LstIDProf.Contains(incdt.FK_Professor) And incdt.Activo Then
                    Dim NovoProfessor = New InovarProfissionalDAL.DALIDENT.Professor(incdt.FK_Professor)
                    If Trim(Professor) = "" Then
                        Professor = NovoProfessor.Nome
                    Else
                        Professor += vbCrLf & NovoProfessor.Nome
                    End If
                End If
                ' Only active IDs are recorded, matching the check above. Several names are joined
                ' with line breaks.
                If incdt.Activo Then LstIDProf.Add(incdt.FK_Professor)
            Next
        End If


        Director = ServicoTurma.DaNomeDirectorTurmaTurma(IDTurmaAno, False)
        DiretorCurso = ServicoTurma.DaNomeDirectorCursoTurma(IDTurmaAno, False)

        Dim Report As New Relatorios.Profissional.P074.Construtor() With {
            .AnoInicioFim = servicoCalendario.DaAnoInicioFimCurso(IDTurma),
            .AnoLetivo = session.AnoLectivoProfissional.AnoLectivoTexto,
            .CargoDireccao = application.Escola.TipoOrgaoGestao,
            .DiretorCurso = DiretorCurso,
            .DiretorTurma = Director,
            .NomeCurso = servicoCursos.DaNomeCursoPelaTurma(IDTurma),
            .NomeDisciplina = NomeDisciplina,
            .NomeMod = "Mod. P074",
            .NomeModulo = Modulo,
            .NomeTurma = servicoCalendario.DaNomeDaTurma(IDTurma, application.Config_profissional.AnoCurricular123),
            .Professor = Professor
        }

        ' MostrarLivroFolha is passed to the report. The page uses the same Word or PDF type that
        ' the final publish uses.
        Dim BRtp = New Relatorios.Profissional.P074(Report, MostrarLivroFolha)
        BRtp.AddSource(DT)
        AddPage(BRtp, If(_ImpWord, DownloadContentType.Word, DownloadContentType.Pdf), False)

        Me.Cursor = Cursors.Default
    End Sub
End Class
