' Prints the evaluation sheet for one module of a profissional course through a Telerik report.
' Print checks that the session holds a module and valid period dates, works out the
' training-component ID and opens the JEscolherModuloData dialog. The dialog calls back
' ImprimeMapa002 with the module, its grades table and the print options. ImprimeMapa002 filters a
' copy of the grades by the module date, gathers class, course and footer data, and builds the
' report. It publishes the report as Excel, Word or PDF and stores the bytes in _pdf.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarDal.DataStructRegular
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarDal.DataStructRegular.AnoCurricularDTO
Imports InovarDal.DataStructRegular.Profissional
Imports Telerik.Reporting
Imports System.Linq
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared

Public Class P002
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    Private _pdf As Byte()

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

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
    Private _send As Boolean = True

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Call Print()
    End Sub

    Dim _fromAreaDocenteClassificacoes As Boolean = False
    Public Sub New(ByVal nomeMenu As String, fromAreaDocenteClassificacoes As Boolean)
        MyBase.New()


        Me.NomeOriginalBotao = "P002"


        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)


        Me.ButtonToolTip = "Pauta de avaliação por módulo"
        _fromAreaDocenteClassificacoes = fromAreaDocenteClassificacoes
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Assigned only in Print; GetFooterDataPautaFrequencia reads the school's governing-body type
    ''' and name from it, so Print must have run before the footer is built.
    ''' </summary>
    Private _MyApp As ApplicationHelper
    Dim ServicoImpressoes As New ImpressoesService
    Dim ServicoCurso As New CursoService
    Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Dim ServicoMatricula As New MatriculaService

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each rep As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                res(rep) = False
            Next
            Return res
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.EnsinoProfissional}
        End Get
    End Property

    ''' <summary>
    ''' Default signature title. Print switches it to the O.E. form when the school's NIF is in the
    ''' context-empresarial list, and nothing switches it back for the life of this instance.
    ''' </summary>
    Dim _TituloDT As String = "O(A) D.T. / D.C."
    Private Sub Print()
        Dim session = SessionHelper.GetFromSession()
        Dim myApp As ApplicationHelper = ApplicationHelper.GetFromApplication
        _MyApp = myApp
        ' A module key of 0 means none was chosen, so the user is warned and no dialog opens.
        If session.ReportProfissional.Reporting_FK_Modulo_Aval_Classificacoes = 0 Then
            MyMsg.W("Não indicou o módulo que pretende imprimir.", "Impressões")
            Exit Sub
        End If
        ' Both the start of the first period and the end of the third must be set; if either is
        ' left unset, the print stops.
        If session.AnoLectivoProfissional.AnoLectivoInicio1Periodo = Nothing Or session.AnoLectivoProfissional.AnoLectivoFim3Periodo = Nothing Then
            MyMsg.W("Datas dos períodos letivos inválidas.", "Impressões")
            Exit Sub
        End If

        If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial.Contains(ApplicationHelper.GetFromApplication.Escola_Profissional.NIF) Then _TituloDT = "O(A) O.E. / D.C."

        ' With no offer-shift selected (FK_OfertaTurno 0), the training component is found through
        ' the curricular offer of the class and discipline; otherwise it is read from the
        ' offer-shift directly.
        Dim IDCF As Integer = 0
        If session.Report.FK_OfertaTurno = 0 Then
            Dim oc = ServicoCurso.DaIDOfertaCurricularPelaTurmaDisciplina(session.Report.FK_Turma, session.Report.FK_Disciplina)
            IDCF = ServicoCurso.DaIDComponenteFormacaoPelaOfertaCurricular(oc)
        Else
            IDCF = ServicoCurso.DaIDComponenteFormacaoPelaOfertaTurno(session.Report.FK_OfertaTurno)
        End If

        Dim p As New JEscolherModuloData
        p.PopulateForm(True, True, False, False,
                            session.Report.FK_Professor,
                            session.Report.FK_Disciplina,
                            session.Report.FK_Turma,
                            IDCF,
                            session.Report.FK_OfertaTurno, False, True, _fromAreaDocenteClassificacoes)

        ' Printing is delegated to the dialog, which invokes ImprimeMapa002 through PodeImprimir
        ' with the chosen module, grades table and options.
        p.PodeImprimir = AddressOf ImprimeMapa002
        p.ShowDialog()
    End Sub

    Private Sub ImprimeMapa002(IDModulo As Integer, NomeModulo As String, DataModulo As Date, DataModuloString As String,
                               DTAvaliacao As DataTable,
                               ComAssinatura As Boolean, ComHoras As Boolean, RemoverNotasZero As Boolean,
                               MostraDataImpressao As Boolean, ImpExcel As Boolean, ImpWord As Boolean, comNotasObs As Boolean, idDisciplina As Integer)

        Me.Cursor = Cursors.WaitCursor
        Dim myApp = ApplicationHelper.GetFromApplication
        Dim session = SessionHelper.GetFromSession()

        Dim dt As New DataTable
        Dim IDTurma As Integer = session.Report.FK_Turma

        ' A blank class name is loaded from CurriculoService and written back into session.Report,
        ' so later reports in the same session see it too.
        If Trim(session.Report.Nome_Turma) = "" Then
            session.Report.Nome_Turma = InovarServices.Profissional.CurriculoService.GetNomeTurma_ApenasNome(IDTurma)
        End If


        Dim nomeTurmaParaMapa = session.ReportProfissional.NomeAnoDoProfissional & " " & session.Report.Nome_Turma

        Dim NomeDisciplina As String = ""
        NomeDisciplina = (New Disciplina(idDisciplina)).NomeExtenso

        ' Rows are deleted from a copy, so the DTAvaliacao table owned by the dialog is left
        ' unchanged.
        dt = DTAvaliacao.Copy


        ' For a module date string D, a row dated D is kept in both branches. A row with DataNota
        ' '' is kept only when RemoverNotasZero is False. Rows with any other date are removed.
        If RemoverNotasZero = True Then
            For Each r As DataRow In dt.Select("DataNota <> '" & DataModuloString & "'")
                r.Delete()
            Next
        Else
            For Each r As DataRow In dt.Select("DataNota NOT IN (" & "'" & DataModuloString & "', ''" & ")")
                r.Delete()
            Next
        End If
        ' AcceptChanges drops the rows marked Deleted, so the report source holds only the kept
        ' rows.
        dt.AcceptChanges()


        ' The short date is normalised to slashes, so a culture that formats it as dd-MM-yyyy
        ' yields dd/MM/yyyy.
        Dim DataModulo2 As String = Replace(DataModulo.ToShortDateString(), "-", "/")

        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        Dim datas = GetFooterDataPautaFrequencia(IDTurma)


        Dim c As New Relatorios.Profissional.P02_pauta_avaliacao_modulo.Construtor
        c.AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(IDTurma)
        c.AnoLetivo = session.AnoLectivoProfissional.AnoLectivoTexto
        c.CargoDireccao = datas.OrgaoGestao
        c.DataProfessor = DataModulo2
        c.EscondeDataRelatorio = datas.EscondeData
        c.EscondeDT = False
        c.EscondeDiretor = datas.EscondeDiretor
        c.NomeCurso = NomeCurso
        c.NomeDisciplina = UtilsProfissional.FazTexto(NomeDisciplina)
        c.NomeMod = "Mod. " & "P002"
        c.NomeModulo = UtilsProfissional.FazTexto(NomeModulo)
        c.NomeTurma = nomeTurmaParaMapa
        c.TituloDT = _TituloDT
        Dim objReport = New Relatorios.Profissional.P02_pauta_avaliacao_modulo(c, ComAssinatura)


        objReport.AddSource(dt)
        ' Excel wins when both Excel and Word are set, and PDF is the default. Whatever the
        ' format, the bytes end up in _pdf and the file is named Pauta_Avaliacao_Modulo.
        If ImpExcel Then
            _pdf = PublishWithFileName(objReport, _send, DownloadContentType.Excel, "", "Pauta_Avaliacao_Modulo")
        ElseIf ImpWord Then
            _pdf = PublishWithFileName(objReport, _send, DownloadContentType.Word, "", "Pauta_Avaliacao_Modulo")
        Else
            _pdf = PublishWithFileName(objReport, _send, DownloadContentType.Pdf, "", "Pauta_Avaliacao_Modulo")
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Footer content for the sheet: signature titles and names, plus flags saying which footer
    ''' parts to hide.
    ''' </summary>
    Public Class FooterDataPautaFrequencia
        Public Property Secretario As String
        Public Property TituloSecretario As String
        Public Property TituloDocente As String
        Public Property DT As String
        Public Property OrgaoGestao As String
        Public Property NomeOrgaoGestao As String
        Public Property EscondeData() As Boolean
        Public Property EscondeDiretor() As Boolean
        Public Property EscondeDT() As Boolean
        Public Property EscondeSecretario() As Boolean
    End Class


    ''' <summary>
    ''' Configured titles from the class's ConfigTurmaImpressao win, blank ones fall back to fixed
    ''' defaults, and each Esconde flag is the negation of the matching Ativo flag.
    ''' </summary>
    Public Function GetFooterDataPautaFrequencia(pkTurma As Integer) As FooterDataPautaFrequencia

        Dim ts As New InovarServices.EnsinoBasico.TurmaService
        Dim us As New InovarServices.GLOBAL_.UtilService
        Dim tsPro As InovarServices.IDadosExtraTurmaService = New InovarServices.DadosExtraTurmaProfissionalService()
        Dim DadosPessoais As ConfigTurmaImpressao = tsPro.Get(Of ConfigTurmaImpressao)(pkTurma)

        Dim res As New FooterDataPautaFrequencia
        With res
            .Secretario = ""
            ' Trim turns a Nothing setting into an empty string, so a missing name falls back
            ' exactly as a blank one does; a set value X becomes "O(A) X".
            .TituloSecretario = If(Not String.IsNullOrWhiteSpace(Trim(DadosPessoais.Secretario)), "O(A) " & DadosPessoais.Secretario, "O(A) Secretário(a)")
            .TituloDocente = If(Not String.IsNullOrWhiteSpace(Trim(DadosPessoais.DT)), DadosPessoais.DT, "O(A) Diretor(a) de Turma")

            Dim nomeDT = ""
            ' Only the first director record is used; with none, an empty name is passed to
            ' ReduzNomeEColocaPriLetraMaiuscula.
            Dim DadosDt = ServicoTurma.DaDadosDirectorTurma(pkTurma).FirstOrDefault
            If DadosDt IsNot Nothing Then nomeDT = DadosDt.Nome
            .DT = us.ReduzNomeEColocaPriLetraMaiuscula(nomeDT)

            ' Unlike the secretary title, a configured Diretor value is used as it stands. The
            ' default prefixes "O(A) " to the governing-body type taken from _MyApp.
            .OrgaoGestao = If(Not String.IsNullOrWhiteSpace(Trim(DadosPessoais.Diretor)), DadosPessoais.Diretor, "O(A) " & _MyApp.Escola.TipoOrgaoGestao)
            .NomeOrgaoGestao = us.ReduzNomeEColocaPriLetraMaiuscula(_MyApp.Escola.NomeOrgaoGestao)

            .EscondeData = Not DadosPessoais.DataAtiva
            .EscondeDiretor = Not DadosPessoais.DiretorAtivo
            .EscondeDT = Not DadosPessoais.DTAtivo
            .EscondeSecretario = Not DadosPessoais.SecretarioAtivo

        End With
        Return res
    End Function

End Class
