' Builds the student's individual school-record report as a PDF or Word file. The report button
' asks the user for print options, then produces the document in a background task and hands it
' back on completion. Print reads the student and class from the session report context and opens
' JConfigurarP084, whose callback GeraMapa stores the chosen options in fields and starts the
' task. Imprime loads the data, fills a Crystal report and leaves a stream or an error text in
' fields. MostraResultado then reads those fields and either sends the bytes or publishes them.
' SaveRGPD logs access to the sensitive fields shown.
Imports InovarDal
Imports InovarDestaques
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.UI
Imports System.IO
Imports InovarMais.Core.Shared
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Common.Interfaces
Imports InovarServices
Imports MembershipRolesProfiles.RGPD
Imports CrystalDecisions.CrystalReports.Engine


''' <summary>
''' Each instance keeps one print's options and results in fields, so a print overwrites whatever
''' the previous one left behind.
''' </summary>
Public Class P084
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Implements IHaveDadosSensiveis


    ''' <summary>
    ''' Chooses between sending the file and publishing it. MostraResultado resets it to True after
    ''' each run, so a Print(False) affects only that one print.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Holds the bytes of the last generated file. It stays Nothing until a print finishes without
    ''' error, and the PDF property exposes it.
    ''' </summary>
    Dim _pdf As Byte()

    ''' <summary>
    ''' Both ids are taken from the session report context in Print. When the class is 0, Imprime
    ''' may fill it in from the student's enrolment.
    ''' </summary>
    Dim _IDAluno As Integer = 0
    Dim _IDTurma As Integer = 0
    ''' <summary>
    ''' Created fresh by GeraMapa. Its Formato and Extensao decide the export type and the file-name
    ''' suffix.
    ''' </summary>
    Dim _Opcoes As PrePrintDTO

    ''' <summary>
    ''' Captured once at construction. Imprime reads the lective year from this instance rather than
    ''' fetching the session again.
    ''' </summary>
    Dim mySession As SessionHelper = SessionHelper.GetFromSession()
    Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()

    Dim _IP As String = ""
    Dim _CodigoEscolaMISI As String = ""


    Private ServicoMatricula As New InovarProfissionalDAL.DAL.MatriculaService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
    Private ServicoHabilitacoes As New InovarProfissionalDAL.DAL.HabilitacaoService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoFCT As New InovarProfissionalDAL.DAL.FCTService

    ''' <summary>
    ''' Each of these flags is copied from the options window by GeraMapa before the background task
    ''' starts, and Imprime reads them later.
    ''' </summary>
    Private _MostraFCT As Boolean = False
    Private _MostraPAP As Boolean = False
    Private _MostraMediaFinal As Boolean = False
    Private _MostraOBS As Boolean = False
    Private _MediaCursoDL139 As Boolean = False
    Private _DSDisciplinasImprimir As DataSet
    Private _LetrasPretas As Boolean = False
    Private _OBSMatricula As Boolean = False


    ''' <summary>
    ''' The button caption comes from the school service, keyed by the menu name and the fixed
    ''' report code "P084"; the tooltip is fixed text.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String)
        MyBase.New()

        Me.NomeOriginalBotao = "P084"

        Me.ButtonToolTip = "Registo individual do percurso escolar (director curso)"
        Dim Bll As InovarProfissionalDAL.DAL.EscolaService = New InovarProfissionalDAL.DAL.EscolaService()
        Me.ButtonText = Bll.DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)

        ' Binds the button click to the parameterless Print below, which leaves _send at its
        ' current value.
        Me.SetActionToPrintClick(AddressOf Me.Print)

    End Sub

    ''' <summary>
    ''' The entry point for callers outside the button. It records whether to send and then runs the
    ''' same dialog flow as a click.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send

        Print()
    End Sub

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
    ''' Starts with every ReportDataNeeded value set to False and then switches on only Aluno and
    ''' Turma, so new enum values default to not needed.
    ''' </summary>
    Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Generic.Dictionary(Of ReportDataNeeded, Boolean)()

            ' Enum.GetValues returns the values as Object, hence the cast before each value is
            ' used as a key.
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                Dim report As ReportDataNeeded = CType(item, ReportDataNeeded)

                result(report) = False
            Next

            result(ReportDataNeeded.Aluno) = True
            result(ReportDataNeeded.Turma) = True

            Return result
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

    ''' <summary>
    ''' Does nothing for users whose E_INOVAR flag is set. For other users it reads the ids from the
    ''' session and shows the options dialog.
    ''' </summary>
    Private Sub Print()
        Dim mySession As SessionHelper = SessionHelper.GetFromSession()
        If Not mySession.User.E_INOVAR Then
            Dim sessao As SessionHelper = SessionHelper.GetFromSession()
            _IDAluno = sessao.Report.FK_Aluno
            _IDTurma = sessao.Report.FK_Turma
            ' A class id of 0 is allowed here; only a missing student stops the print, with a
            ' warning.
            If _IDAluno = 0 Then
                MyMsg.W("Não existe nenhum aluno para imprimir.", "Impressões")
                Exit Sub
            End If

            ' The dialog calls GeraMapa through PodeImprimir once the user confirms. Generation
            ' therefore runs only from that callback, never directly from this method.
            Dim JanelaConfigP084 As New JConfigurarP084 With {.PodeImprimir = AddressOf GeraMapa}
            JanelaConfigP084.PopulateForm(_IDTurma, _IDAluno)
            JanelaConfigP084.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Stores every option in fields, because the background task Imprime takes no arguments and
    ''' reads them from there.
    ''' </summary>
    Private Sub GeraMapa(ByVal MostraFCT As Boolean, ByVal MostraPAP As Boolean, ByVal MostraOBS As Boolean, ByVal MostraMediaFinal As Boolean, ByVal DSDisciplinasImprimir As DataSet, ByVal ImpEmWord As Boolean, ByVal MediaCursoDL139 As Boolean, LetrasPretas As Boolean, OBSMatricula As Boolean)
        Me._MostraFCT = MostraFCT
        Me._MostraPAP = MostraPAP
        Me._MostraMediaFinal = MostraMediaFinal
        Me._MostraOBS = MostraOBS
        Me._MediaCursoDL139 = MediaCursoDL139
        Me._DSDisciplinasImprimir = DSDisciplinasImprimir
        Me._LetrasPretas = LetrasPretas
        Me._OBSMatricula = OBSMatricula
        _Opcoes = New PrePrintDTO
        ' Word export gives Doc with ".doc"; any other choice gives PDF with ".pdf". Imprime sets
        ' the same extension again at export time.
        If ImpEmWord Then
            _Opcoes.Formato = DownloadContentType.Doc
            _Opcoes.Extensao = ".doc"
        Else
            _Opcoes.Formato = DownloadContentType.PDF
            _Opcoes.Extensao = ".pdf"
        End If
        ' Runs Imprime asynchronously and calls MostraResultado afterwards, which reads
        ' _ErroBarraProgresso and _Result.
        StartAsyncTask(AddressOf Imprime, AddressOf MostraResultado, 300, "", Nothing)
    End Sub


    ''' <summary>
    ''' Shared between Imprime and MostraResultado. A non-blank value means the run failed or found
    ''' no data and takes priority over any stream.
    ''' </summary>
    Dim _ErroBarraProgresso As String = ""
    Dim _Result As Stream = Nothing
    ''' <summary>
    ''' Produces the report stream in _Result or an error text. The Finally block marks the task
    ''' finished on every path, including the early exit when there is no data.
    ''' </summary>
    Private Sub Imprime()
        Dim DsRelatorio As DataTable


        Dim IDMatricula As Integer = 0
        Dim AnoLectivo As Integer = 0
        Dim IDEscola As Integer = 0
        Dim MostraNaturalidade As Boolean = False
        Dim OrdemNaturalModulos As Boolean = False
        Dim DTLogos As DataTable
        Dim NomeEscola As String = ""
        Dim LicenciadoNosRelatorios As String = ""
        Dim Empresa As String = ""
        Dim MostraLicencaNosRelatorios As Boolean = False
        Dim AnoCurricular123 As Boolean = False

        Dim Freguesia As String = ""
        Dim Concelho As String = ""
        Dim IdentifFCT As String = ""
        Dim DataFCT As String = ""
        Dim ClassificacaoFinalFCT As String = ""
        Dim IdentifPAT As String = ""
        Dim DataPAT As String = ""
        Dim ClassificacaiFinalPAT As String = ""
        Dim StrFormulaMediaFinal As String = ""

        ' All school and configuration values are read before the Try, so a failure here is not
        ' caught into _ErroBarraProgresso.
        AnoLectivo = mySession.AnoLectivoProfissional.AnoLectivoInteiro
        IDEscola = app.Escola.ID
        OrdemNaturalModulos = app.Config_profissional.ConfigOrdemNAturalModulos
        DTLogos = app.Escola_Profissional.LogotiposRelatoriosDataTable
        NomeEscola = app.Escola_Profissional.NomeImpressao
        LicenciadoNosRelatorios = app.Config_profissional.LicenciadoNosRelatorios
        Empresa = app.Config_profissional.NomeEmpresaNosRelatorios
        MostraLicencaNosRelatorios = app.Config_profissional.MostraLicencaNosRelatorios
        AnoCurricular123 = app.Config_profissional.AnoCurricular123
        ' The caller IP is stored in a field because SaveRGPD, called later in the Try, reads _IP.
        _IP = General.GetCallerIP(Me)
        _CodigoEscolaMISI = app.Escola_Profissional.CodigoMISI

        ' Cleared on each run, so MostraResultado sees only this run's error.
        _ErroBarraProgresso = ""

        Try
            ' Without a class, the enrolment lookup supplies the class at index 0 and the
            ' enrolment id at index 1 of the returned list. An empty list leaves both at 0.
            If _IDTurma = 0 Then
                Dim LDados As List(Of Integer) = ServicoMatricula.DaDadosMatriculaAluno(_IDAluno, AnoLectivo, _IDTurma)
                If LDados.Count Then
                    _IDTurma = LDados(0)
                    IDMatricula = LDados(1)
                End If
            Else
                ' With a known class, only the enrolment id is looked up.
                IDMatricula = ServicoMatricula.DaIDMatriculaAluno(_IDAluno, _IDTurma, "")
            End If

            Dim ident As New InovarProfissionalDAL.DALIDENT.IdentAluno(_IDAluno)

            ' The student's name and process number come from IdentAluno and are passed along with
            ' the options chosen in the dialog.
            DsRelatorio = ServicoImpressoes.ImprimirRegistoIndividual(_IDAluno, ident.Nome, ident.NumeroProcesso, _IDTurma, IDEscola, 3, OrdemNaturalModulos, AnoCurricular123, _CodigoEscolaMISI, _DSDisciplinasImprimir)

            ' An empty table sets the error text and exits before any logging or report building,
            ' so no RGPD log is written for an empty print.
            If DsRelatorio.Rows.Count = 0 Then
                _ErroBarraProgresso = "Não existem Dados para imprimir."
                Exit Sub
            End If

            ' Logged only once report rows exist, for this single student.
            SaveRGPD(New List(Of Integer) From {_IDAluno})

            ' Loads the qualification record by enrolment id. When no record exists, IsNew is true
            ' and the FCT, PAP and final-average texts stay empty.
            Dim dadosHab As New DAL.Habilitacao(Habilitacao.Columns.Fk_Matricula, IDMatricula)
            If Not dadosHab.IsNew Then
                If dadosHab.FctHasValue Then

                    ' The grade text is split on the comma. For example, "14,5" gives "14" and
                    ' "5", each passed to PorExtenso2 and joined with " vírgula ". A value without
                    ' a comma converts as one part, and three or more parts leave the spelled-out
                    ' text empty.
                    Dim aux4() As String = Split(dadosHab.Fct, ",")
                    Dim fct2 As String = ""
                    If aux4.Length = 1 Then
                        fct2 = ServicoUtil.PorExtenso2(aux4(0))
                    ElseIf aux4.Length = 2 Then
                        fct2 = ServicoUtil.PorExtenso2(aux4(0)) & " vírgula " & ServicoUtil.PorExtenso2(aux4(1))
                    End If
                    ' The final form is the raw value followed by the spelled-out text in
                    ' parentheses, e.g. "14,5( … )".
                    ClassificacaoFinalFCT = dadosHab.Fct & "( " & fct2 & " )"

                    ' The FCT date is looked up only when an FCT grade exists; otherwise DataFCT
                    ' stays empty.
                    DataFCT = ServicoFCT.DaDataClassificacaoFinalFCT(IDEscola, _IDAluno, _IDTurma)
                End If

                ' PAP uses the same split and spell-out pattern as FCT, and its date comes from
                ' the qualification service.
                If dadosHab.PapHasValue Then
                    Dim aux3() As String = Split(dadosHab.Pap, ",")
                    Dim pap2 As String = ""
                    If aux3.Length = 1 Then
                        pap2 = ServicoUtil.PorExtenso2(aux3(0))
                    ElseIf aux3.Length = 2 Then
                        pap2 = ServicoUtil.PorExtenso2(aux3(0)) & " vírgula " & ServicoUtil.PorExtenso2(aux3(1))
                    End If

                    ClassificacaiFinalPAT = dadosHab.Pap & "( " & pap2 & " )"
                    DataPAT = ServicoHabilitacoes.DaDataNotaPAPAlunoTurma(_IDAluno, _IDTurma)
                End If

                ' The dialog option selects which course average fills ClassificacaoFinalCurso:
                ' MediaCurso_DecLei139 when set, MediaCurso otherwise. If the chosen one has no
                ' value, the text stays empty.
                If _MediaCursoDL139 Then
                    If dadosHab.MediaCurso_DecLei139HasValue Then
                        Dim aux() As String = Split(dadosHab.MediaCurso_DecLei139, ",")
                        Dim media2 As String = ""
                        If aux.Length = 1 Then
                            media2 = ServicoUtil.PorExtenso2(aux(0))
                        ElseIf aux.Length = 2 Then
                            media2 = ServicoUtil.PorExtenso2(aux(0)) & " vírgula " & ServicoUtil.PorExtenso2(aux(1))
                        End If
                        StrFormulaMediaFinal = dadosHab.MediaCurso_DecLei139 & "( " & media2 & " )"
                    End If
                Else
                    If dadosHab.MediaCursoHasValue Then
                        Dim aux() As String = Split(dadosHab.MediaCurso, ",")
                        Dim media As String = ""
                        If aux.Length = 1 Then
                            media = ServicoUtil.PorExtenso2(aux(0))
                        ElseIf aux.Length = 2 Then
                            media = ServicoUtil.PorExtenso2(aux(0)) & " vírgula " & ServicoUtil.PorExtenso2(aux(1))
                        End If
                        StrFormulaMediaFinal = dadosHab.MediaCurso & "( " & media & " )"
                    End If
                End If

            End If


            ' The subject list is wrapped in a DataSet so that Select can be used to match report
            ' rows by subject name.
            Dim dsDisciplinas As New DataSet
            dsDisciplinas.Tables.Add(ServicoHabilitacoes.DaListaDisciplinasHabilitacoesDataTable(_IDTurma, _IDAluno, IDEscola, _CodigoEscolaMISI, ""))

            'Atribui FCT
            For Each DR As DataRow In DsRelatorio.Rows

                ' Matches on the subject's full name, doubling single quotes so that a name
                ' containing an apostrophe remains a valid filter literal.
                Dim drs() As DataRow = dsDisciplinas.Tables(0).Select("NomeExtenso = '" & CStr(DR("Disciplina")).Replace("'", "''") & "'")
                For Each row As DataRow In drs

                    ' For the subject with key 323, the cell gets the FCT text built above. For
                    ' other subjects, a non-zero grade becomes the grade followed by its
                    ' spelled-out form, and a zero grade leaves the cell unchanged.
                    If CType(row("PK_Disciplina"), Integer) = 323 Then
                        DR("ClassificacaoFinal") = ClassificacaoFinalFCT
                        DR.AcceptChanges()
                    ElseIf CType(row("ClassificacaoFinal"), Double) <> 0 Then
                        ' AcceptChanges after each write marks the row unchanged; the report binds
                        ' the table regardless.
                        DR("ClassificacaoFinal") = row("ClassificacaoFinal") & "( " & ServicoUtil.PorExtenso2(row("ClassificacaoFinal")) & " )"
                        DR.AcceptChanges()
                    End If

                Next
            Next

            Dim Curso As String = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)

            Dim doc As ReportDocument = Nothing

            ' Four report layouts cover the two options. LetrasPretas chooses the Black variants,
            ' and OBSMatricula chooses the variants that have an observations field.
            If _LetrasPretas Then
                If _OBSMatricula Then
                    doc = New P084_Registo_Individual_SemRubricas_Black_OBS
                Else
                    doc = New P084_Registo_Individual_SemRubricas_Black
                End If
            Else
                If _OBSMatricula Then
                    doc = New P084_Registo_Individual_SemRubricas_OBS()
                Else
                    doc = New P084_Registo_Individual_SemRubricas
                End If
            End If

            ' Disposes the Crystal document once the stream has been exported, whichever layout
            ' was chosen.
            Using doc
                ' Parish and municipality stay empty when no birthplace is set.
                If ident.Id_NaturalidadeHasValue Then
                    Dim codigoFreguesia As String = ServicoUtil.DaCodFreguesia(Utils.VerificaCampoNuloVemDaBaseDados(ident.Id_Naturalidade, 0))
                    ' The municipality code is the first four characters of the parish code.
                    Dim codigoconcelho As String = Mid(codigoFreguesia, 1, 4)

                    Freguesia = (New DALMISI.Freguesias_Misi(ServicoUtil.DaIDFreguesia(codigoFreguesia))).Freguesia
                    Concelho = (New DALMISI.Concelhos_Misi(ServicoUtil.DaIDConcelho(codigoconcelho))).Concelho
                End If
                Dim NumeroDocIdent As String = ""
                Dim DataEmissao As String = ""
                Dim Arquivo As String = ""
                ' Identity-document number, issue date and archive are each left empty when the
                ' student record has no value for them.
                If ident.OutroDocIdent IsNot DBNull.Value Then
                    NumeroDocIdent = ident.OutroDocIdent
                End If
                If ident.Data_BiHasValue Then
                    DataEmissao = ident.Data_Bi.ToShortDateString
                End If
                If ident.Id_ArquivoHasValue Then
                    Arquivo = (New DAL.ArquivoIdentificacao(ident.Id_Arquivo)).Descr
                End If

                ' The main report receives the rows built above, and both subreports receive the
                ' logo table.
                doc.Database.Tables(0).SetDataSource(DsRelatorio)
                doc.Subreports(0).Database.Tables(0).SetDataSource(DTLogos)
                doc.Subreports(1).Database.Tables(0).SetDataSource(DTLogos)
                ' Text fields are wrapped in single quotes so Crystal treats them as string
                ' literals. Names go through FazTexto first.
                doc.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(NomeEscola) & "'"
                doc.DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(Curso) & "'"
                doc.DataDefinition.FormulaFields("Nome").Text = "'" & UtilsProfissional.FazTexto(ident.Nome) & "'"
                doc.DataDefinition.FormulaFields("DataNascimento").Text = "'" & ident.Nascimento & "'"
                doc.DataDefinition.FormulaFields("NumBI").Text = "'" & NumeroDocIdent & "'"
                doc.DataDefinition.FormulaFields("DataEmissao").Text = "'" & DataEmissao & "'"
                doc.DataDefinition.FormulaFields("Arquivo").Text = "'" & Arquivo & "'"
                doc.DataDefinition.FormulaFields("NomePai").Text = "'" & UtilsProfissional.FazTexto(ident.Pai) & "'"
                doc.DataDefinition.FormulaFields("NomeMae").Text = "'" & UtilsProfissional.FazTexto(ident.Mae) & "'"
                doc.DataDefinition.FormulaFields("Freguesia").Text = "'" & UtilsProfissional.FazTexto(Freguesia) & "'"
                doc.DataDefinition.FormulaFields("Concelho").Text = "'" & UtilsProfissional.FazTexto(Concelho) & "'"
                doc.DataDefinition.FormulaFields("IdentifFCT").Text = "'" & UtilsProfissional.FazTexto(ServicoHabilitacoes.DaNomeEmpresaFCT(_IDTurma, _IDAluno)) & "'"
                doc.DataDefinition.FormulaFields("DataFCT").Text = "'" & DataFCT & "'"
                doc.DataDefinition.FormulaFields("ClassificacaoFinalFCT").Text = "'" & ClassificacaoFinalFCT & "'"
                doc.DataDefinition.FormulaFields("IdentifPAT").Text = "'" & UtilsProfissional.FazTexto(ServicoHabilitacoes.DaNomeProjectoPAP(_IDTurma, _IDAluno)) & "'"
                doc.DataDefinition.FormulaFields("DataPAT").Text = "'" & DataPAT & "'"
                doc.DataDefinition.FormulaFields("ClassificacaiFinalPAT").Text = "'" & ClassificacaiFinalPAT & "'"
                doc.DataDefinition.FormulaFields("ClassificacaoFinalCurso").Text = "'" & StrFormulaMediaFinal & "'"
                doc.DataDefinition.FormulaFields("CargoDireccao").Text = "'" & app.Escola.TipoOrgaoGestao & "'"
                ' Boolean flags are concatenated without quotes, giving True or False as formula
                ' text.
                doc.DataDefinition.FormulaFields("MostraFCT").Text = "" & _MostraFCT & ""
                doc.DataDefinition.FormulaFields("MostraPAP").Text = "" & _MostraPAP & ""
                doc.DataDefinition.FormulaFields("MostraObs").Text = "" & _MostraOBS & ""
                doc.DataDefinition.FormulaFields("MostraMediaFinal").Text = "" & _MostraMediaFinal & ""
                ' Only the OBS layouts define ObservacoesMatricula, so the field is set only when
                ' that option chose one of them.
                If _OBSMatricula Then
                    Dim Servico As New MatriculaServiceNew
                    Dim ObservacoesAluno As String = Servico.GetObservacoesMatriculas_ParaReports(_IDAluno, _IDTurma)

                    doc.DataDefinition.FormulaFields("ObservacoesMatricula").Text = ObservacoesAluno.ToCrystal(True)
                End If

                ' Subreport 1 carries the model label and the licensing text from configuration.
                doc.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P084'"
                doc.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(LicenciadoNosRelatorios) & "'"
                doc.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(Empresa) & "'"
                doc.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & MostraLicencaNosRelatorios & ""

                ' Export follows the format chosen in GeraMapa, and the extension is set to match
                ' it.
                If _Opcoes.Formato = DownloadContentType.Doc Then
                    _Opcoes.Extensao = ".doc"
                    _Result = doc.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.WordForWindows)
                Else
                    _Opcoes.Extensao = ".pdf"
                    _Result = doc.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat)
                End If

            End Using

        Catch ex As Exception
            ' Any failure becomes the full exception text, which MostraResultado shows instead of
            ' a file.
            _ErroBarraProgresso = ex.ToString()
        Finally
            ' Runs even after the early exit, so the completion callback always fires.
            SetAsyncTaskAsFinished()
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the background task. An error is shown first; a missing stream gives the no-data
    ''' warning; otherwise the file is kept in PDF and sent as Registo_Individual.pdf or .doc, or
    ''' without send published with ImprimeRelatorio.
    ''' </summary>
    Private Sub MostraResultado()
        ' Blank-only error text counts as no error because of Trim.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If
        If _Result Is Nothing Then
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        End If
        ' The bytes are kept in _pdf so the PDF property can return them after the run.
        _pdf = _Result.ToByteArray
        If _send Then SendFile(_pdf, "Registo_Individual{0}".FormatWith(_Opcoes.Extensao), _Opcoes.Formato) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Registo_Individual", _Opcoes.Extensao, _Opcoes.Formato))
        ' Restores the default so a later click sends the file even after a Print(False).
        _send = True

    End Sub

    ''' <summary>
    ''' Writes one RGPD log entry covering the given students, listing the sensitive fields the
    ''' report prints.
    ''' </summary>
    Private Sub SaveRGPD(ByVal LFKAlunos As List(Of Integer))
        Dim LCampos As List(Of String)
        ' These labels name the personal data placed into the report's formula fields in Imprime.
        LCampos = {"Doc. Identificação", "Data Nascimento", "Nome Pai", "Nome Mãe", "Freguesia Naturalidade", "Concelho Naturalidade"}.ToList()

        Dim Entidades As List(Of RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
        Dim LLOGS As New List(Of RGPD_Log)

        Dim IPAddress As String = _IP
        ' The operation is recorded as button caption, a hyphen, then tooltip.
        Dim TipoOperacao As String = NomeReduzidoRelatorio & "-" & NomeExtensoRelatorio

        LLOGS.Add(RGPD_Helper.BuildLog(IPAddress, TipoOperacao, Entidades, LCampos, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        ' The list always holds the single entry added above, so the save always runs.
        If LLOGS.Any Then InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(LLOGS)
    End Sub
End Class
