' Builds a PDF with one individual school-record report per student of the class selected in the
' session. The PDFs are also pushed onto a message bus. Print checks the session, then opens a
' configuration dialog. The dialog calls PreparaReport, which copies school settings and the
' chosen options into fields and starts a background task. One ImprimeMapa084 overload builds the
' student list, and GeraMapa_P084b renders one Crystal Reports document per student into _LPDFs.
' MostraResultados, passed as the completion delegate, reads _ErroBarraProgresso and _LPDFs and
' then sends or publishes one merged PDF.
Imports EnsinoBasico.Msg
Imports InovarAlunos.Relatorios.Crystal
Imports InovarDal
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Reporting
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices.EnsinoBasico
Imports MembershipRolesProfiles.RGPD

Public Class P084b
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Set by Print(send): True downloads the merged PDF through SendFile, False publishes it as an
    ''' ImprimeRelatorio message.
    ''' </summary>
    Private _send As Boolean = True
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
    ''' Every ReportDataNeeded value is first set to False, so only Aluno and Turma end up True,
    ''' whatever values the enum gains later.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each need As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(need) = False
            Next
            dic(ReportDataNeeded.Aluno) = True
            dic(ReportDataNeeded.Turma) = True
            Return dic
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.Profissional}
        End Get
    End Property

    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Chooses both the extra student-selection check in Print and which StartAsyncTask overload,
    ''' and so which ImprimeMapa084 overload, PreparaReport uses.
    ''' </summary>
    Private _veioDoMenuRelatorios As Boolean = False

    Private ServicoMatricula As New InovarProfissionalDAL.DAL.MatriculaService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
    Private ServicoHabilitacoes As New InovarProfissionalDAL.DAL.HabilitacaoService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoFCT As New InovarProfissionalDAL.DAL.FCTService
    Private sTurma As New InovarProfissionalDAL.DAL.TurmaService

    ''' <summary>
    ''' Taken from the session in Print; zero stops printing there, and every later lookup and
    ''' report in the run uses this class.
    ''' </summary>
    Private _IDTurma As Integer = 0
    Private _AnoLectivoInteiro As Integer = 0
    Private _IDDaEscola As Integer = 0

    ''' <summary>
    ''' This field and the ones below up to _OBSMatricula are filled in PreparaReport before the
    ''' background task starts, so the task reads a fixed snapshot of settings and dialog choices.
    ''' </summary>
    Private _ConfigOrdemNAturalModulos As Boolean = True

    Private _LogotiposRelatoriosDataTable As New DataTable

    Private _EscolaNomeEscolaImpressao As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    Private _EscolaNomeCargoOrgaoGestao As String = ""
    Private _NomeCurso As String = ""

    Private _MostraMedia As Boolean = False
    Private _MostraPAP As Boolean = False
    Private _MostraFCT As Boolean = False
    Private _MediaCursoDL139 As Boolean = False
    Private _MostraObservacoes As Boolean = False

    ''' <summary>
    ''' One exported PDF stream per student that produced data, in list order; it is replaced at the
    ''' start of each GeraMapa_P084b run and merged in MostraResultados.
    ''' </summary>
    Private _LPDFs As New List(Of IO.Stream)

    Private _AnoCurricular123 As Boolean = False

    Private _IP As String = ""
    Private _LetrasPretas As Boolean = False
    Private _CodigoEscolaMISI As String = ""
    Private _OBSMatricula As Boolean = False
    ''' <summary>
    ''' Holds the full exception text from the background task; a non-blank value makes
    ''' MostraResultados show it instead of producing a file.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    Public Sub New(nomeMenu As String, veioDoMenuRelatorios As Boolean)
        Me.NomeOriginalBotao = "P084b"
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P084b")
        Me.ButtonToolTip = "Registo individual do percurso Escolar (todos alunos)"
        _veioDoMenuRelatorios = veioDoMenuRelatorios

        ' Clicking the button runs the print path that checks the session and opens the
        ' configuration dialog.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub


    ''' <summary>
    ''' Entry point for callers outside the button: stores the send-or-publish choice, then follows
    ''' the same path as a click.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    Private Sub Print()

        Dim __sh = SessionHelper.GetFromSession()
        ' Users flagged E_GALMELIO leave here without any message.
        If __sh.User.E_INOVAR = True Then Exit Sub

        ' The class comes only from the session report selection; students are resolved later from
        ' it or from the selected matriculas.
        _IDTurma = __sh.Report.FK_Turma

        If _IDTurma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma, "Impressões")
            Exit Sub
        End If

        ' From the reports menu at least one matricula or one student must be selected, because
        ' ImprimeMapa084(DTOReport) builds its list from those and not from the whole class.
        If _veioDoMenuRelatorios Then
            'De momento so verifica e não deixa imprimir de momento. Ver se é para manter. 16/09/2022
            If __sh.Report.Matriculas.Count = 0 AndAlso __sh.Report.FK_Aluno = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno, "Impressões")
                Exit Sub
            End If
        End If

        ' Nothing is generated here; the dialog calls PreparaReport through PodeImprimir with its
        ' seven option flags.
        Dim newFormConfig As New JConfigurarP084b
        newFormConfig.PodeImprimir = AddressOf PreparaReport
        newFormConfig.ShowDialog()
    End Sub

    ''' <summary>
    ''' Copies application and session settings and the dialog flags into fields, then starts the
    ''' background work, which uses only those fields plus _IDTurma and the data passed to it.
    ''' </summary>
    Private Sub PreparaReport(ByVal MostraFCT As Boolean, ByVal MostraPAP As Boolean, ByVal MostraOBS As Boolean, ByVal MostraMediaFinal As Boolean, ByVal MediaCursoDL139 As Boolean, ByVal LetrasPretas As Boolean, OBSMatricula As Boolean)
        Dim __shAL = SessionHelper.GetFromSession.AnoLectivoProfissional
        Dim __ah As ApplicationHelperEscola = ApplicationHelper.GetFromApplication.Escola
        Me._AnoLectivoInteiro = __shAL.AnoLectivoInteiro
        Me._IDDaEscola = __ah.ID
        Me._ConfigOrdemNAturalModulos = ApplicationHelper.GetFromApplication.Config_profissional.ConfigOrdemNAturalModulos


        Me._LogotiposRelatoriosDataTable = ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable

        Me._EscolaNomeEscolaImpressao = ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao
        Me._LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios
        Me._NomeEmpresaNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios
        Me._MostraLicencaNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.MostraLicencaNosRelatorios
        Me._EscolaNomeCargoOrgaoGestao = ApplicationHelper.GetFromApplication.Escola.TipoOrgaoGestao
        ' The course name is resolved from the session's FK_Turma, which Print already checked is
        ' non-zero.
        Me._NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(SessionHelper.GetFromSession.Report.FK_Turma)

        Me._MostraFCT = MostraFCT
        Me._MostraPAP = MostraPAP
        Me._MostraMedia = MostraMediaFinal
        Me._MostraObservacoes = MostraOBS

        Me._MediaCursoDL139 = MediaCursoDL139
        Me._AnoCurricular123 = ApplicationHelper.GetFromApplication.Config_profissional.AnoCurricular123
        ' The caller IP is captured here, on the request side, because SaveRGPD runs later inside
        ' the background task and writes it to the log.
        Me._IP = Me.GetCallerIP()
        _LetrasPretas = LetrasPretas

        Me._CodigoEscolaMISI = ApplicationHelper.GetFromApplication.Escola_Profissional.CodigoMISI
        Me._OBSMatricula = OBSMatricula

        ' The DTOReport overload hands the session's matricula and student selection to the task;
        ' the other overload prints every student of the class.
        If Me._veioDoMenuRelatorios = True Then
            Me.StartAsyncTask(AddressOf ImprimeMapa084, New DTOReport(), AddressOf MostraResultados, 1000, "", Nothing)
        Else
            Me.StartAsyncTask(AddressOf ImprimeMapa084, AddressOf MostraResultados, 1000, "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Prints every student returned for _IDTurma. Any exception is kept as text rather than
    ''' raised, and Finally always marks the task finished so the completion delegate can run.
    ''' </summary>
    Private Sub ImprimeMapa084()
        _ErroBarraProgresso = ""
        Try
            Dim listaAlunos As List(Of DTOListaAlunosDirectorTurma) = sTurma.DaListaAlunosTurma(_IDTurma)
            GeraMapa_P084b(listaAlunos)
        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            Me.SetAsyncTaskAsFinished()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the student list from the passed session. The early Returns sit inside Try, so
    ''' Finally still marks the task finished and MostraResultados then reports no data because
    ''' _LPDFs is empty.
    ''' </summary>
    Private Sub ImprimeMapa084(ByVal data As DTOReport)
        _ErroBarraProgresso = ""
        Try
            If data Is Nothing Then Return

            Dim matriculas As Dictionary(Of Integer, Integer) = data.MySession.Report.Matriculas
            ' The distinct numero-mec values are used only to look up identities in one call; the
            ' loop below still walks every matricula entry.
            Dim lNumerosMec As List(Of Integer) = If(matriculas.Any, matriculas.Values.Distinct.ToList, New List(Of Integer))
            ' With no matriculas but one selected student, the class list is filtered to that
            ' student. For example, FK_Aluno 57 keeps only rows whose FK_Aluno is 57, which may be
            ' none.
            If Not lNumerosMec.Any AndAlso data.MySession.Report.FK_Aluno <> 0 Then
                Dim fkAlunoSelecionado As Integer = data.MySession.Report.FK_Aluno
                GeraMapa_P084b(sTurma.DaListaAlunosTurma(_IDTurma).Where(Function(x) x.FK_Aluno = fkAlunoSelecionado).ToList)
                Return
            End If
            If Not lNumerosMec.Any Then Return
            Dim dicAlunos As Dictionary(Of Integer, InovarDal.DALIDENT.IdentAluno) = InovarServices.EnsinoBasico.UtilService.DaIdentAlunos(lNumerosMec)
            Dim listaAlunos As New List(Of DTOListaAlunosDirectorTurma)

            For Each item As KeyValuePair(Of Integer, Integer) In matriculas
                Dim idmatricula As Integer = item.Key
                Dim numeroMec As Integer = item.Value

                ' Matriculas whose numero mec has no identity record are skipped silently, so the
                ' list can end up shorter than the selection.
                If dicAlunos.ContainsKey(numeroMec) Then
                    listaAlunos.Add(New DTOListaAlunosDirectorTurma(0, numeroMec, dicAlunos(numeroMec).Nome, 0, 0, idmatricula))
                End If
            Next

            GeraMapa_P084b(listaAlunos)

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            Me.SetAsyncTaskAsFinished()
        End Try
    End Sub

    ''' <summary>
    ''' Logs data access once for the distinct students, then for each student loads disciplines and
    ''' record rows, fills classification strings, picks a report template and exports one PDF into
    ''' _LPDFs.
    ''' </summary>
    Private Sub GeraMapa_P084b(ByVal listaAlunos As List(Of DTOListaAlunosDirectorTurma))

        If listaAlunos.Count > 0 Then
            ' The RGPD log is written for every listed student before rendering, including
            ' students later skipped for having no record rows.
            Me.SaveRGPD(listaAlunos.Select(Function(x) x.FK_Aluno).Distinct.ToList)
        End If

        _LPDFs = New List(Of IO.Stream)

        For Each aluno As DTOListaAlunosDirectorTurma In listaAlunos

            Dim dtImpressao As New Data.DataTable
            Dim exportedPdfAsStream As IO.Stream = Nothing

            Dim FK_Aluno As Integer = aluno.FK_Aluno
            Dim fkMatricula As Integer = aluno.IDMatricula


            'BUG Nº6319
            Dim alunosMultMatTurma = ""
            ' When the check reports several matriculas in this class for the student, its second
            ' value is passed to the discipline query; otherwise an empty string is passed.
            Dim retpairAG = New MatriculaServiceNew().CheckMultiplaMatricTurma_GetAgrupMatricula(_IDTurma, FK_Aluno)
            If (retpairAG.Item1) Then
                alunosMultMatTurma = retpairAG.Item2
            End If

            Dim DsDisciplinas As New DataSet
            DsDisciplinas.Tables.Add(ServicoHabilitacoes.DaListaDisciplinasHabilitacoesDataTable(_IDTurma, FK_Aluno, _IDDaEscola, _CodigoEscolaMISI, alunosMultMatTurma))
            dtImpressao = ServicoImpressoes.ImprimirRegistoIndividual(FK_Aluno, aluno.NomeAluno, aluno.Processo, _IDTurma, _IDDaEscola, 3, _ConfigOrdemNAturalModulos, _AnoCurricular123, _CodigoEscolaMISI, DsDisciplinas)

            ' A student with no record rows produces no PDF; if every student is skipped,
            ' MostraResultados shows the no-data warning.
            If dtImpressao.Rows.Count = 0 Then Continue For

            Dim ClassificacaoFinalFCT As String = ""
            Dim DataFCT As String = ""
            Dim ClassificacaiFinalPAT As String = ""
            Dim DataPAT As String = ""
            Dim ClassificacaoFinalCurso As String = ""

            ' The qualification is loaded by matricula id; when none exists (IsNew), the FCT, PAP
            ' and course classifications stay empty strings.
            Dim habi As New Habilitacao(Habilitacao.Columns.Fk_Matricula, fkMatricula)

            If Not habi.IsNew Then

                If habi.FctHasValue Then
                    ' The grade is turned into text and split on a comma. "14,5" gives two parts
                    ' and becomes "14,5( " & PorExtenso2(14) & " vírgula " & PorExtenso2(5) & "
                    ' )"; "14" gives one part; any other part count leaves the words empty.
                    Dim txtfct() As String = Split(CStr(habi.Fct), ",")
                    Dim txtfctExt As String = ""
                    If txtfct.Length = 1 Then
                        txtfctExt = ServicoUtil.PorExtenso2(CInt(txtfct(0)))
                    ElseIf txtfct.Length = 2 Then
                        txtfctExt = ServicoUtil.PorExtenso2(CInt(txtfct(0))) & " vírgula " & ServicoUtil.PorExtenso2(CInt(txtfct(1)))
                    End If
                    ClassificacaoFinalFCT = CStr(habi.Fct) & "( " & txtfctExt & " )"

                    DataFCT = ServicoFCT.DaDataClassificacaoFinalFCT(_IDDaEscola, FK_Aluno, _IDTurma)
                End If

                If habi.PapHasValue Then
                    Dim txtpap() As String = Split(CStr(habi.Pap), ",")
                    Dim txtpapExt As String = ""
                    If txtpap.Length = 1 Then
                        txtpapExt = ServicoUtil.PorExtenso2(CInt(txtpap(0)))
                    ElseIf txtpap.Length = 2 Then
                        txtpapExt = ServicoUtil.PorExtenso2(CInt(txtpap(0))) & " vírgula " & ServicoUtil.PorExtenso2(CInt(txtpap(1)))
                    End If
                    ClassificacaiFinalPAT = CStr(habi.Pap) & "( " & txtpapExt & " )"


                    DataPAT = ServicoHabilitacoes.DaDataNotaPAPAlunoTurma(FK_Aluno, _IDTurma)
                End If
                ' The dialog flag chooses which stored average becomes the course classification;
                ' the same split and spell-out rule as for the FCT grade applies.
                If _MediaCursoDL139 Then
                    If habi.MediaCurso_DecLei139HasValue Then
                        Dim txtmedia() As String = Split(CStr(habi.MediaCurso_DecLei139), ",")
                        Dim txtmediaExt As String = ""
                        If txtmedia.Length = 1 Then
                            txtmediaExt = ServicoUtil.PorExtenso2(CInt(txtmedia(0)))
                        ElseIf txtmedia.Length = 2 Then
                            txtmediaExt = ServicoUtil.PorExtenso2(CInt(txtmedia(0))) & " vírgula " & ServicoUtil.PorExtenso2(CInt(txtmedia(1)))
                        End If
                        ClassificacaoFinalCurso = CStr(habi.MediaCurso_DecLei139) & "( " & txtmediaExt & " )"
                    End If
                Else
                    If habi.MediaCursoHasValue Then
                        Dim txtmedia() As String = Split(CStr(habi.MediaCurso), ",")
                        Dim txtmediaExt As String = ""
                        If txtmedia.Length = 1 Then
                            txtmediaExt = ServicoUtil.PorExtenso2(CInt(txtmedia(0)))
                        ElseIf txtmedia.Length = 2 Then
                            txtmediaExt = ServicoUtil.PorExtenso2(CInt(txtmedia(0))) & " vírgula " & ServicoUtil.PorExtenso2(CInt(txtmedia(1)))
                        End If
                        ClassificacaoFinalCurso = CStr(habi.MediaCurso) & "( " & txtmediaExt & " )"
                    End If
                End If

            End If


            'Se alguma disciplina tiver classifição final inserimos-a aqui (logo abaixo do FCT)
            For Each row As DataRow In dtImpressao.Rows
                ' Links each record row to its discipline rows by full name. Single quotes are
                ' doubled so the name stays a valid DataTable.Select string literal, for example
                ' O'Neil becomes 'O''Neil'.
                Dim rowDisc() As DataRow = DsDisciplinas.Tables(0).Select("NomeExtenso = '" & CStr(row("Disciplina")).Replace("'", "''") & "'")
                For Each de As DataRow In rowDisc
                    ' The discipline with key 323 always receives the FCT classification string
                    ' built above, even when it is empty. Other disciplines are overwritten only
                    ' when their final classification is non-zero, for example 16 becomes "16( " &
                    ' PorExtenso2(16) & " )".
                    If CInt(de("PK_Disciplina")) = 323 Then 'FCT 
                        row("ClassificacaoFinal") = ClassificacaoFinalFCT
                        row.AcceptChanges()
                    Else
                        If CInt(de("ClassificacaoFinal")) <> 0 Then
                            row("ClassificacaoFinal") = CStr(de("ClassificacaoFinal")) & "( " & ServicoUtil.PorExtenso2(CInt(de("ClassificacaoFinal"))) & " )"
                            row.AcceptChanges()
                        End If
                    End If
                Next
            Next

            Dim reportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing

            ' The black-text and enrolment-observations flags select one of four templates; only
            ' the observation templates get the ObservacoesMatricula formula set further down.
            If _LetrasPretas Then
                If _OBSMatricula Then
                    reportDocument = New P084_Registo_Individual_SemRubricas_Black_OBS
                Else
                    reportDocument = New P084_Registo_Individual_SemRubricas_Black
                End If
            Else
                If _OBSMatricula Then
                    reportDocument = New P084_Registo_Individual_SemRubricas_OBS
                Else
                    reportDocument = New P084_Registo_Individual_SemRubricas
                End If
            End If


            ' The Using block disposes each report after its export, so a new document is created
            ' for every student.
            Using reportDocument

                reportDocument.Database.Tables(0).SetDataSource(dtImpressao)


                ' Both subreports, the header and the footer, take the same logo table.
                reportDocument.Subreports.Item(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                reportDocument.Subreports.Item(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)


                'Dados Aluno
                Dim Freguesia As String = ""
                Dim Concelho As String = ""

                Dim DocIdentificacao As String = ""
                Dim DataDocIdentificacao As String = ""
                Dim ArquivoIdentificacao As String = ""

                Dim ai As New InovarProfissionalDAL.DALIDENT.IdentAluno(FK_Aluno)
                If ai.Id_NaturalidadeHasValue Then
                    ' The first four characters of the parish code are used as the municipality
                    ' code; each code is mapped to an id and then to a name in the MISI tables.
                    Dim codFreguesia As String = ServicoUtil.DaCodFreguesia(CLng(Utils.VerificaCampoNuloVemDaBaseDados(ai.Id_Naturalidade, 0)))
                    Dim CodConcelho As String = Mid(codFreguesia, 1, 4)

                    Dim idFreguesia As Integer = ServicoUtil.DaIDFreguesia(codFreguesia)
                    Dim idConcelho As Integer = ServicoUtil.DaIDConcelho(CodConcelho)

                    Freguesia = (New InovarDal.DALMISI.Freguesias_Misi(idFreguesia)).Freguesia
                    Concelho = (New InovarDal.DALMISI.Concelhos_Misi(idConcelho)).Concelho
                End If

                If ai.OutroDocIdent IsNot DBNull.Value Then
                    DocIdentificacao = ai.OutroDocIdent
                End If
                If ai.Data_BiHasValue Then
                    DataDocIdentificacao = ai.Data_Bi.ToShortDateString
                End If
                If ai.Id_ArquivoHasValue Then
                    ArquivoIdentificacao = New ArquivoIdentificacao(ai.Id_Arquivo).Descr
                End If


                'Formulas
                reportDocument.Subreports(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"
                reportDocument.DataDefinition.FormulaFields.Item("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(_NomeCurso) & "'"
                reportDocument.DataDefinition.FormulaFields.Item("Nome").Text = "'" & UtilsProfissional.FazTexto(ai.Nome) & "'"
                reportDocument.DataDefinition.FormulaFields.Item("DataNascimento").Text = "'" & CStr(ai.Nascimento) & "'"


                reportDocument.DataDefinition.FormulaFields.Item("NumBI").Text = "'" & UtilsProfissional.FazTexto(DocIdentificacao) & "'"
                reportDocument.DataDefinition.FormulaFields.Item("DataEmissao").Text = "'" & DataDocIdentificacao & "'"
                reportDocument.DataDefinition.FormulaFields.Item("Arquivo").Text = "'" & UtilsProfissional.FazTexto(ArquivoIdentificacao) & "'"


                reportDocument.DataDefinition.FormulaFields.Item("NomePai").Text = "'" & UtilsProfissional.FazTexto(ai.Pai) & "'"
                reportDocument.DataDefinition.FormulaFields.Item("NomeMae").Text = "'" & UtilsProfissional.FazTexto(ai.Mae) & "'"

                reportDocument.DataDefinition.FormulaFields.Item("Freguesia").Text = "'" & UtilsProfissional.FazTexto(Freguesia) & "'"
                reportDocument.DataDefinition.FormulaFields.Item("Concelho").Text = "'" & UtilsProfissional.FazTexto(Concelho) & "'"

                reportDocument.DataDefinition.FormulaFields.Item("IdentifFCT").Text = "'" & UtilsProfissional.FazTexto(ServicoHabilitacoes.DaNomeEmpresaFCT(_IDTurma, FK_Aluno)) & "'"
                reportDocument.DataDefinition.FormulaFields.Item("DataFCT").Text = "'" & DataFCT & "'"
                reportDocument.DataDefinition.FormulaFields.Item("ClassificacaoFinalFCT").Text = "'" & ClassificacaoFinalFCT & "'"

                reportDocument.DataDefinition.FormulaFields.Item("IdentifPAT").Text = "'" & UtilsProfissional.FazTexto(ServicoHabilitacoes.DaNomeProjectoPAP(_IDTurma, FK_Aluno)) & "'"
                reportDocument.DataDefinition.FormulaFields.Item("DataPAT").Text = "'" & DataPAT & "'"
                reportDocument.DataDefinition.FormulaFields.Item("ClassificacaiFinalPAT").Text = "'" & ClassificacaiFinalPAT & "'"

                reportDocument.DataDefinition.FormulaFields.Item("ClassificacaoFinalCurso").Text = "'" & ClassificacaoFinalCurso & "'"
                reportDocument.DataDefinition.FormulaFields.Item("CargoDireccao").Text = "'" & _EscolaNomeCargoOrgaoGestao & "'"
                ' Boolean flags are written without quotes, so CStr gives True or False and the
                ' template treats them as Boolean formulas.
                reportDocument.DataDefinition.FormulaFields.Item("MostraFCT").Text = CStr(_MostraFCT) & ""
                reportDocument.DataDefinition.FormulaFields.Item("MostraPAP").Text = CStr(_MostraPAP) & ""
                reportDocument.DataDefinition.FormulaFields.Item("MostraObs").Text = CStr(_MostraObservacoes) & ""
                reportDocument.DataDefinition.FormulaFields.Item("MostraMediaFinal").Text = CStr(_MostraMedia) & ""

                ' Set only when an observations template was chosen above; ToCrystal(True) formats
                ' the text for the formula.
                If _OBSMatricula Then
                    Dim observacoesMatricula As String = New MatriculaServiceNew().GetObservacoesMatriculas_ParaReports(FK_Aluno, _IDTurma)
                    reportDocument.DataDefinition.FormulaFields("ObservacoesMatricula").Text = observacoesMatricula.ToCrystal(True)
                End If

                reportDocument.Subreports(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P084b'"
                reportDocument.Subreports(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
                reportDocument.Subreports(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
                reportDocument.Subreports(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = CStr(_MostraLicencaNosRelatorios) & ""

                ' The PDF stream is kept in memory and only merged, together with the others, in
                ' MostraResultados.
                exportedPdfAsStream = reportDocument.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
                _LPDFs.Add(exportedPdfAsStream)
            End Using

        Next
    End Sub


    ''' <summary>
    ''' Runs after the background task: an error is shown before anything else, an empty _LPDFs list
    ''' gives a warning, and otherwise every stream is merged into one PDF.
    ''' </summary>
    Private Sub MostraResultados()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If

        If _LPDFs.Count = 0 Then
            Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        End If

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        'Enviar ficheiro para o browser
        If _send Then
            ' Each branch merges the streams separately; the file is either sent to the browser as
            ' Registo_Individual.pdf or published with this session id for another handler.
            SendFile(Utils.JuntarVariosPDFsNumSo(Me, _LPDFs, False), "Registo_Individual.pdf", InovarMais.Core.Shared.DownloadContentType.pdf)
        Else
            Bus.Publish(New ImprimeRelatorio(Me.SessionId, Utils.JuntarVariosPDFsNumSo(Me, _LPDFs, False), "Registo_Individual", ".pdf", InovarMais.Core.Shared.DownloadContentType.pdf))
        End If

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Records which personal fields this report exposes, together with the report name, caller IP,
    ''' student entities and current user, as a single RGPD log entry.
    ''' </summary>
    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))
        Dim limitacoes As List(Of String) = New List(Of String) From {"Doc. Identificação",
                                                                    "Data Nascimento",
                                                                    "Nome Pai",
                                                                    "Nome Mãe",
                                                                    "Freguesia Naturalidade",
                                                                    "Concelho Naturalidade"}

        Dim listEnt As List(Of RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
        Dim listLogs As New List(Of RGPD_Log)
        Dim finalityLog As String = Me.NomeReduzidoRelatorio & "-" & Me.NomeExtensoRelatorio
        listLogs.Add(RGPD_Helper.BuildLog(_IP, finalityLog, listEnt, limitacoes, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        ' The list always holds the single log built above, which is then saved through
        ' SaveRGPDLogsAsParallel.
        If listLogs.Any Then Call InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(listLogs)
    End Sub

End Class
