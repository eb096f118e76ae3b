' Builds and publishes, as a PDF, a modular assessment sheet for the class, subject and module
' chosen by the user. The constructor wires the print click to Print, which checks the session,
' works out the training component and opens a module-choice dialog. The dialog calls back
' ImprimeMapa049 with the chosen module's evaluation table, and that method filters and adjusts
' the rows, fills one shared Construtor header, adds one or two report pages and publishes them.
' Print must run before the callback, because it caches _MyApp, which the footer lookup reads.
Imports Relatorios.Common
Imports Relatorios.Common.DataSets
Imports Relatorios.Profissional.P49

Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_

Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarMais.Core.Extensions
Imports InovarDal.DataStructRegular

Imports InovarServices.Profissional
Imports Telerik.Reporting
Imports InovarMais.Core.Shared

Public Class P049
    Inherits ButtonReport_Profissional_Telerik

    Implements IAmReportButton

    ''' <summary>
    ''' Passed to PublishWithFileName as the send flag; only the interface Print changes it,
    ''' otherwise it stays True.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Bytes returned by the last publish, exposed through the PDF property; Nothing until a print
    ''' has completed.
    ''' </summary>
    Private _pdf As Byte()

    ''' <summary>
    ''' When True, Print refuses to run without a module in the session, and the flag is also
    ''' forwarded to the module-choice dialog.
    ''' </summary>
    Private _fromAreaDocenteClassificacoes As Boolean = False

    Public Sub New(nomeMenu As String, fromAreaDocenteClassificacoes As Boolean)
        NomeOriginalBotao = "P049"
        ' The caption comes from the school service, given the menu name and the code "P049" as
        ' its other two arguments.
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Pauta de avaliação modular"
        _fromAreaDocenteClassificacoes = fromAreaDocenteClassificacoes
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Interface entry point: stores the send flag first so the later publish call uses it, then
    ''' runs the normal print flow.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    ''' <summary>
    ''' Cached here so GetFooterDataPautaFrequencia can read school data; it is set only in Print,
    ''' so the footer lookup depends on Print having run first.
    ''' </summary>
    Dim _MyApp As ApplicationHelper
    Private Sub Print()
        Dim myApp As ApplicationHelper = ApplicationHelper.GetFromApplication()
        _MyApp = myApp

        Dim sessao = SessionHelper.GetFromSession
        ' A zero module key counts as no module chosen; this check applies only when the button
        ' was opened from the teacher classification area.
        If sessao.ReportProfissional.Reporting_FK_Modulo_Aval_Classificacoes = 0 AndAlso _fromAreaDocenteClassificacoes Then
            MyMsg.W("Não indicou o módulo que pretende imprimir.", "Impressões")
            Exit Sub
        End If

        Dim iDComponenteFormacao As Integer = 0
        Dim fKOfertaTurno As Integer = sessao.Report.FK_OfertaTurno
        ' With no offer-turn in the session (zero), the component is found through the curricular
        ' offer of the class and subject; otherwise it comes straight from the offer-turn.
        If fKOfertaTurno = 0 Then
            iDComponenteFormacao = ServicoCurso.DaIDComponenteFormacaoPelaOfertaCurricular(ServicoCurso.DaIDOfertaCurricularPelaTurmaDisciplina(sessao.Report.FK_Turma, sessao.Report.FK_Disciplina))
        Else
            iDComponenteFormacao = ServicoMatricula.DaIDComponenteFormacaoPelaOfertaTurno(fKOfertaTurno)
        End If

        ' Schools whose NIF is in the listed set get a different checker title instead of the
        ' default held in _TituloDT.
        If (UtilsProfissional._ListaNIFsEscolasContextoEmpresarial.Contains(myApp.Escola_Profissional.NIF)) Then
            _TituloDT = "Conferido O.E. / D.C.,"
        End If

        Dim _Frm As New JEscolherModuloData
        _Frm.PopulateForm(False, False, True, False, sessao.Report.FK_Professor, sessao.Report.FK_Disciplina, sessao.Report.FK_Turma, iDComponenteFormacao, fKOfertaTurno, False, False, _fromAreaDocenteClassificacoes)
        ' Nothing is printed here; printing happens only if the dialog invokes this callback with
        ' the chosen module and options.
        _Frm.PodeImprimir = AddressOf ImprimeMapa049
        _Frm.ShowDialog()
    End Sub

    Private Sub ImprimeMapa049(ByVal IDModulo As Integer, ByVal NomeModulo As String, ByVal DataModulo As Date, ByVal DataModuloString As String, ByVal DTAvaliacao As DataTable,
                                     ByVal ComAssinatura As Boolean, ByVal ComHoras As Boolean, ByVal RemoverNotasZero As Boolean, ByVal MostraDataImpressao As Boolean, ByVal ImpExcel As Boolean, ByVal ImpWord As Boolean,
                                     ByVal comNotasObs As Boolean, ByVal idDisciplina As Integer)
        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        Dim myApp As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim sessao = SessionHelper.GetFromSession

        Dim dt As New DataTable
        Dim fkTurma As Integer = sessao.Report.FK_Turma
        Dim Turma As String = New InovarProfissionalDAL.DAL.TurmaService().DaNomeDaTurma(fkTurma, myApp.Config_profissional.AnoCurricular123)
        Dim DescricaoElementos As String = ""
        DescricaoElementos = (New Disciplina(idDisciplina)).NomeExtenso

        ' Works on a copy, so the deletions and column rename below do not alter the table the
        ' dialog passed in.
        dt = DTAvaliacao.Copy
        Dim _DT_Nota_Obs As New DataTable

        If comNotasObs Then
            _DT_Nota_Obs.Columns.Add("NumProcesso", GetType(Integer))
            _DT_Nota_Obs.Columns.Add("Nome", GetType(String))
            _DT_Nota_Obs.Columns.Add("Observacao", GetType(String))
            _DT_Nota_Obs.AcceptChanges()

            Dim nrMatrModulos As New List(Of Integer)

            For Each dr As DataRow In dt.Rows
                ' Collects the module enrolment ids of rows with no positive grade and no
                ' observation, e.g. ClassificacaoNumero 0 with an empty NotaObs, skipping ids that
                ' are zero or missing.
                If (dr("ClassificacaoNumero") Is DBNull.Value OrElse CInteger(dr("ClassificacaoNumero"), 0) <= 0) AndAlso
                    (dr("NotaObs") Is DBNull.Value OrElse String.IsNullOrWhiteSpace(dr("NotaObs"))) Then
                    Dim iDLinhaMatriculaModulo = CInteger(dr("IdLinhaMatriculaModulo"), 0)

                    If (iDLinhaMatriculaModulo > 0) Then
                        nrMatrModulos.Add(iDLinhaMatriculaModulo)
                    End If
                End If
            Next

            'Buscar nota / Obs do histórico
            Dim dic_Notas_Historico = New UtilsAvaliacoesService().GetLinhaMatriculaModuloHistorico(nrMatrModulos, False, False)

            ' For each row still without an observation whose id has history, the observation is
            ' taken from the newest entry, ordered by _DataNota and then by _DataCriacaoRegisto,
            ' both descending.
            If ((Not dic_Notas_Historico Is Nothing) AndAlso (dic_Notas_Historico.Any)) Then

                For Each dr As DataRow In dt.Rows
                    If (dr("NotaObs") Is DBNull.Value OrElse String.IsNullOrWhiteSpace(dr("NotaObs"))) Then

                        Dim nr = dr("IdLinhaMatriculaModulo")

                        If dic_Notas_Historico.ContainsKey(nr) Then
                            Dim dt_HistAlunoModulo As List(Of InovarServices.GLOBAL_.DALDTOsProfissional.DTOLinhaMatricModHistorico) = dic_Notas_Historico(nr)
                            Dim _HistoricoNota_Notas As List(Of InovarServices.GLOBAL_.DALDTOsProfissional.DTOLinhaMatricModHistorico) = dt_HistAlunoModulo.OrderByDescending(Function(r) r._DataNota).ThenByDescending(Function(r) r._DataCriacaoRegisto).ToList

                            If _HistoricoNota_Notas.Any Then
                                dr("NotaObs") = _HistoricoNota_Notas.First.NotaObs
                                dr.AcceptChanges()
                            End If
                        End If

                    End If
                Next

                dt.AcceptChanges()
            End If

            ' Every row with a non-blank observation becomes one second-page row: Numero goes to
            ' NumProcesso, then Nome and NotaObs.
            For Each dr As DataRow In dt.Rows
                If (Not dr("NotaObs") Is DBNull.Value AndAlso Not String.IsNullOrWhiteSpace(dr("NotaObs"))) Then
                    _DT_Nota_Obs.Rows.Add({dr("Numero"), dr("Nome"), dr("NotaObs")})
                End If
            Next

            _DT_Nota_Obs.AcceptChanges()

        End If

        'Se o DataTable colocar as informações do avaliação deste modulo em historico
        If DataModuloString.Contains("(histórico)") Then
            ' A "(histórico)" tag in the dialog's date text means the grades are historical, so
            ' rows are kept by DataNotaHistorico matching the module date; otherwise rows whose
            ' DataNota text differs from DataModuloString are deleted.
            Dim rowsToDelete() As DataRow = dt.Select("DataNotaHistorico <> '" & DataModulo.To_ddmmyyyy_ZeroPadded & "'")
            For Each rowDelete As DataRow In rowsToDelete : rowDelete.Delete() : Next
        Else
            'Se o DataTable colocar as informações do avaliação só deste modulo em data normal de avaliação
            Dim rowsToDelete() As DataRow = dt.Select("DataNota <> '" & DataModuloString & "'")
            For Each rowDelete As DataRow In rowsToDelete : rowDelete.Delete() : Next
        End If
        ' Commits the deletions so the rows marked above are actually removed before the table is
        ' used as a data source.
        dt.AcceptChanges()

        ' The approval value is exposed to the report under the column name Observacao.
        dt.Columns("Aprovado").ColumnName = "Observacao"
        dt.AcceptChanges()

        ' When the configuration does not number the sheet by process number, NumProcesso is
        ' overwritten with the class number Numero.
        If myApp.Config_profissional.NumPautaTurmaProcesso = False Then
            For Each row As DataRow In dt.Rows
                row("NumProcesso") = row("Numero")
                row.AcceptChanges()
            Next
        End If

        '############ Trabalha DataSource  ##################
        Dim StrData As String = Replace(DataModulo.ToShortDateString, "-", "/")
        ' StrData, built above from the short date with hyphens replaced by slashes, becomes the
        ' teacher date on the header.
        Dim nomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(fkTurma)
        ' Turns the breadcrumb separator " » " into " - ", e.g. "A » B" prints as "A - B".
        NomeModulo = NomeModulo.Replace(" » ", " - ")

        Dim footerData As FooterDataPautaFrequencia = GetFooterDataPautaFrequencia(fkTurma)

        '#################################################
        ' *************  Dataset e Relatorio  *************
        '#################################################
        Dim constru As New Relatorios.Profissional.P49.Construtor
        ' One Construtor feeds every page, so the main sheet and the observations page share the
        ' same header and footer data.
        constru.AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(fkTurma)
        constru.AnoLetivo = sessao.AnoLectivoProfissional.AnoLectivoTexto
        constru.CargoDireccao = footerData.OrgaoGestao
        constru.DataProfessor = StrData
        constru.NomeCurso = nomeCurso
        constru.NomeDisciplina = UtilsProfissional.FazTexto(DescricaoElementos)
        constru.NomeMod = "Mod. P049"
        constru.NomeModulo = UtilsProfissional.FazTexto(NomeModulo)
        constru.NomeTurma = Turma

        ' Both hide flags come from the class print configuration read in
        ' GetFooterDataPautaFrequencia.
        constru.EscondeDataImpressao = footerData.EscondeData
        constru.EscondeDiretor = footerData.EscondeDiretor

        ' The hours option selects the P49 layout; without it the P49a layout is used, both bound
        ' to the same filtered table.
        If ComHoras Then
            Dim colCabStruct As New Relatorios.Profissional.P49(constru)
            colCabStruct.AddSource(dt)
            AddPage(colCabStruct)
        Else
            Dim colCabStruct As New Relatorios.Profissional.P49a(constru)
            colCabStruct.AddSource(dt)
            AddPage(colCabStruct)
        End If

        ' The observations page is added only when observations were requested and at least one
        ' row was collected.
        If (comNotasObs AndAlso _DT_Nota_Obs.Rows.Count > 0) Then
            Dim _Rels As Relatorios.Profissional.P49_SegundaPagina = New Relatorios.Profissional.P49_SegundaPagina(constru)
            _Rels.AddSource(_DT_Nota_Obs)
            AddPage(_Rels)
        End If

        ' Publishes every page added above as a single PDF, named with the button text, and keeps
        ' the returned bytes in _pdf.
        _pdf = Me.PublishWithFileName(_send, DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio, False)

        Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub


    ''' <summary>
    ''' Gathers the footer titles, names and visibility flags from the class print configuration,
    ''' with defaults wherever a configured text is blank.
    ''' </summary>
    Private Function GetFooterDataPautaFrequencia(pkTurma As Integer) As FooterDataPautaFrequencia
        Dim servTurma As New InovarServices.EnsinoBasico.TurmaService
        Dim servUtil As New InovarProfissionalDAL.DAL.UtilService

        Dim configuration = CType(New DadosExtraTurmaProfissionalService(), IDadosExtraTurmaService).Get(Of ConfigTurmaImpressao)(pkTurma)

        Dim footerData = New FooterDataPautaFrequencia With {.Secretario = ""}
        ' A blank configured secretary gives "O(A) Secretário(a)"; a configured name X gives "O(A)
        ' X".
        footerData.TituloSecretario = If(Not String.IsNullOrWhiteSpace(configuration.Secretario), "O(A) " + configuration.Secretario, "O(A) Secretário(a)")
        footerData.TituloDocente = If(Not String.IsNullOrWhiteSpace(configuration.DT), configuration.DT, "O(A) Diretor(a) de Turma")
        Dim nomeDT As String = ""

        ' Only the first class director returned is used; with none, an empty name is passed on
        ' for formatting.
        Dim dirTurma = ServicoTurma.DaDadosDirectorTurma(pkTurma).FirstOrDefault
        If dirTurma IsNot Nothing Then
            nomeDT = dirTurma.Nome
        End If

        footerData.DT = servUtil.ReduzNomeEColocaPriLetraMaiuscula(nomeDT)

        ' Falls back to "O(A) " plus the school's management-body type, which needs _MyApp set by
        ' Print.
        footerData.OrgaoGestao = If(Not String.IsNullOrWhiteSpace(configuration.Diretor), configuration.Diretor, "O(A) " + _MyApp.Escola.TipoOrgaoGestao)
        footerData.NomeOrgaoGestao = servUtil.ReduzNomeEColocaPriLetraMaiuscula(_MyApp.Escola.NomeOrgaoGestao)

        ' The configuration stores "active" flags, so each one is inverted to get the matching
        ' hide flag.
        footerData.EscondeData = Not configuration.DataAtiva
        footerData.EscondeDiretor = Not configuration.DiretorAtivo
        footerData.EscondeDT = Not configuration.DTAtivo
        footerData.EscondeSecretario = Not configuration.SecretarioAtivo

        Return footerData
    End Function

#Region "Propriedades"

    ''' <summary>
    ''' Service instances are created per button and shared by all its methods.
    ''' </summary>
    Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Dim ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Dim ServicoMatricula As New InovarProfissionalDAL.DAL.MatriculaService

#End Region

#Region "Propriedades"

    ''' <summary>
    ''' Default checker title; Print replaces it for schools in the listed NIF set.
    ''' </summary>
    Private _TituloDT As String = "Conferido D.T. / D.C.,"

#End Region


#Region "Implements"

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh map on each read that marks every ReportDataNeeded value as not needed,
    ''' except Turma.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim _NeededData As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each _Enum As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                _NeededData(_Enum) = False
            Next
            _NeededData(ReportDataNeeded.Turma) = True
            Return _NeededData
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

#End Region

#Region "Classes privadas"

    ''' <summary>
    ''' Plain holder for the footer values computed by GetFooterDataPautaFrequencia; only some of
    ''' its fields are read when the header is filled.
    ''' </summary>
    Private Class FooterDataPautaFrequencia

        Public Property Secretario As String
        Public Property TituloSecretario As String
        Public Property TituloDocente As String
        Public Property DT As String
        Public Property OrgaoGestao As String
        Public Property NomeOrgaoGestao As String

        Public Property EscondeData As Boolean
        Public Property EscondeDiretor As Boolean
        Public Property EscondeDT As Boolean
        Public Property EscondeSecretario As Boolean

    End Class

#End Region

End Class
