' Builds a printable diploma for each selected student with Crystal Reports. Each page is filled
' with the student's identity data, the course average from the enrolment's Habilitacao record,
' the completion year and date, and school data. A click runs the parameterless Print, which
' checks the session selection and opens a JEscolherDadosP032 dialog whose PodeImprimir callback
' is GeraMapa. GeraMapa runs PrintAll on an ASyncTask and then Finish. PrintAll chooses PrintOne
' or PrintOne2022 for each enrolment and logs the students that printed through SaveRGPD. A shared
' MyDTO carries the skipped students to Finish, which warns about them and stores the published
' bytes in _pdf.
Imports System.Runtime.CompilerServices
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALIDENT
Imports InovarMais.Core
Imports Relatorios.Common
Imports ServiceStack
Imports Gizmox.WebGUI.Forms
Imports SubSonic
Imports InovarMais.Core.Extensions
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions

''' <summary>
''' Diploma
''' </summary>
Public Class P032

    Inherits ButtonReport_Profissional

    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Passed to Publish in Finish; only the Print(Boolean) overload changes it, so a plain button
    ''' click publishes with True.
    ''' </summary>
    Private _send As Boolean = True


    ''' <summary>
    ''' Holds the bytes returned by Publish in the last Finish that reached it, and stays Nothing
    ''' until then; the PDF property returns it.
    ''' </summary>
    Private _pdf As Byte()

    ''' <summary>
    ''' Private class to differentiate DTOs
    ''' </summary>
    ''' <remarks></remarks>
    Private Class MyDTO

        ''' <summary>
        ''' Filled by PrintOne and PrintOne2022 with "process number - name" entries for students
        ''' that have no usable average; Finish reads it to pick the warning.
        ''' </summary>
        Property AlunosSemMedia As List(Of String)

        Public Property dtoReport As DTOReport

        Public Sub New()
            AlunosSemMedia = New List(Of String)()
            dtoReport = New DTOReport()
        End Sub

        ''' <summary>
        ''' Used by GeraMapa to wrap a DTOReport that carries the dialog's PrePrintDTO, so
        ''' AlunosSemMedia starts empty for each run.
        ''' </summary>
        Public Sub New(dto As DTOReport)
            AlunosSemMedia = New List(Of String)()
            dtoReport = dto
        End Sub

    End Class

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Sub New(nomeMenu As String)
        ' Set before ButtonText because DevolveNomeRelatorioComCertificado receives it as two of
        ' its arguments.
        NomeOriginalBotao = "P032"

        ButtonToolTip = "Diploma"
        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)

        ' A click therefore runs the private parameterless Print, which validates the selection
        ' and opens the choice dialog.
        SetActionToPrintClick(AddressOf Print)

    End Sub

    ''' <summary>
    ''' Entry point for IAmReportButton callers: the flag is stored before printing starts, so that
    ''' Finish passes it to Publish after the asynchronous run ends.
    ''' </summary>
    Public Overloads Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Built fresh on each read: every ReportDataNeeded value starts False and only Aluno is
    ''' switched on; setting Turma to False repeats the default.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get

            Dim Needs As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each dataNeed As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                Needs(dataNeed) = False
            Next

            Needs(ReportDataNeeded.Aluno) = True
            Needs(ReportDataNeeded.Turma) = False

            Return Needs

        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' The only level returned is Profissional.
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Metodo principal de impressão
    ''' </summary>
    ''' <remarks></remarks>
    Private Overloads Sub Print()

        ' The whole flow runs only for users whose E_GALMELIO is False. For everyone else the
        ' click does nothing.
        If SessionHelper.GetFromSession.User.E_INOVAR = False Then

            ' Both checks read the session's Report selection; a missing class, or no enrolments
            ' and no single student, shows a warning and returns before the dialog opens.
            Dim sh As SessionHelper = SessionHelper.GetFromSession

            If sh.Report.FK_Turma = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
                Exit Sub
            End If

            ' A single current student (FK_Aluno) is enough even when Matriculas is empty;
            ' PrintAll then adds that student.
            If sh.Report.Matriculas.Count = 0 AndAlso sh.Report.FK_Aluno = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                Exit Sub
            End If

            ' The administrator flag fills two of PopulateForm's arguments, next to the selected
            ' class id.
            Dim IsAdmin As Boolean = sh.User.E_Administrador

            ' Nothing prints unless the dialog invokes GeraMapa through PodeImprimir with the
            ' chosen options.
            Dim frm As New JEscolherDadosP032 With {
                .PodeImprimir = AddressOf GeraMapa
            }
            frm.PopulateForm(0, IsAdmin, IsAdmin, False, False, True, True, sh.Report.FK_Turma, True)
            frm.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Callback from the dialog: the five values it receives are passed unchanged to PrintAll, and
    ''' Finish gets the same MyDTO once PrintAll returns.
    ''' </summary>
    Private Sub GeraMapa(ByVal data As PrePrintDTO, ByVal MediaCursoDL139 As Boolean, ByVal ComModulosMasSemAsNotas As Boolean, ByVal NovoModeloImpresso As Boolean, ByVal NovoModeloPAFC As Boolean)

        Dim myDto = New MyDTO(New DTOReport With {.PrePrintConfis = data})

        ' Let's create an asynchronous process
        Dim waitDlg As New ASyncTask(300, "", Nothing)

        ' Start the asynchronous prcess, with a wait dialog
        waitDlg.Run(Sub() PrintAll(myDto, MediaCursoDL139, ComModulosMasSemAsNotas, NovoModeloImpresso, NovoModeloPAFC), Sub() Finish(myDto))

    End Sub

    Private Sub PrintAll(myDto As MyDTO, MediaCursoDL139 As Boolean, ComModulosMasSemAsNotas As Boolean, NovoModeloImpresso As Boolean, NovoModeloPAFC As Boolean)

        Dim dtoReportForm As DTOReport = myDto.dtoReport
        ' The session and class id are read from the DTOReport; the SessionHelper.GetFromSession
        ' call on the next line has its result discarded.
        Dim sess As SessionHelper = dtoReportForm.MySession

        SessionHelper.GetFromSession()

        Dim idTurma = dtoReportForm.MySession.Report.FK_Turma

        Dim SCurso As New CursoService
        ' Course id, name and decree text are looked up once from the class and reused for every
        ' student in the loop.
        Dim idCurso = SCurso.DaIDCursoPelaTurma(idTurma)
        Dim nomeCurso = SCurso.DaNomeCursoPelaTurma(idTurma)
        Dim portariaCurso = SCurso.DaPortariaCursoPelaTurma(idTurma, 0)

        ' Keyed by enrolment id with the student id as value; the edits below act on the
        ' dictionary object returned by Matriculas.
        Dim alunosDictionary = sess.Report.Matriculas

        ' Se so estiver selecionado um... tiro o aluno 0
        If alunosDictionary.Count = 1 Then
            ' Example: a selection holding only {0 -> x} is replaced by {FK_Matricula ->
            ' FK_Aluno}; a single entry with any other key is left unchanged.
            If alunosDictionary.ContainsKey(0) Then
                alunosDictionary.Clear()
                alunosDictionary.Item(sess.Report.FK_Matricula) = sess.Report.FK_Aluno
            End If
        Else
            ' With zero or several entries, the current FK_Matricula/FK_Aluno pair is added or
            ' overwritten, so an empty selection still prints the current student.
            alunosDictionary.Item(sess.Report.FK_Matricula) = sess.Report.FK_Aluno
        End If

        Dim AlunosOK As New List(Of Integer)

        ' ModeloWordAPartir2022 chooses the layout for every student; only students whose print
        ' returns True are collected for the RGPD log.
        For Each kvp In alunosDictionary
            If myDto.dtoReport.PrePrintConfis.ModeloWordAPartir2022 Then
                If PrintOne2022(myDto, idTurma, kvp.Value, kvp.Key, MediaCursoDL139, ComModulosMasSemAsNotas, NovoModeloImpresso, NovoModeloPAFC, idCurso, nomeCurso, portariaCurso) Then
                    AlunosOK.Add(kvp.Value)
                End If
            Else
                If PrintOne(myDto, idTurma, kvp.Value, kvp.Key, MediaCursoDL139, ComModulosMasSemAsNotas, NovoModeloImpresso, NovoModeloPAFC, idCurso, nomeCurso, portariaCurso) Then
                    AlunosOK.Add(kvp.Value)
                End If
            End If
        Next

        ' One log call after the loop covers every student that printed, and none of the skipped
        ' ones.
        SaveRGPD(AlunosOK)

    End Sub

    ''' <summary>
    ''' Handles the older layouts. It returns False and records the student when the enrolment has
    ''' no Habilitacao or the chosen average is missing or 0; otherwise it fills one report and
    ''' appends it with AddPage.
    ''' </summary>
    Private Function PrintOne(myDto As MyDTO, idTurma As Integer, idAluno As Integer, idMatricula As Integer, MediaCursoDL139 As Boolean, ComModulosMasSemAsNotas As Boolean, NovoModeloImpresso As Boolean,
                              NovoModeloPAFC As Boolean, idCurso As Integer, nomeCurso As String, portariaCurso As String) As Boolean

        Dim dtoReportForm As DTOReport = myDto.dtoReport
        Dim sess As SessionHelper = dtoReportForm.MySession

        Dim MyApp As ApplicationHelper = dtoReportForm.MyApp
        Dim TipoImpressao As PrePrintDTO = dtoReportForm.PrePrintConfis

        Dim SUtil As New UtilService
        Dim SMatricula As New MatriculaService
        Dim SCurso As New CursoService
        Dim STurma As New TurmaService


        Dim daluno As New IdentAluno(idAluno)

        Dim nome As String = ""
        Dim NumDoctIdent As String = ""
        Dim TipoDoctIdent As String = ""
        Dim EmitidoPor As String = ""
        Dim DataBI As String = ""
        Dim ValidadeBI As String = ""
        Dim DataEms As String = ""
        Dim matric As String = ""

        Dim ComModulos As Boolean = TipoImpressao.CargaModulos
        Dim ComDigitosCC As Boolean = TipoImpressao.ComDigitosCC


        nome = daluno.Nome
        If daluno.Id_TipoDocIdentHasValue Then
            TipoDoctIdent = SUtil.DaTipoIdentificacao(daluno.Id_TipoDocIdent, False)
        End If
        ' The document number is taken only when OutroDocIdent is not DBNull.
        If daluno.OutroDocIdent IsNot DBNull.Value Then
            NumDoctIdent = daluno.OutroDocIdent
        End If

        ' With ComDigitosCC off and a document type id of 5, the number is passed through
        ' TryGetBIFromCC before printing.
        If Not ComDigitosCC AndAlso daluno.Id_TipoDocIdentHasValue AndAlso daluno.Id_TipoDocIdent = 5 Then
            NumDoctIdent = NumDoctIdent.TryGetBIFromCC()
        End If

        ' The trailing comma belongs to the printed sentence and is added even when the number is
        ' empty.
        NumDoctIdent &= ","

        If daluno.Data_BiHasValue Then
            DataBI = daluno.Data_Bi.ToShortDateString
        End If

        If TipoImpressao.ComDataValidadeDocIdent AndAlso daluno.ValidadeDocIdentHasValue Then
            ' The text starts with a space and ends with a comma because it goes straight into the
            ' sentence; it stays empty when the option is off or no date is stored.
            ValidadeBI = String.Concat(" com a data de validade de ", daluno.ValidadeDocIdent.ToShortDateString, ",")
        End If
        If daluno.Id_ArquivoHasValue Then
            Dim local As String = New ArquivoIdentificacao(daluno.Id_Arquivo).Descr
        End If

        Dim mediaDezenaFinal As String = ""

        Dim array As String() = Nothing

        ' ter4 stays True only when a Habilitacao exists and the selected average has a nonzero
        ' value.
        Dim ter4 As Boolean = True

        ' Today's date is the default for the printed date; DataCartaCurso replaces it when that
        ' field is set.
        Dim DD As Integer = Date.Now.Day
        Dim MM As Integer = Date.Now.Month
        Dim AA As Integer = Date.Now.Year

        Dim NumDoctE As String = ""
        Dim pasta As String = ""
        Dim lv As String = ""
        Dim fl As String = ""


        Dim anoconc As String = ""

        ' Loads the Habilitacao row for the enrolment; IsNew means no row was found, and the
        ' student is then skipped.
        Dim habil As New Habilitacao(Habilitacao.Columns.Fk_Matricula, idMatricula)

        If Not habil.IsNew Then


            ' MediaCursoDL139 selects which stored average is used for the check and for the
            ' printed text.
            If MediaCursoDL139 Then
                If habil.MediaCurso_DecLei139HasValue Then
                    ' A zero average clears ter4, but the text below is still built; it is
                    ' discarded once the student is rejected.
                    If habil.MediaCurso_DecLei139 = 0 Then
                        ter4 = False
                    End If

                    ' The value's string form is split on a comma, or on a dot if there is none,
                    ' so the whole and decimal parts are spelled separately; 14,5 gives
                    ' PorExtenso2 of 14 and of 5 joined by " vírgula ", and 14 gives one part.
                    If InStr(habil.MediaCurso_DecLei139.ToString, ",", CompareMethod.Text) Then
                        array = Split(habil.MediaCurso_DecLei139, ",")
                    Else
                        array = Split(habil.MediaCurso_DecLei139, ".")
                    End If

                    If array.Length = 1 Then
                        mediaDezenaFinal = habil.MediaCurso_DecLei139 & " (" & SUtil.PorExtenso2(habil.MediaCurso_DecLei139) & ")"
                    Else
                        mediaDezenaFinal = habil.MediaCurso_DecLei139 & " (" & SUtil.PorExtenso2(array(0)) & " vírgula " & SUtil.PorExtenso2(array(1)) & ")"
                    End If
                Else
                    ter4 = False
                End If
            Else
                If habil.MediaCursoHasValue Then
                    If habil.MediaCurso = 0 Then
                        ter4 = False
                    End If
                    ' Same spelling-out as the branch above, applied to MediaCurso.
                    If InStr(habil.MediaCurso.ToString, ",", CompareMethod.Text) Then
                        array = Split(habil.MediaCurso, ",")
                    Else
                        array = Split(habil.MediaCurso, ".")
                    End If
                    If array.Length = 1 Then
                        mediaDezenaFinal = habil.MediaCurso & " (" & SUtil.PorExtenso2(habil.MediaCurso) & ")"
                    Else
                        mediaDezenaFinal = habil.MediaCurso & " (" & SUtil.PorExtenso2(array(0)) & " vírgula " & SUtil.PorExtenso2(array(1)) & ")"
                    End If
                Else
                    ter4 = False
                End If
            End If


            ' Book and page of the record; they are printed only by the newer layouts, as the
            ' "Livro de Termos" line.
            If habil.TermoLivro IsNot DBNull.Value Then
                pasta = habil.TermoLivro
            End If
            If habil.TermoFolha IsNot DBNull.Value Then
                fl = habil.TermoFolha
            End If

            ' Example: a stored year of 2021 becomes "2021/2022".
            If habil.AnoLectivoConclusao <> "" Then
                anoconc = habil.AnoLectivoConclusao & "/" & (CInt(habil.AnoLectivoConclusao) + 1)
            End If

            If habil.DataCartaCursoHasValue Then
                DD = habil.DataCartaCurso.Day
                MM = habil.DataCartaCurso.Month
                AA = habil.DataCartaCurso.Year
            End If

        Else
            ter4 = False
        End If

        If Not ter4 Then
            ' The student is reported later by Finish, using the process number and name.
            myDto.AlunosSemMedia.Add(String.Format("{0} - {1}", daluno.NumeroProcesso, daluno.Nome))
            Return False
        Else

            ' Without a stored completion year, the class's start and end years from TurmaService
            ' are printed.
            If anoconc = "" Then
                anoconc = STurma.DaAnoInicioFimCurso(idTurma)

            End If

            ' The base layout is created first and disposed when a newer one is chosen;
            ' NovoModeloPAFC is tested last, so it wins when both flags are set.
            Dim repOne As CrystalDecisions.CrystalReports.Engine.ReportDocument = New P032_Diploma

            If NovoModeloImpresso Then
                repOne.Dispose()
                repOne = New P032_N_Diploma

            End If


            If NovoModeloPAFC Then
                repOne.Dispose()
                repOne = New P032_N_2020_Diploma

            End If

            ' Using disposes whichever layout ended in repOne after its page has been added.
            Using repOne

                ' Carrega Logo do relatório
                repOne.Database.Tables(0).SetDataSource(MyApp.Escola_Profissional.LogotiposRelatoriosDataTable)

                ' Carrega dados da Escola
                repOne.DataDefinition.FormulaFields("Escola").Text = String.Concat("'", UtilsProfissional.FazTexto(MyApp.Escola_Profissional.NomeImpressao), "'")
                ' Each formula is set as a single-quoted Crystal string literal; database text
                ' passes through FazTexto first, while the built strings NumDoctIdent, ValidadeBI,
                ' anoconc and the average text go in as they are.
                repOne.DataDefinition.FormulaFields("Titular_Orgao_Admn").Text = String.Concat("'", UtilsProfissional.FazTexto(MyApp.Escola.NomeOrgaoGestao), "'")
                repOne.DataDefinition.FormulaFields("Cargo_Titular_Orgao_Admn").Text = String.Concat("'", UtilsProfissional.FazTexto(MyApp.Escola.TipoOrgaoGestao), "'")

                ' Carrega dados do Aluno
                repOne.DataDefinition.FormulaFields("Aluno").Text = String.Concat("'", UtilsProfissional.FazTexto(nome), "'")

                ' Carrega Dados para imprensão do diploma
                repOne.DataDefinition.FormulaFields("Doc_Aluno").Text = String.Concat("'", UtilsProfissional.FazTexto(TipoDoctIdent), "'")
                repOne.DataDefinition.FormulaFields("Num_Doc_Aluno").Text = String.Concat("'", NumDoctIdent, "'")
                repOne.DataDefinition.FormulaFields("ValidadeBI").Text = String.Concat("'", ValidadeBI, "'")
                repOne.DataDefinition.FormulaFields("Ano_Conclusao").Text = String.Concat("'", anoconc, "'")

                repOne.DataDefinition.FormulaFields("Curso").Text = String.Concat("'", UtilsProfissional.FazTexto(nomeCurso), "'")
                repOne.DataDefinition.FormulaFields("PortariaCurso").Text = String.Concat("'", UtilsProfissional.FazTexto(portariaCurso), "'")
                ' The course name also fills SaidaProfissional.
                repOne.DataDefinition.FormulaFields("SaidaProfissional").Text = String.Concat("'", UtilsProfissional.FazTexto(nomeCurso), "'")
                repOne.DataDefinition.FormulaFields("Classif_Final").Text = String.Concat("'", mediaDezenaFinal, "'")

                repOne.DataDefinition.FormulaFields("Localidade").Text = String.Concat("'", UtilsProfissional.FazTexto(MyApp.Escola_Profissional.EscolaConcelhoFreguesiaImprimir), "'")

                ' Day and year are printed as numbers, and the month is printed as the name
                ' returned by DaNomeMes.
                repOne.DataDefinition.FormulaFields("Dia").Text = String.Concat("'", DD, "'")
                repOne.DataDefinition.FormulaFields("Mes").Text = String.Concat("'", UtilService.DaNomeMes(MM, False, True), "'")
                repOne.DataDefinition.FormulaFields("Ano").Text = String.Concat("'", AA, "'")

                ' Peço Cargo dos senhores reponsaveis
                repOne.DataDefinition.FormulaFields("CargoDireccao").Text = String.Concat("'", MyApp.Escola.TipoOrgaoGestao, "'")
                repOne.DataDefinition.FormulaFields("CargoServicosAdministrativos").Text = String.Concat("'", MyApp.Escola.TipoChefeServicosAdministrativos, "'")

                If NovoModeloImpresso OrElse NovoModeloPAFC Then
                    ' The book line is set only when both book and page are neither blank nor "0"
                    ' after trimming; otherwise the formula keeps the layout's own text.
                    If Not {"", "0"}.Contains(Trim(pasta)) AndAlso Not {"", "0"}.Contains(Trim(fl)) Then
                        repOne.DataDefinition.FormulaFields("LivroTermos").Text = String.Concat("'Consta do Livro de Termos nº ", pasta, ", fls. ", fl, ".'")
                    End If
                End If

                If NovoModeloPAFC Then
                    ' Area of training for the course, printed as "Item1 - Item2" through
                    ' ToCrystal; only the PAFC layout sets it.
                    Dim itemAreaFormacao = InovarServices.Profissional.RelatoriosHelper.GetAreaFormacao(idCurso)

                    Dim AreaEducForm As String = $"{itemAreaFormacao.Item1} - {itemAreaFormacao.Item2}"

                    repOne.DataDefinition.FormulaFields("AreaEducForm").Text = AreaEducForm.ToCrystal(True)
                End If

                ' Each student becomes one page named after the short report name and the process
                ' number; Finish publishes all pages together.
                AddPage(repOne, TipoImpressao.Formato, String.Format("{0}_{1}", NomeReduzidoRelatorio, daluno.NumeroProcesso))

            End Using

            Return True
        End If

    End Function

    ''' <summary>
    ''' Applies the same skip rules as PrintOne, but fills the single 2022 layout with typed
    ''' formulas, resized logos, a QR code and the diploma codes stored on the Habilitacao record.
    ''' </summary>
    Private Function PrintOne2022(myDto As MyDTO, idTurma As Integer, idAluno As Integer, idMatricula As Integer, MediaCursoDL139 As Boolean, ComModulosMasSemAsNotas As Boolean, NovoModeloImpresso As Boolean,
                              NovoModeloPAFC As Boolean, idCurso As Integer, nomeCurso As String, portariaCurso As String) As Boolean

        Dim dtoReportForm As DTOReport = myDto.dtoReport
        Dim sess As SessionHelper = dtoReportForm.MySession

        Dim MyApp As ApplicationHelper = dtoReportForm.MyApp
        Dim TipoImpressao As PrePrintDTO = dtoReportForm.PrePrintConfis

        Dim SUtil As New UtilService
        Dim SMatricula As New MatriculaService
        Dim SCurso As New CursoService
        Dim STurma As New TurmaService


        Dim daluno As New IdentAluno(idAluno)

        Dim nome As String = ""
        Dim NumDoctIdent As String = ""
        Dim TipoDoctIdent As String = ""
        Dim EmitidoPor As String = ""
        Dim DataBI As String = ""
        Dim ValidadeBI As String = ""
        Dim DataEms As String = ""
        Dim matric As String = ""

        Dim ComModulos As Boolean = TipoImpressao.CargaModulos
        Dim ComDigitosCC As Boolean = TipoImpressao.ComDigitosCC


        nome = daluno.Nome
        If daluno.Id_TipoDocIdentHasValue Then
            TipoDoctIdent = SUtil.DaTipoIdentificacao(daluno.Id_TipoDocIdent, False)
        End If
        If daluno.OutroDocIdent IsNot DBNull.Value Then
            NumDoctIdent = daluno.OutroDocIdent
        End If

        ' Unlike PrintOne, no trailing comma is added here, because the number goes into its own
        ' formula.
        If Not ComDigitosCC AndAlso daluno.Id_TipoDocIdentHasValue AndAlso daluno.Id_TipoDocIdent = 5 Then
            NumDoctIdent = NumDoctIdent.TryGetBIFromCC()
        End If


        If daluno.Data_BiHasValue Then
            DataBI = daluno.Data_Bi.ToShortDateString
        End If

        If TipoImpressao.ComDataValidadeDocIdent AndAlso daluno.ValidadeDocIdentHasValue Then
            ValidadeBI = String.Concat(" com a data de validade de ", daluno.ValidadeDocIdent.ToShortDateString, ",")
        End If
        If daluno.Id_ArquivoHasValue Then
            Dim local As String = New ArquivoIdentificacao(daluno.Id_Arquivo).Descr
        End If

        ' The average is passed as a number instead of spelled-out text; it stays 0 when no
        ' average is found.
        Dim mediaDouble As Double

        Dim ter4 As Boolean = True

        Dim DD As Integer = Date.Now.Day
        Dim MM As Integer = Date.Now.Month
        Dim AA As Integer = Date.Now.Year

        Dim NumDoctE As String = ""
        Dim pasta As String = ""
        Dim lv As String = ""
        Dim fl As String = ""


        Dim anoconc As String = ""

        Dim habil As New Habilitacao(Habilitacao.Columns.Fk_Matricula, idMatricula)

        If Not habil.IsNew Then


            If MediaCursoDL139 Then
                If habil.MediaCurso_DecLei139HasValue Then
                    If habil.MediaCurso_DecLei139 = 0 Then
                        ter4 = False
                    End If
                    ' A zero average clears ter4, but the value is still copied; the student is
                    ' rejected before it is used.
                    mediaDouble = habil.MediaCurso_DecLei139
                Else
                    ter4 = False
                End If
            Else
                If habil.MediaCursoHasValue Then
                    mediaDouble = habil.MediaCurso
                    If habil.MediaCurso = 0 Then
                        ter4 = False
                    End If
                Else
                    ter4 = False
                End If
            End If


            If habil.TermoLivro IsNot DBNull.Value Then
                pasta = habil.TermoLivro
            End If
            If habil.TermoFolha IsNot DBNull.Value Then
                fl = habil.TermoFolha
            End If

            If habil.AnoLectivoConclusao <> "" Then
                anoconc = habil.AnoLectivoConclusao & "/" & (CInt(habil.AnoLectivoConclusao) + 1)
            End If

            If habil.DataCartaCursoHasValue Then
                DD = habil.DataCartaCurso.Day
                MM = habil.DataCartaCurso.Month
                AA = habil.DataCartaCurso.Year
            End If

        Else
            ter4 = False
        End If

        If Not ter4 Then
            myDto.AlunosSemMedia.Add(String.Format("{0} - {1}", daluno.NumeroProcesso, daluno.Nome))
            Return False
        Else

            If anoconc = "" Then
                anoconc = STurma.DaAnoInicioFimCurso(idTurma)
            End If

            ' The area line is built before the report and printed in CodigoAreaEducacaoFormacao.
            Dim test = InovarServices.Profissional.RelatoriosHelper.GetAreaFormacao(idCurso)
            Dim AreaEducacaoFormacao As String = $"{test.Item1} - {test.Item2}"

            Dim repOne As CrystalDecisions.CrystalReports.Engine.ReportDocument = New P032_Diploma_2022

            Using repOne
                ' Carrega Logo do relatório
                Dim tableLogos = RedimensionaLogosCrystal(repOne, MyApp.Escola_Profissional.LogotiposRelatoriosDataTable, 1.45, 4.6, 1, 9.3)
                repOne.Database.Tables(0).SetDataSource(tableLogos)

                Dim tblQrCode = InovarServices.EnsinoBasico.ImpressoesService.GetDTQRCode(habil.LinkDiploma)
                repOne.Database.Tables(1).SetDataSource(tblQrCode)

                repOne.SetFormula("ClassificacaoFinal", mediaDouble)
                repOne.SetFormula("CodigoAreaEducacaoFormacao", AreaEducacaoFormacao)
                repOne.SetFormula("CompetenciasProfissionais", nomeCurso)
                repOne.SetFormula("Curso", nomeCurso)
                ' The completion date comes from DataCartaCurso or today; its zero-padded
                ' day-month-year text has the dashes replaced by slashes.
                repOne.SetFormula("DataConclusaoCurso", New Date(AA, MM, DD).To_ddmmyyyy_ZeroPadded.Replace("-", "/"))
                repOne.SetFormula("DataEmissao", Now.Date.To_ddmmyyyy_ZeroPadded.Replace("-", "/"))
                repOne.SetFormula("DataNascimento", daluno.Nascimento.To_ddmmyyyy_ZeroPadded.Replace("-", "/"))
                repOne.SetFormula("Escola", MyApp.Escola_Profissional.NomeImpressao)
                repOne.SetFormula("EstabelecimentoEnsinoCurso", MyApp.Escola_Profissional.NomeImpressao)
                ' Book and page go through IfZeroReturnEmpty instead of the blank-or-"0" test used
                ' by PrintOne.
                repOne.SetFormula("Fls", fl.IfZeroReturnEmpty)
                repOne.SetFormula("LocalEmissao", MyApp.Escola_Profissional.EscolaConcelhoFreguesiaImprimir)
                repOne.SetFormula("NomeTitular", nome)
                repOne.SetFormula("NumeroDocumentoIdentificacao", NumDoctIdent)
                repOne.SetFormula("NumeroLivroTermo", pasta.IfZeroReturnEmpty)
                repOne.SetFormula("OrgaoCompetente", MyApp.Escola.TipoOrgaoGestao)
                repOne.SetFormula("TipoDocumentoIdentificacao", TipoDoctIdent)

                repOne.SetFormula("CodigoDocumento", habil.CodigoDocumentoDiploma)
                repOne.SetFormula("NumeroDiploma", habil.NumeroDocumentoDiploma)
                repOne.SetFormula("PasseJovem", habil.PasseJovemDiploma)

                ' IsPDF is the Boolean written as a quoted string; it is True only when the chosen
                ' format is PDFDoc.
                repOne.DataDefinition.FormulaFields("IsPDF").Text = $"'{(TipoImpressao.Formato = DownloadContentType.PDFDoc)}'"

                ' The completion year is converted with Utils.CInteger, not CInt, before TemDL54
                ' decides the DL54 flag.
                repOne.SetFormula("DL54", CertificadosDiplomasReportsHelper.TemDL54(idAluno, Utils.CInteger(habil.AnoLectivoConclusao), habil.CertificadoDiplomaDL54))

                repOne.SetFormula("IsMadeira", Vars.SingularCases.IsIPTL(MyApp.Escola.NIF()))

                ' Fonts are enlarged after every formula is set and before the page is added.
                IncreaseAllFontsSize(repOne, 0.5)

                AddPage(repOne, TipoImpressao.Formato, String.Format("{0}_{1}", NomeReduzidoRelatorio, daluno.NumeroProcesso))

            End Using

            Return True
        End If

    End Function


    ''' <summary>
    ''' Runs after PrintAll on the task. When exactly one enrolment is selected and it was skipped,
    ''' it warns and returns before Publish, so _pdf keeps its earlier value.
    ''' </summary>
    Private Sub Finish(myDto As MyDTO)

        If myDto.AlunosSemMedia.Any() Then
            ' Se chegou aqui e só 1 caso é porque é só um aluno a ser impresso.
            Dim AlunosSelecionados = myDto.dtoReport.MySession.Report.Matriculas.Count
            If AlunosSelecionados = 1 Then
                MyMsg.W("Não é possível imprimir o diploma para este(a) aluno(a), porque não tem média final de curso.", "Impressões")
                HideWarningMessage()
                Exit Sub
            Else
                ' When every selected student was skipped, the general warning is shown and
                ' Publish still runs below.
                If AlunosSelecionados = myDto.AlunosSemMedia.Count Then
                    MyMsg.W("Não é possível imprimir o diploma, porque nenhum aluno tem média final de curso.", "Impressões")
                Else
                    If myDto.dtoReport.MySession.Report.Matriculas.Count > 1 Then
                        ' Lists the skipped students, one per line, when only some of the
                        ' selection could be printed.
                        MyMsg.W("Não é possível imprimir o diploma para os seguintes alunos, por não terem média final de curso:" & Environment.NewLine & String.Join(Environment.NewLine, myDto.AlunosSemMedia), "Impressões")
                    End If
                End If
                HideWarningMessage()
            End If
        End If
        ' Publishes the pages collected by AddPage with the stored send flag and the dialog's
        ' print options.
        _pdf = Publish(_send, myDto.dtoReport.PrePrintConfis, True)
    End Sub

    ''' <summary>
    ''' Builds one RGPD log entry for this report. It names the entities of the printed students,
    ''' "Número Identificação" as the field touched, the caller's IP and the user's entity.
    ''' </summary>
    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))

        Dim LCamposModif As New List(Of String) From {"Número Identificação"}

        Dim EntidadeAfetadas = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
        Dim LRGPD_LOG As New List(Of MembershipRolesProfiles.RGPD.RGPD_Log)
        Dim ReportName = $"{NomeReduzidoRelatorio}-{NomeExtensoRelatorio}"
        LRGPD_LOG.Add(RGPD_Helper.BuildLog(InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me), ReportName, EntidadeAfetadas, LCamposModif, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        If LRGPD_LOG.Any Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(LRGPD_LOG)
        End If

    End Sub


End Class
