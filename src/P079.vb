' Builds the recovery-season roll-call sheet as a report button, producing either one merged PDF
' or a zip of Word documents. The parameterless Print opens a selection dialog, and the dialog's
' PodeImprimir callback, VerificaImpressaoP079, copies session and application state into fields.
' It then starts GeraImpressaoP079 on an ASyncTask, with FinalizaImpressaoP079 as the completion
' step. Generation picks one of four selection modes and walks the matching disciplines and
' modules. For each module, GeraMapa079 renders a Crystal report into a stream, and non-null
' streams are collected in _ListaPDF. The finalizer reads _ListaPDF and _ErroAssincrono, packages
' the result into _pdf, and then either downloads it or publishes it, depending on _send.
Imports System.ComponentModel
Imports EnsinoBasico.Reporting.Configuration
Imports i9.Services.Reports
Imports InovarMais.Core
Imports InovarMais.Core.Web
Imports InovarMais.Reporting
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarProfissionalDAL.DALIDENT
Imports InovarServices
Imports ReportsNov.Helpers
Imports System.IO
Imports InovarMais.Core.Shared
Imports i9.endpoint.api
Imports InovarMais.Reporting.Constants
Imports CrystalDecisions.CrystalReports.Engine
Imports Gizmox.WebGUI.Forms

Public Class P079
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

#Region "Propriedades Impressão"


    ''' <summary>
    ''' Stores the delivery choice before starting the dialog flow. When send is False, the finished
    ''' file is published on the bus instead of being downloaded. FinalizaImpressaoP079 sets _send
    ''' back to True, so later button clicks download by default.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            ' The extended name is the tooltip text set in the constructor.
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' The short name is ButtonText, which the constructor derives from the menu name.
            Return ButtonText
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is mapped to False, so the button declares that it
            ' needs none of that data. It collects its own inputs in VerificaImpressaoP079
            ' instead.
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(item) = False
            Next
            Return dic
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' The report is offered only for the professional teaching level.
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

#End Region


#Region " Constructor "

    ''' <summary>
    ''' Cria uma nova instância do botão
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String)
        ' This must be assigned before the next-but-one line, which passes NomeOriginalBotao twice
        ' when building the button text.
        NomeOriginalBotao = "P079"
        ButtonToolTip = "Pauta de chamada"
        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ' A click is routed to the private parameterless Print, which opens the selection dialog
        ' rather than generating anything directly.
        SetActionToPrintClick(AddressOf Print)
    End Sub

#End Region

#Region "Impressoes"

    ''' <summary>
    ''' True means download the result. The finalizer restores this value after every run, including
    ''' runs that fail.
    ''' </summary>
    Dim _send As Boolean = True


    ''' <summary>
    ''' Holds the most recent packaged output, exposed through the PDF property. It stays Nothing
    ''' until a run produces output, and a later failed or empty run does not clear it.
    ''' </summary>
    Dim _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property




#End Region


#Region "Mapa 079"

    ''' <summary>
    ''' These services are created once per button and shared by the generation routine and both
    ''' list helpers.
    ''' </summary>
    Private ServicoEpRecup As New InovarProfissionalDAL.DAL.ProvasRecuperacaoService
    Private ServicoProfWeb As New InovarProfissionalDAL.DAL.ProfessorWebServise

    ''' <summary>
    ''' These fields are filled by VerificaImpressaoP079 on the calling thread before the task
    ''' starts. GeraImpressaoP079 and the helpers read them from the task, so they must be set
    ''' first.
    ''' </summary>
    Private _AnoLectivoProfissional As SessionHelperAnoLectivoProfissional
    Private _EscolaProfissional As ApplicationHelperEscolaProfissional
    Private _ConfigProfissional As ApplicationHelperConfigs_profissional

    Private _EscolaID As Integer
    Private _EProfessor As Boolean
    Private _IDProfessor As Integer

    ''' <summary>
    ''' Only the first key of this list is used for the discipline name and the calendar lookup. The
    ''' whole list is passed to the student query. _ReportingModulo is the single module used by the
    ''' selected-module mode.
    ''' </summary>
    Private _ReportingDisciplinas As List(Of Integer)
    Private _ReportingModulo As Integer

    ''' <summary>
    ''' Generation begins only when the dialog invokes the PodeImprimir delegate with the user's
    ''' choices, not in this method.
    ''' </summary>
    Private Sub Print()

        Dim frm As New JEscolherDadosP079
        frm.PopulateForm()
        frm.PodeImprimir = AddressOf VerificaImpressaoP079
        frm.ShowDialog()

    End Sub

    Private Sub VerificaImpressaoP079(DiscModuloSeleccionado As Boolean, TodosModulosDisc As Boolean, TodosModulosTodasDisc As Boolean, DataImpressao As String, IDTurma As Integer, ImpWord As Boolean)
        ' The wait cursor set here is restored to the default only in FinalizaImpressaoP079.
        Me.Cursor = Cursors.WaitCursor

        ' 1. Preparação dos objetos que vamos usar
        Dim sess As SessionHelper = SessionHelper.GetFromSession()
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()
        ' Snapshots the season year, school, configuration, professor identity and current
        ' selection into the fields that the background work reads.
        _AnoLectivoProfissional = sess.AnoLectivoProfissional
        _EscolaProfissional = app.Escola_Profissional
        _ConfigProfissional = app.Config_profissional
        _EscolaID = app.Escola.ID
        _EProfessor = sess.User.E_Professor()
        _IDProfessor = sess.User.IDProfessor
        _ReportingDisciplinas = sess.ReportProfissional.Reporting_FK_Disciplina_EpocaRecuperacao
        _ReportingModulo = sess.ReportProfissional.Reporting_FK_Modulo_EpocaRecuperacao

        ' Colocar aqui a Task que corre em paralelo e faz o calculo 
        Dim task As ASyncTask
        ' The ASyncTask is built with the argument values shown.
        task = New ASyncTask(300, "", Nothing)
        ' The first lambda does the work and the second one finishes it. ImpWord goes to both, so
        ' the finalizer packages the same format the streams were exported in.
        task.Run(Sub() GeraImpressaoP079(DiscModuloSeleccionado, TodosModulosDisc, TodosModulosTodasDisc, DataImpressao, IDTurma, ImpWord), Sub() FinalizaImpressaoP079(ImpWord))

        ' A razão de ter um timer e uma task é para que o cursor execute enquanto o processamento está a ser realizado
        ' Assim damos feedback ao utilizador que é algo que está a ser realizado
        ' A task deve conter a funcionalidade a ser executada numa thread diferente da da GUI

    End Sub

    ''' <summary>
    ''' Holds the exported streams in the order they were generated, which is the order handed to
    ''' the merge or zip step. When ImpWord is set, these are Word documents rather than PDFs.
    ''' </summary>
    Private _ListaPDF As List(Of Stream)
    ''' <summary>
    ''' Carries the exception text from the task to the finalizer. An empty string means the run
    ''' succeeded.
    ''' </summary>
    Private _ErroAssincrono As String = ""

    ''' <summary>
    ''' Select Case True runs the first branch whose flag is true, in this order: selected module,
    ''' all modules of one discipline, all modules of all disciplines, and otherwise exams on
    ''' DataImpressao. If several flags are set, the earliest one wins. Any exception is stored
    ''' rather than rethrown. Streams added before the failure stay in the list, but the finalizer
    ''' then shows only the error.
    ''' </summary>
    Private Sub GeraImpressaoP079(DiscModuloSeleccionado As Boolean, TodosModulosDisc As Boolean, TodosModulosTodasDisc As Boolean, DataImpressao As String, IDTurma As Integer, ImpWord As Boolean)
        ' Cleared first so that an error from a previous run does not block this run's output.
        _ErroAssincrono = ""

        ' A fresh list for each run, so sheets from an earlier print are never repeated.
        _ListaPDF = New List(Of Stream)

        Try
            Dim Reporting_FK_Disciplina_EpocaRecuperacao As List(Of Integer) = (New List(Of Integer)())
            ' Typed as Integer by inference from the literal 0.
            Dim Reporting_FK_Modulo_EpocaRecuperacao = 0

            Dim epoca As DTOEpocasRecuperacao

            Dim NomeDisciplina As String = ""
            Dim NomeModulo As String = ""
            Dim DataProva As String = ""
            Dim HoraProva As String = ""
            Dim Sala As String = ""

            Dim MModulo As ModuloCurricular = Nothing
            Dim CALP As CalendarioEpocaRecuperacao = Nothing
            Dim KeyCalendarioProvaRecuperacao As Integer = 0

            ' Every branch below reads PK_EpocaRecuperacao and Nome_Epoca from this active season
            ' for the school and school year.
            epoca = ServicoEpRecup.DaEpocaRecuperacaoActiva(_EscolaID, _AnoLectivoProfissional.AnoLectivoInteiro)


            ' Adiciona as partes em comum à lista
            With _ListaPDF
                ' Reused for every sheet. GeraMapa079 returns Nothing when no student matches, so
                ' each branch adds only non-null streams.
                Dim MapaStream As System.IO.Stream = Nothing
                Dim DocenteResponsavel As String

                Select Case True
                    Case DiscModuloSeleccionado
                        ' Vamos imprimir só o módulo seleccionado para a discipllina seleccionada
                        ' sess.ReportProfissional.Reporting_FK_Disciplina_EpocaRecuperacao - é a lista de keys de disciplinas possíveis para a disciplina de exame
                        ' sess.ReportProfissional.Reporting_FK_Modulo_EpocaRecuperacao - Modulo seleccionado   
                        Reporting_FK_Disciplina_EpocaRecuperacao = _ReportingDisciplinas
                        Reporting_FK_Modulo_EpocaRecuperacao = _ReportingModulo
                        ' Indexing element 0 throws when the discipline list is empty. The Catch
                        ' then turns that into the error message.
                        NomeDisciplina = (New Disciplina(CInt(Reporting_FK_Disciplina_EpocaRecuperacao(0)))).NomeExtenso
                        MModulo = New ModuloCurricular(CInt(Reporting_FK_Modulo_EpocaRecuperacao))
                        ' A module with code C and designation D is titled "C - D". When
                        ' ConfigOrdemNAturalModulos is False, the next lines shorten the title to
                        ' "D".
                        NomeModulo = String.Concat(MModulo.Codigo, " - ", MModulo.Designacao)
                        If _ConfigProfissional.ConfigOrdemNAturalModulos = False Then
                            NomeModulo = MModulo.Designacao
                        End If
                        Dim DocenteResponsavel1 As String = ""
                        ' A key of 0 is treated as having no calendar entry. The date, time, room
                        ' and teacher then stay at their empty initial values.
                        KeyCalendarioProvaRecuperacao = ServicoEpRecup.DAIDCalendarioProvaRecuperacao(epoca.PK_EpocaRecuperacao, Reporting_FK_Disciplina_EpocaRecuperacao(0), Reporting_FK_Modulo_EpocaRecuperacao)
                        If KeyCalendarioProvaRecuperacao <> 0 Then
                            CALP = New CalendarioEpocaRecuperacao(KeyCalendarioProvaRecuperacao)
                            If CALP.DataProvaHasValue Then
                                ' ToShortDateString follows the current culture. The date mode
                                ' compares this text with DataImpressao, so both must be written
                                ' in the same format.
                                DataProva = CALP.DataProva.ToShortDateString
                            End If
                            HoraProva = CALP.HoraProva
                            Sala = CALP.SalaProva

                            If (CALP.Fk_ProfessorHasValue()) Then
                                DocenteResponsavel1 = New Professor(CALP.Fk_Professor).Nome
                            End If


                        End If
                        MapaStream = GeraMapa079(epoca.PK_EpocaRecuperacao,
                                                 epoca.Nome_Epoca,
                                                 Reporting_FK_Disciplina_EpocaRecuperacao,
                                                NomeDisciplina,
                                                Reporting_FK_Modulo_EpocaRecuperacao,
                                                NomeModulo,
                                                DataProva,
                                                 HoraProva,
                                                 Sala,
                                                 DocenteResponsavel1,
                                                 IDTurma, ImpWord)
                        If (MapaStream IsNot Nothing) Then
                            .Add(MapaStream)
                        End If


                    ' Produces one sheet per calendar module of the selected discipline. For a
                    ' professor, these are limited to the modules assigned to them by
                    ' DaListaModulosDisciplina.
                    Case TodosModulosDisc
                        ' Vamos imprimir os módulos todos da disciplina seleccionada
                        Reporting_FK_Disciplina_EpocaRecuperacao = _ReportingDisciplinas
                        ' The name again comes from the first discipline key, as in the
                        ' selected-module branch.
                        NomeDisciplina = (New Disciplina(CInt(Reporting_FK_Disciplina_EpocaRecuperacao(0)))).NomeExtenso
                        ' Agora todos os módulos associados à disciplinas
                        For Each modulo As InovarServices.GLOBAL_.DALDTOsProfissional.DTOCalendarioEpocaRecuperacao In DaListaModulosDisciplina(epoca.PK_EpocaRecuperacao, Reporting_FK_Disciplina_EpocaRecuperacao)
                            Reporting_FK_Modulo_EpocaRecuperacao = modulo.FK_Modulo
                            MModulo = New ModuloCurricular(CInt(Reporting_FK_Modulo_EpocaRecuperacao))
                            NomeModulo = String.Concat(MModulo.Codigo, " - ", MModulo.Designacao)
                            If _ConfigProfissional.ConfigOrdemNAturalModulos = False Then
                                NomeModulo = MModulo.Designacao
                            End If
                            ' Uses the calendar row's own FK_Disciplina rather than the first key
                            ' of the list, so each module is looked up under the discipline key it
                            ' was scheduled with.
                            KeyCalendarioProvaRecuperacao = ServicoEpRecup.DAIDCalendarioProvaRecuperacao(epoca.PK_EpocaRecuperacao, modulo.FK_Disciplina, Reporting_FK_Modulo_EpocaRecuperacao)
                            ' Resetting these for every module keeps a previous module's teacher,
                            ' date, time or room from leaking onto a module that has no calendar
                            ' entry.
                            DocenteResponsavel = ""
                            DataProva = ""
                            HoraProva = ""
                            Sala = ""
                            If KeyCalendarioProvaRecuperacao <> 0 Then
                                CALP = New CalendarioEpocaRecuperacao(KeyCalendarioProvaRecuperacao)
                                If CALP.DataProvaHasValue Then
                                    DataProva = CALP.DataProva.ToShortDateString
                                End If
                                HoraProva = CALP.HoraProva
                                Sala = CALP.SalaProva
                                If (CALP.Fk_ProfessorHasValue()) Then
                                    DocenteResponsavel = New Professor(CALP.Fk_Professor).Nome
                                End If

                            End If

                            ' The whole discipline key list goes to the student query, while the
                            ' module key narrows it to this module.
                            MapaStream = GeraMapa079(epoca.PK_EpocaRecuperacao,
                                                     epoca.Nome_Epoca,
                                                     Reporting_FK_Disciplina_EpocaRecuperacao,
                                                    NomeDisciplina,
                                                    Reporting_FK_Modulo_EpocaRecuperacao,
                                                    NomeModulo,
                                                    DataProva,
                                                     HoraProva,
                                                     Sala,
                                                     DocenteResponsavel,
                                                     IDTurma, ImpWord)
                            If (MapaStream IsNot Nothing) Then
                                .Add(MapaStream)
                            End If

                        Next

                    ' The outer loop walks the disciplines, which are grouped by name. The inner
                    ' loop walks each discipline's calendar modules, producing one sheet per pair.
                    Case TodosModulosTodasDisc
                        ' Vamos imprimir todos os módulos de todas as disciplinas 
                        Dim LObj = DaListaDisciplinas(epoca.PK_EpocaRecuperacao)
                        For Each d As DTODisciplinaEpocaRecuperacao In LObj
                            ' The sheet shows the grouped name, and the next lines fetch modules
                            ' for all of that group's keys at once.
                            NomeDisciplina = d._NomeDisciplina
                            For Each modulo As InovarServices.GLOBAL_.DALDTOsProfissional.DTOCalendarioEpocaRecuperacao In DaListaModulosDisciplina(epoca.PK_EpocaRecuperacao, d._LPKsDisciplina)
                                Reporting_FK_Modulo_EpocaRecuperacao = modulo.FK_Modulo
                                MModulo = New ModuloCurricular(CInt(Reporting_FK_Modulo_EpocaRecuperacao))
                                NomeModulo = String.Concat(MModulo.Codigo, " - ", MModulo.Designacao)
                                If _ConfigProfissional.ConfigOrdemNAturalModulos = False Then
                                    NomeModulo = MModulo.Designacao
                                End If
                                KeyCalendarioProvaRecuperacao = ServicoEpRecup.DAIDCalendarioProvaRecuperacao(epoca.PK_EpocaRecuperacao, modulo.FK_Disciplina, Reporting_FK_Modulo_EpocaRecuperacao)
                                ' Per-module reset, for the same reason as in the
                                ' single-discipline branch.
                                DocenteResponsavel = ""
                                DataProva = ""
                                HoraProva = ""
                                Sala = ""
                                If KeyCalendarioProvaRecuperacao <> 0 Then
                                    CALP = New CalendarioEpocaRecuperacao(KeyCalendarioProvaRecuperacao)
                                    If CALP.DataProvaHasValue Then
                                        DataProva = CALP.DataProva.ToShortDateString
                                    End If
                                    HoraProva = CALP.HoraProva
                                    Sala = CALP.SalaProva
                                    If (CALP.Fk_ProfessorHasValue()) Then
                                        DocenteResponsavel = New Professor(CALP.Fk_Professor).Nome
                                    End If

                                End If
                                ' Passes the group's full key list so that students under any of
                                ' its discipline keys are included.
                                MapaStream = GeraMapa079(epoca.PK_EpocaRecuperacao,
                                                         epoca.Nome_Epoca,
                                                         d._LPKsDisciplina,
                                                        NomeDisciplina,
                                                        Reporting_FK_Modulo_EpocaRecuperacao,
                                                        NomeModulo,
                                                        DataProva,
                                                         HoraProva,
                                                        Sala,
                                                        DocenteResponsavel,
                                                        IDTurma, ImpWord)
                                If (MapaStream IsNot Nothing) Then
                                    .Add(MapaStream)
                                End If
                            Next
                        Next

                    ' Date mode: prints only the modules whose exam falls on DataImpressao, the
                    ' date text chosen in the dialog.
                    Case Else
                        ' Vamos imprimir os exames realizados numa determinada data 
                        ' Obter a lista de disciplinas associadas ao exame
                        Dim LObj = DaListaDisciplinas(epoca.PK_EpocaRecuperacao)
                        For Each d As DTODisciplinaEpocaRecuperacao In LObj
                            NomeDisciplina = d._NomeDisciplina
                            Dim LM = DaListaModulosDisciplina(epoca.PK_EpocaRecuperacao, d._LPKsDisciplina)
                            ' Só tenho de imprimir os relatórios que estão associados à data de prova IGUAL À EXAME QUE PRETENDE IMPRIMIR
                            LM.RemoveAll(Function(x) x.Data_Prova <> DataImpressao)

                            For Each modulo As InovarServices.GLOBAL_.DALDTOsProfissional.DTOCalendarioEpocaRecuperacao In LM

                                Reporting_FK_Modulo_EpocaRecuperacao = modulo.FK_Modulo
                                ' Vamos verificar, dentro da data para retirar o resultado que queremos, se temos modulo
                                KeyCalendarioProvaRecuperacao = ServicoEpRecup.DAIDCalendarioProvaRecuperacao(epoca.PK_EpocaRecuperacao, modulo.FK_Disciplina, Reporting_FK_Modulo_EpocaRecuperacao)

                                ' Each remaining module is checked again against its calendar
                                ' entry before it is printed.
                                If KeyCalendarioProvaRecuperacao <> 0 Then
                                    ' verifico a data da prova
                                    DataProva = ""
                                    CALP = New CalendarioEpocaRecuperacao(KeyCalendarioProvaRecuperacao)
                                    If CALP.DataProvaHasValue Then
                                        DataProva = CALP.DataProva.ToShortDateString
                                    End If

                                    ' And evaluates both sides. An entry without a date is skipped
                                    ' even when DataImpressao is itself empty, and an entry is
                                    ' printed only when its short date text exactly equals
                                    ' DataImpressao.
                                    If Not (DataProva = "") And DataProva = DataImpressao Then
                                        ' Esta data é a escolhida! pode imprimir!


                                        MModulo = New ModuloCurricular(CInt(Reporting_FK_Modulo_EpocaRecuperacao))
                                        NomeModulo = String.Concat(MModulo.Codigo, " - ", MModulo.Designacao)
                                        If _ConfigProfissional.ConfigOrdemNAturalModulos = False Then
                                            NomeModulo = MModulo.Designacao
                                        End If
                                        ' Time, room and teacher are read only for entries that
                                        ' pass the date check. The teacher is reset first so that
                                        ' a previous match does not carry over.
                                        HoraProva = CALP.HoraProva
                                        Sala = CALP.SalaProva
                                        DocenteResponsavel = ""
                                        If (CALP.Fk_ProfessorHasValue()) Then
                                            DocenteResponsavel = New Professor(CALP.Fk_Professor).Nome
                                        End If

                                        MapaStream = GeraMapa079(epoca.PK_EpocaRecuperacao,
                                                                 epoca.Nome_Epoca,
                                                                 d._LPKsDisciplina,
                                                                NomeDisciplina,
                                                                Reporting_FK_Modulo_EpocaRecuperacao,
                                                                NomeModulo,
                                                                  DataProva,
                                                                 HoraProva,
                                                                Sala,
                                                                DocenteResponsavel,
                                                                IDTurma, ImpWord)
                                        If (MapaStream IsNot Nothing) Then
                                            .Add(MapaStream)
                                        End If
                                    End If
                                End If
                            Next
                        Next

                End Select


            End With


        Catch ex As Exception
            ' The full exception text, stack trace included, is what the finalizer shows to the
            ' user.
            _ErroAssincrono = ex.ToString()

        End Try

    End Sub

    ''' <summary>
    ''' Runs as the task's completion step. The cursor is restored first on every path. An error
    ''' takes precedence over an empty result, and only a clean, non-empty run produces a file.
    ''' </summary>
    Private Sub FinalizaImpressaoP079(ImpWord As Boolean)
        Me.Cursor = Cursors.Default
        If Trim(_ErroAssincrono) <> "" Then
            MyMsg.W("Ocorreu um erro ao gerar a impressão." & System.Environment.NewLine & _ErroAssincrono, "Impressões")
        Else
            ' The list is empty when no module matched the selection, or when every matching
            ' module had no students for the chosen class.
            If (_ListaPDF Is Nothing OrElse _ListaPDF.Count = 0) Then
                MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Else
                If (ImpWord) Then
                    ' Each Word stream becomes a ".doc" entry in a zip, because separate Word
                    ' documents are not merged.
                    _pdf = Zip.CompressStreamsToByteArray(_ListaPDF, ".doc")
                    ' When _send is True the zip is downloaded. Otherwise it is published for this
                    ' SessionId under the same base name and extension.
                    If _send Then SendFile(_pdf, "Pauta_Chamada_Epoca_Recuperacao.zip", DownloadContentType.ZIP) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Pauta_Chamada_Epoca_Recuperacao", ".zip", DownloadContentType.ZIP))

                Else
                    ' The PDF streams are joined into a single document in list order.
                    _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
                    If _send Then SendFile(_pdf, "Pauta_Chamada_Epoca_Recuperacao.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Pauta_Chamada_Epoca_Recuperacao", ".pdf", DownloadContentType.PDF))
                End If
            End If
        End If
        ' Restored on every path, so a call to Print(False) affects only that one run.
        _send = True

    End Sub

    ''' <summary>
    ''' Loads the students for the season, the discipline keys and the module into a table. It keeps
    ''' only those in IDTurma, returns Nothing when none remain, and otherwise fills the Crystal
    ''' report and exports it. The caller owns the returned stream.
    ''' </summary>
    Private Function GeraMapa079(PKEpocaRecuperacao As Integer,
                                 NomeEpocaRecuperacao As String,
                                 LIDDisciplina As List(Of Integer),
                                 NomeDisciplina As String,
                                 IDModulo As Integer,
                                 NomeModulo As String,
                                 DataProva As String,
                                 HoraProva As String,
                                 Sala As String,
                                 DocenteResponsavel As String,
                                 IDTurma As Integer, ImpWord As Boolean) As Stream

        Dim Resultado As IO.Stream = Nothing


        Dim dt As New DataTable
        ' These three columns are the row data handed to the report's first table.
        dt.Columns.Add("NumProcesso", GetType(Integer))
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("Turma", GetType(String))
        dt.AcceptChanges()


        ' AnoCurricular123 from the configuration is passed straight through to the student query.
        For Each al As DTOAlunosProvaRecuperacao In ServicoEpRecup.DaListaAlunosClassificacaoProvaRecuperacao(PKEpocaRecuperacao, LIDDisciplina, IDModulo, _ConfigProfissional.AnoCurricular123)
            ' An IDTurma of 0 keeps every student. Any other value keeps only students whose
            ' FK_Turma equals it, so 12 keeps only class 12.
            If IDTurma = 0 OrElse al.FK_Turma = IDTurma Then dt.Rows.Add(al.Processo, al.Nome, al.Turma)
        Next
        dt.AcceptChanges()

        ' Returning before the report is created skips the export cost for empty sheets and lets
        ' callers drop them.
        If (dt.Rows.Count = 0) Then
            Return Nothing
        End If

        ' The report is disposed when the Using block ends. Only the exported stream leaves this
        ' method.
        Using rptChamada As New P079_Pauta_Chamada_EpocaRecuperacao
            rptChamada.Database.Tables(0).SetDataSource(dt)

            ' Both subreports receive the school's logo table.
            rptChamada.Subreports(0).Database.Tables(0).SetDataSource(_EscolaProfissional.LogotiposRelatoriosDataTable)
            rptChamada.Subreports(1).Database.Tables(0).SetDataSource(_EscolaProfissional.LogotiposRelatoriosDataTable)

            ' Each value is wrapped in single quotes so Crystal reads it as a string literal.
            ' Names, the season, the time and the room pass through FazTexto first.
            rptChamada.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaProfissional.NomeImpressao) & "'"
            rptChamada.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoProfissional.AnoLectivoTexto & "'"
            rptChamada.DataDefinition.FormulaFields("NumEpocaRecuperacao").Text = "'" & UtilsProfissional.FazTexto(NomeEpocaRecuperacao) & "'"
            rptChamada.DataDefinition.FormulaFields("NomeDisciplina").Text = "'" & UtilsProfissional.FazTexto(NomeDisciplina) & "'"
            rptChamada.DataDefinition.FormulaFields("NomeModulo").Text = "'" & UtilsProfissional.FazTexto(NomeModulo) & "'"
            rptChamada.DataDefinition.FormulaFields("DocenteResponsavel").Text = "'" & UtilsProfissional.FazTexto(DocenteResponsavel) & "'"
            ' The date is already short-date text built by this class, so it is quoted without
            ' passing through FazTexto.
            rptChamada.DataDefinition.FormulaFields("Data").Text = "'" & DataProva & "'"
            rptChamada.DataDefinition.FormulaFields("Hora").Text = "'" & UtilsProfissional.FazTexto(HoraProva) & "'"
            rptChamada.DataDefinition.FormulaFields("Sala").Text = "'" & UtilsProfissional.FazTexto(Sala) & "'"

            ' A fixed model label shown in the second subreport.
            rptChamada.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P079'"
            rptChamada.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_ConfigProfissional.LicenciadoNosRelatorios) & "'"
            rptChamada.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_ConfigProfissional.NomeEmpresaNosRelatorios) & "'"
            ' The value is converted to text but not wrapped in quotes, so Crystal reads it as an
            ' expression rather than a string literal.
            rptChamada.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _ConfigProfissional.MostraLicencaNosRelatorios & ""

            ' The export format matches the ImpWord flag that the finalizer later uses to choose
            ' between zipping and merging.
            If ImpWord Then
                Resultado = rptChamada.ExportToStream(CrystalDecisions.Shared.ExportFormatType.WordForWindows)
            Else
                Resultado = rptChamada.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
            End If
        End Using

        Return Resultado

    End Function

    ''' <summary>
    ''' For a user who is not a professor, this returns the service list unchanged. For a professor,
    ''' it builds a new list grouped by discipline name, keeping only keys in their assigned list.
    ''' If an item named N has keys 1, 2 and 3 and the professor has 2 and 3, the result is N with 2
    ''' and 3. Names with no assigned key are dropped.
    ''' </summary>
    Private Function DaListaDisciplinas(IDEpoca As Integer) As List(Of DTODisciplinaEpocaRecuperacao)
        Dim l As New List(Of DTODisciplinaEpocaRecuperacao)
        ' Pode ficar passado deste modo porque distinct já está feito
        Dim TODAS = ServicoEpRecup.DaListaDisciplinasProvasRecuperacaoWeb(IDEpoca)
        If (_EProfessor) Then
            ' Mas se for professor reduz ás que lhe estão atribuidas
            Dim Disciplinas_IDSProfessor = ServicoProfWeb.DaListaDisciplinasExamesEpocaRecuperacaoDoProfessor(_IDProfessor, _AnoLectivoProfissional.AnoLectivoInteiro, _EscolaID)
            Dim LDEP As List(Of DTODisciplinaEpocaRecuperacao)
            For Each item In TODAS
                ' Verificar as disciplinas do professor
                LDEP = New List(Of DTODisciplinaEpocaRecuperacao)

                Dim NomeDisciplina = item._NomeDisciplina

                For Each p As Integer In item._LPKsDisciplina
                    If Disciplinas_IDSProfessor.Contains(p) Then
                        ' The search runs over the result being built, so items from the service
                        ' that share a name are merged into one entry.
                        Dim dtoDEP = l.FirstOrDefault(Function(x) x._NomeDisciplina = NomeDisciplina)
                        If dtoDEP Is Nothing Then
                            ' A new key list is created for each entry, so the Add in the Else
                            ' branch changes only the result's own list.
                            l.Add(New DTODisciplinaEpocaRecuperacao(New List(Of Integer) From {p}, NomeDisciplina))
                        Else
                            dtoDEP._LPKsDisciplina.Add(p)
                        End If
                    End If
                Next
            Next
        Else
            ' Returns the service's list object itself, not a copy.
            l = TODAS
        End If
        Return l
    End Function

    ''' <summary>
    ''' Fetches every calendar entry for the season and the given discipline keys. For a professor,
    ''' it keeps only entries whose module is assigned to them under any of those keys. It always
    ''' returns a new list.
    ''' </summary>
    Private Function DaListaModulosDisciplina(IDEpoca As Integer, LIDDisciplina As List(Of Integer)) As List(Of InovarServices.GLOBAL_.DALDTOsProfissional.DTOCalendarioEpocaRecuperacao)
        Dim l As New List(Of InovarServices.GLOBAL_.DALDTOsProfissional.DTOCalendarioEpocaRecuperacao)
        Dim TODOS = InovarServices.GLOBAL_.Profissional.ProfissionalProvasRecuperacaoService.DaListaProvasRecuperacaoCalendarioPorDisciplina(IDEpoca, LIDDisciplina, False)

        If (_EProfessor) Then
            Dim TodosModulosDisciplinaProfessor As New List(Of Integer)
            For Each d As Integer In LIDDisciplina
                ' Merges the professor's modules across all discipline keys. Duplicates are
                ' harmless because the list is only checked with Contains.
                TodosModulosDisciplinaProfessor.AddRange(ServicoProfWeb.DaListaModulosExamesEpocaRecuperacaoDoProfessor(_IDProfessor, d, _AnoLectivoProfissional.AnoLectivoInteiro, _EscolaID, IDEpoca))
            Next
            For Each item In TODOS
                If TodosModulosDisciplinaProfessor.Contains(item.FK_Modulo) Then
                    l.Add(item)
                End If
            Next
        Else
            ' Copies every entry into a new list, so the caller can filter it freely.
            For Each item In TODOS
                l.Add(item)
            Next
        End If
        Return l
    End Function

#End Region
End Class
