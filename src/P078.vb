' Produces the "Registo individual do percurso escolar" report for professional-course students
' and wires it to a report button. A click runs Print, which checks the session selection and
' opens one of two choice forms. Each form is handed an Imprime overload as a callback, and
' AddressOf picks the overload that matches the form's delegate signature. Every Imprime overload
' writes an RGPD access log, asks the shared GerarMapa_P078 for a Telerik ReportBook per student,
' adds its pages and publishes the result, keeping the bytes in _pdf. GerarMapa_P078 reads
' student, enrolment, qualification and FCT data and builds an identification page, zero or more
' middle pages and a final page.
Imports Relatorios.Profissional.Mapas.Quadros
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.[Shared]
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Reporting

''' <summary>
''' Registo individual do percurso escolar
''' </summary>
Public Class P078
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Passed to PublishWithFileName. It starts True for normal clicks, and Print(send) can
    ''' override it before the interactive flow runs.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds whatever the last PublishWithFileName call returned. The PDF property exposes it.
    ''' </summary>
    Private _pdf() As Byte
    ''' <summary>
    ''' Chooses the Print path: the reports-menu path uses the session's multi-student selection,
    ''' while the other path works on the session's single FK_Aluno.
    ''' </summary>
    Dim _veioDoMenuRelatorios As Boolean = False
    ''' <summary>
    ''' Set only on the non-menu path of Print. Both the single-student Imprime overload and
    ''' SaveRGPD read it, so the menu path never changes it.
    ''' </summary>
    Dim _IDAluno As Integer = 0
    ''' <summary>
    ''' Copied from the session's FK_Turma on every Print call. The Imprime overloads that take no
    ''' class ID use it, and so does the DTOReport overload for every student.
    ''' </summary>
    Dim _IDTurma As Integer = 0

    Public Sub New(nomeMenu As String, veioDoMenuRelatorios As Boolean)
        MyBase.New()

        NomeOriginalBotao = "P078"
        ' The visible label comes from EscolaService, given the menu name and "P078" both as the
        ' button name and as its fallback argument.
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Registo individual do percurso escolar"
        _veioDoMenuRelatorios = veioDoMenuRelatorios
        ' A button click goes to the parameterless Print. The public Print(send) also ends up
        ' there.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' _send must be stored before Print runs, because the Imprime callback reads it later when
        ' it publishes.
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

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Starts every ReportDataNeeded value at False so the dictionary has a key for each
            ' enum member, then switches on only Aluno and Turma.
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each Data As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                res(Data) = False
            Next
            res(ReportDataNeeded.Aluno) = True
            res(ReportDataNeeded.Turma) = True
            Return res
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Limits this report to the Profissional teaching level.
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()
        ' Users flagged E_INOVAR get nothing: no cursor change, no form and no output.
        If SessionHelper.GetFromSession.User.E_INOVAR Then Exit Sub

        Me.Cursor = Cursors.WaitCursor

        Dim MySession As SessionHelper = SessionHelper.GetFromSession

        ' Captured before the branch, so both dialog paths and every callback use the class chosen
        ' in the session, which may be 0.
        _IDTurma = MySession.Report.FK_Turma

        If _veioDoMenuRelatorios Then

            ' The cursor is reset before the validation messages and the modal form, so the wait
            ' cursor does not stay on while the user interacts.
            Me.Cursor = Cursors.Default

            If MySession.Report.FK_Turma = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma, "Impressões")
                Exit Sub
            End If

            ' A selection counts if there is at least one entry in Matriculas or a single
            ' FK_Aluno. The warning appears only when both are empty.
            If MySession.Report.Matriculas.Count = 0 AndAlso MySession.Report.FK_Aluno = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno, "Impressões")
                Exit Sub
            End If

            Dim frm As New JEscolherDadosP078_2()
            ' PopulateForm(True) prepares this form for the menu flow. The callback gets a
            ' DTOReport that carries the session the printing overload will use.
            frm.PopulateForm(True)
            frm.PodeImprimirComDtoReport = AddressOf Imprime
            frm.ShowDialog()

        Else

            _IDAluno = MySession.Report.FK_Aluno
            ' Gets the student's class/course entries for the current whole academic year. The
            ' number of entries decides which form opens.
            Dim ls = (New InovarProfissionalDAL.DAL.AlunoService).DaListaIDTurmaCursoAluno(_IDAluno, SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro)

            Me.Cursor = Cursors.Default

            ' With more than one entry the user must pick one in JEscolherDadosP078, which
            ' receives the list through listaC before PopulateForm. Otherwise the simpler form
            ' opens without a list.
            If ls.Count > 1 Then

                Dim frm As New JEscolherDadosP078()
                frm.listaC = ls

                frm.PopulateForm()
                frm.PodeImprimir = AddressOf Imprime
                frm.ShowDialog()

            Else

                Dim frm As New JEscolherDadosP078_2()
                frm.PodeImprimir = AddressOf Imprime
                frm.ShowDialog()

            End If

        End If

    End Sub
    ''' <summary>
    ''' Word takes priority over Excel: (True, True) gives Word, and (False, False) falls back to
    ''' PDF.
    ''' </summary>
    Private Function GetTipo(impWord As Boolean, impExcel As Boolean) As DownloadContentType
        If impWord Then
            Return DownloadContentType.Word
        ElseIf impExcel Then
            Return DownloadContentType.Excel
        Else
            Return DownloadContentType.PDF
        End If
    End Function

    Private Sub Imprime(Tipo As DownloadContentType, Observacoes As String, MostraDataMatricula As Boolean, AssinaturaServicosAdministracaoEscolar As Boolean)
        ' Forwards to the full overload using the class captured from the session in Print.
        Imprime(_IDTurma, Tipo, Observacoes, MostraDataMatricula, AssinaturaServicosAdministracaoEscolar)
    End Sub
    Private Sub Imprime(IDTurma As Integer, ImpWord As Boolean, ImpExcel As Boolean, Observacoes As String, MostraDataMatricula As Boolean, AssinaturaServicosAdministracaoEscolar As Boolean)
        ' Turns the two checkbox flags into one content type and forwards to the full overload
        ' together with the class the form chose.
        Imprime(IDTurma, GetTipo(ImpWord, ImpExcel), Observacoes, MostraDataMatricula, AssinaturaServicosAdministracaoEscolar)
    End Sub

    Private Sub Imprime(IDTurma As Integer, tipo As DownloadContentType, Observacoes As String, MostraDataMatricula As Boolean, AssinaturaServicosAdministracaoEscolar As Boolean)
        Me.Cursor = Cursors.WaitCursor

        ' The access is logged before the report is generated, so it is recorded even if
        ' generation then stops with the warning below.
        SaveRGPD(New List(Of Integer) From {_IDAluno})

        Dim AppHelper As ApplicationHelper = ApplicationHelper.GetFromApplication
        Dim mysession As SessionHelper = SessionHelper.GetFromSession
        ' Builds the book for the single student from Print's non-menu path, with school and
        ' configuration values read from the application object at this moment.
        Dim rbRegisto As Telerik.Reporting.ReportBook = GerarMapa_P078(_IDAluno, IDTurma, mysession.AnoLectivoProfissional.AnoLectivoInteiro, AppHelper.Escola.ID, AppHelper.Config_profissional.ConfigOrdemNAturalModulos, AppHelper.Escola_Profissional.LogotiposRelatoriosDataTable, AppHelper.Escola_Profissional.NomeImpressao, AppHelper.Escola.TipoOrgaoGestao, AppHelper.Config_profissional.LicenciadoNosRelatorios, AppHelper.Config_profissional.NomeEmpresaNosRelatorios, AppHelper.Config_profissional.MostraLicencaNosRelatorios, AppHelper.Config_profissional.AnoCurricular123, Observacoes, MostraDataMatricula, AppHelper.Escola_Profissional.CodigoMISI, AssinaturaServicosAdministracaoEscolar, AppHelper.Escola.TipoChefeServicosAdministrativos)

        ' GerarMapa_P078 returns Nothing only when the student ID is 0, so this warning means no
        ' student was selected.
        If rbRegisto Is Nothing Then
            MyMsg.W("Não indicou o(a) aluno(a) para imprimir.",
                                  "Impressões")
            Exit Sub
        End If

        For Each pagina In rbRegisto.Reports
            ' Each report in the book becomes one page of the output, in the order GerarMapa_P078
            ' added them: identification, middle pages, then the final page.
            AddPage(pagina, tipo, True)
        Next

        ' The content type decides the output format, and "Registo_Percurso_Escolar" is passed as
        ' the file name. The returned bytes replace any earlier _pdf.
        _pdf = PublishWithFileName(_send, tipo, "", "Registo_Percurso_Escolar", False)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The values of Report.Matriculas are used, deduplicated, as student IDs. If the
    ''' dictionary is empty, Report.FK_Aluno is used instead; if that is also 0, nothing is
    ''' logged or generated, but PublishWithFileName still runs.
    ''' </summary>
    Private Sub Imprime(tipo As DownloadContentType, observacoes As String, mostraDataMatricula As Boolean, data As DTOReport, AssinaturaServicosAdministracaoEscolar As Boolean)
        Me.Cursor = Cursors.WaitCursor

        Dim AppHelper As ApplicationHelper = ApplicationHelper.GetFromApplication

        ' The session comes from the DTO the form supplied, not from the live session. Matriculas,
        ' FK_Aluno and the academic year are therefore all read from that object.
        Dim mysession As SessionHelper = data.MySession

        Dim MatriculasOutras As Dictionary(Of Integer, Integer) = mysession.Report.Matriculas
        Dim ListaAlunos As New List(Of Integer)
        If MatriculasOutras.Any Then
            ' Distinct matters when several enrolments map to the same student, since each
            ' student's pages would otherwise appear more than once. For example, values {5, 5, 9}
            ' give [5, 9].
            ListaAlunos = MatriculasOutras.Values.Distinct.ToList
            SaveRGPD(ListaAlunos)
        ElseIf mysession.Report.FK_Aluno <> 0 Then
            ListaAlunos.Add(mysession.Report.FK_Aluno)
            SaveRGPD(ListaAlunos)
        End If

        ' School and configuration values are read once here, before the loop, and then reused for
        ' every student.
        Dim AnoLectivoInteiro As Integer = mysession.AnoLectivoProfissional.AnoLectivoInteiro
        Dim IDDaEscola As Integer = AppHelper.Escola.ID
        Dim ConfigOrdemNAturalModulos As Boolean = AppHelper.Config_profissional.ConfigOrdemNAturalModulos
        Dim LogotiposRelatoriosDataTable As DataTable = AppHelper.Escola_Profissional.LogotiposRelatoriosDataTable
        Dim EscolaNomeEscolaImpressao As String = AppHelper.Escola_Profissional.NomeImpressao
        Dim EscolaNomeCargoOrgaoGestao As String = AppHelper.Escola.TipoOrgaoGestao
        Dim LicenciadoNosRelatorios As String = AppHelper.Config_profissional.LicenciadoNosRelatorios
        Dim NomeEmpresaNosRelatorios As String = AppHelper.Config_profissional.NomeEmpresaNosRelatorios
        Dim MostraLicencaNosRelatorios As Boolean = AppHelper.Config_profissional.MostraLicencaNosRelatorios
        Dim AnoCurricular123 As Boolean = AppHelper.Config_profissional.AnoCurricular123
        Dim CodigoEscolaMISI As String = AppHelper.Escola_Profissional.CodigoMISI
        ' All students' books go into one output, one student after another, and every student
        ' uses the same _IDTurma.
        For Each kvp In ListaAlunos
            Dim rbRegisto As Telerik.Reporting.ReportBook = GerarMapa_P078(kvp, _IDTurma, AnoLectivoInteiro, IDDaEscola, ConfigOrdemNAturalModulos, LogotiposRelatoriosDataTable, EscolaNomeEscolaImpressao, EscolaNomeCargoOrgaoGestao, LicenciadoNosRelatorios, NomeEmpresaNosRelatorios, MostraLicencaNosRelatorios, AnoCurricular123, observacoes, mostraDataMatricula, CodigoEscolaMISI, AssinaturaServicosAdministracaoEscolar, AppHelper.Escola.TipoChefeServicosAdministrativos)

            For Each pagina In rbRegisto.Reports
                AddPage(pagina, tipo, True)
            Next
        Next

        _pdf = PublishWithFileName(_send, tipo, "", "Registo_Percurso_Escolar", False)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shared and built only from its arguments and data services, so it can be called without a
    ''' button. It returns Nothing for student 0; otherwise the book holds P078a, then one P078d per
    ''' middle table of the dataset, then P078b.
    ''' </summary>
    Public Shared Function GerarMapa_P078(IDAluno As Integer,
                                          IDTurma As Integer,
                                          AnoLectivoInteiro As Integer,
                                          IDDaEscola As Integer,
                                          ConfigOrdemNAturalModulos As Boolean,
                                          LogotiposRelatoriosDataTable As DataTable,
                                          EscolaNomeEscolaImpressao As String,
                                          EscolaNomeCargoOrgaoGestao As String,
                                          LicenciadoNosRelatorios As String,
                                          NomeEmpresaNosRelatorios As String,
                                          MostraLicencaNosRelatorios As Boolean,
                                          AnoCurricular123 As Boolean,
                                          Observacoes As String,
                                          MostraDatasMatricula As Boolean,
                                          CodigoEscolaMISI As String,
                                          AssinaturaServicosAdministracaoEscolar As Boolean,
                                          TipoChefeServicosAdministrativos As String) As Telerik.Reporting.ReportBook
        Dim bdA As New InovarProfissionalDAL.DAL.AlunoService
        Dim bdM As New InovarProfissionalDAL.DAL.MatriculaService
        Dim bdu As New InovarProfissionalDAL.DAL.UtilService
        Dim bdh As New InovarProfissionalDAL.DAL.HabilitacaoService
        Dim bdT As New InovarProfissionalDAL.DAL.TurmaService
        Dim bdI As New InovarProfissionalDAL.DAL.ImpressoesService
        Dim bdc As New InovarProfissionalDAL.DAL.CursoService

        ' Every text field starts as an empty string, so any data missing below shows up blank on
        ' the report instead of failing.
        Dim DataNasc As String = ""
        Dim Fk_Matricula As Integer = 0
        Dim NomePAI As String = ""
        Dim NomeMae As String = ""
        Dim nProcesso As String = ""
        Dim TipoIdentificacao As String = ""
        Dim NumeroIdentificacao As String = ""
        Dim ConcelhoNaturalidade As String = ""
        Dim FreguesiaNaturalidade As String = ""
        Dim ConcelhoResidencia As String = ""
        Dim TELEFONEAluno As String = ""
        Dim MoradaAluno As String = ""

        If IDAluno = 0 Then Return Nothing

        Dim rbRegisto As New Telerik.Reporting.ReportBook

        ' With class 0 the student's class for the given academic year is looked up. The enrolment
        ' lookup next then uses that resolved class.
        If IDTurma = 0 Then IDTurma = bdA.DaIDTurmaAluno(IDAluno, AnoLectivoInteiro)
        Fk_Matricula = bdM.DaIDMatriculaAluno(IDAluno, IDTurma, "")

        Dim Aluno As New InovarProfissionalDAL.DALIDENT.IdentAluno(IDAluno)
        Dim NomeAluno As String = Aluno.Nome
        NomePAI = Aluno.Pai
        NomeMae = Aluno.Mae
        nProcesso = Aluno.NumeroProcesso
        If Aluno.NascimentoHasValue Then
            DataNasc = Aluno.Nascimento.ToShortDateString
        End If


        If Aluno.Id_NaturalidadeHasValue Then
            Dim CodigoFreguesia As String = bdu.DaCodFreguesia(Aluno.Id_Naturalidade)
            ' The first four characters of the parish code serve as the municipality code, which
            ' is then resolved to the municipality name.
            Dim CodigoConcelho As String = Mid(CodigoFreguesia, 1, 4)

            ConcelhoNaturalidade = (New InovarDal.DALMISI.Concelhos_Misi(bdu.DaIDConcelho(CodigoConcelho))).Concelho
            FreguesiaNaturalidade = (New InovarDal.DALMISI.Freguesias_Misi(bdu.DaIDFreguesia(CodigoFreguesia))).Freguesia
        End If
        If Aluno.Id_Freguesia_ResidenciaHasValue Then
            ' Residence only fills the municipality, found through the same four-character prefix
            ' of the residence parish code. The residence parish name is not shown.
            Dim CodigoConcelho As String = Mid(bdu.DaCodFreguesia(Aluno.Id_Freguesia_Residencia), 1, 4)
            ConcelhoResidencia = (New InovarDal.DALMISI.Concelhos_Misi(bdu.DaIDConcelho(CodigoConcelho))).Concelho
        End If

        If Aluno.Id_TipoDocIdentHasValue Then TipoIdentificacao = bdu.DaTipoIdentificacao(Aluno.Id_TipoDocIdent, False)


        ' Copies the identification number only when the field is not DBNull.
        If Not Aluno.OutroDocIdent Is DBNull.Value Then NumeroIdentificacao = Aluno.OutroDocIdent


        ' Picks the first phone that is neither blank nor "0", in this order: Telemovel,
        ' TELEFONE1, TELEFONE2, TELEFONE3. If none qualifies, the phone stays empty.
        If Trim(Aluno.Telemovel) <> "" And Aluno.Telemovel <> "0" Then
            TELEFONEAluno = Aluno.Telemovel
        ElseIf Trim(Aluno.TELEFONE1) <> "" And Aluno.TELEFONE1 <> "0" Then
            TELEFONEAluno = Aluno.TELEFONE1
        ElseIf Trim(Aluno.TELEFONE2) <> "" And Aluno.TELEFONE2 <> "0" Then
            TELEFONEAluno = Aluno.TELEFONE2
        ElseIf Trim(Aluno.TELEFONE3) <> "" And Aluno.TELEFONE3 <> "0" Then
            TELEFONEAluno = Aluno.TELEFONE3
        End If

        MoradaAluno = UtilsProfissional.FazTexto(Aluno.Residencia)

        Dim Pap_aux As String = ""
        Dim Fct_aux As String = ""
        Dim Mcd_aux As String = ""
        Dim Cfc_aux As String = ""
        Dim Formula1_aux As String = ""
        Dim Mcd_DecLei139_aux As String = ""

        Dim NomePap As String = ""
        Dim DataCartaCurso As String = ""
        Dim HorasFCT As String = ""

        Dim DataConclusaoCurso As String = ""

        Dim Array() As String

        ' Loads the qualification record for the enrolment found above. If it exists (Not IsNew),
        ' the final grades come from it; otherwise the FCT grade may be worked out from the tutor
        ' data in the ElseIf branch.
        Dim M As New InovarProfissionalDAL.DAL.Habilitacao(InovarProfissionalDAL.DAL.Habilitacao.Columns.Fk_Matricula, Fk_Matricula)
        If Not M.IsNew Then

            If M.PapHasValue Then

                ' The grade's text form is split on "," if it has one, and on "." otherwise. For
                ' "14,5" the text becomes "14,5 ( " + PorExtenso2("14") + " vírgula " +
                ' PorExtenso2("5") + " )". A whole value such as "14" gives one part and is
                ' spelled out in a single call.
                If InStr(M.Pap.ToString, ",", CompareMethod.Text) <> 0 Then
                    Array = Split(M.Pap, ",")
                Else
                    Array = Split(M.Pap, ".")
                End If
                If Array.Length = 1 Then
                    Pap_aux = M.Pap & " ( " & bdu.PorExtenso2(M.Pap) & " )"
                Else
                    Pap_aux = M.Pap & " ( " & bdu.PorExtenso2(Array(0)) & " vírgula " & bdu.PorExtenso2(Array(1)) & " )"
                End If
                NomePAP = bdh.DaNomeProjectoPAP(IDTurma, IDAluno)
            End If
            If M.FctHasValue Then

                If InStr(M.Fct.ToString, ",", CompareMethod.Text) <> 0 Then
                    Array = Split(M.Fct, ",")
                Else
                    Array = Split(M.Fct, ".")
                End If
                If Array.Length = 1 Then
                    Fct_aux = M.Fct & " ( " & bdu.PorExtenso2(M.Fct) & " )"
                Else
                    Fct_aux = M.Fct & " ( " & bdu.PorExtenso2(Array(0)) & " vírgula " & bdu.PorExtenso2(Array(1)) & " )"
                End If

                'horas da FCT
                Dim List3My As List(Of Integer) = bdT.DaLista3TurmasCurso(IDTurma, IDDaEscola)
                ' Uses the first three entries of the class list returned for the course and sums
                ' HorasTotal over the FCT discipline rows. The sum, for example 600, is stored as
                ' text in HorasFCT.
                Dim MyListDTODisciplinasCurso As List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasCurso) = bdc.DaCargaHorariaDisciplinaFCT(List3My.Item(0), List3My.Item(1), List3My.Item(2), False)

                Dim Soma As Double = 0
                For Each dto As InovarProfissionalDAL.DALDTOs.DTODisciplinasCurso In MyListDTODisciplinasCurso
                    Soma += dto.HorasTotal
                Next

                HorasFCT = Soma

            End If
            If M.McdHasValue Then

                If InStr(M.Mcd.ToString, ",", CompareMethod.Text) <> 0 Then
                    Array = Split(M.Mcd, ",")
                Else
                    Array = Split(M.Mcd, ".")
                End If
                If Array.Length = 1 Then
                    Mcd_aux = M.Mcd & " ( " & bdu.PorExtenso2(M.Mcd) & " )"
                Else
                    Mcd_aux = M.Mcd & " ( " & bdu.PorExtenso2(Array(0)) & " vírgula " & bdu.PorExtenso2(Array(1)) & " )"
                End If

            End If

            ' A zero here counts as no value, so an empty cell is shown instead of a zero grade.
            ' The text ends with "valores".
            If M.Mcd_DECLei139HasValue AndAlso M.Mcd_DECLei139 <> 0 Then

                If InStr(M.Mcd_DECLei139.ToString, ",", CompareMethod.Text) <> 0 Then
                    Array = Split(M.Mcd_DECLei139, ",")
                Else
                    Array = Split(M.Mcd_DECLei139, ".")
                End If
                If Array.Length = 1 Then
                    Cfc_aux = M.Mcd_DECLei139 & " ( " & bdu.PorExtenso2(M.Mcd_DECLei139) & " ) valores"
                Else
                    Cfc_aux = M.Mcd_DECLei139 & " ( " & bdu.PorExtenso2(Array(0)) & " vírgula " & bdu.PorExtenso2(Array(1)) & " ) valores"
                End If

            End If

            If M.MediaCursoHasValue Then

                If InStr(M.MediaCurso.ToString, ",", CompareMethod.Text) <> 0 Then
                    Array = Split(M.MediaCurso, ",")
                Else
                    Array = Split(M.MediaCurso, ".")
                End If
                If Array.Length = 1 Then
                    Formula1_aux = M.MediaCurso & " ( " & bdu.PorExtenso2(M.MediaCurso) & " )"
                Else
                    Formula1_aux = M.MediaCurso & " ( " & bdu.PorExtenso2(Array(0)) & " vírgula " & bdu.PorExtenso2(Array(1)) & " )"
                End If
            End If

            ' Same rule as above: this average is written only when it is present and not zero.
            If M.MediaCurso_DECLei139HasValue AndAlso M.MediaCurso_DECLei139 <> 0 Then

                If InStr(M.MediaCurso_DECLei139.ToString, ",", CompareMethod.Text) <> 0 Then
                    Array = Split(M.MediaCurso_DECLei139, ",")
                Else
                    Array = Split(M.MediaCurso_DECLei139, ".")
                End If
                If Array.Length = 1 Then

                    Mcd_DecLei139_aux = M.MediaCurso_DECLei139 & " ( " & bdu.PorExtenso2(M.MediaCurso_DECLei139) & " ) valores"
                Else
                    Mcd_DecLei139_aux = M.MediaCurso_DECLei139 & " ( " & bdu.PorExtenso2(Array(0)) & " vírgula " & bdu.PorExtenso2(Array(1)) & " ) valores"
                End If

            End If

            If Trim(M.AnoLectivoConclusao) <> "" Then
                ' A conclusion year is shown as a school-year span: "2020" becomes "2020/2021".
                ' The value must be numeric for CInt.
                DataConclusaoCurso = M.AnoLectivoConclusao & "/" & (CInt(M.AnoLectivoConclusao) + 1)
            End If

            If M.DataCartaCursoHasValue Then

                DataCartaCurso = M.DataCartaCurso
            End If

        ElseIf bdM.VerificaAlunoAM_TR(Fk_Matricula) <> 1 Then

            Dim lista As List(Of InovarProfissionalDAL.DALDTOs.DTOAlunoParaAvaliacaoFCT) = (New InovarProfissionalDAL.DAL.TurmaWebService).DaListaAlunosParaAvaliacaoFCT(IDTurma, 1, New List(Of Integer) From {IDAluno}, False)
            If Not lista Is Nothing Then
                Dim MyDTOAcompanhamentoTutor As InovarProfissionalDAL.DALDTOs.DTOAlunoParaAvaliacaoFCT =
                    lista.Find(Function(x) x.FK_Aluno = IDAluno)
                If Not MyDTOAcompanhamentoTutor Is Nothing Then
                    Dim Nota1 As Double = MyDTOAcompanhamentoTutor.Nota_1Ano
                    Dim Nota2 As Double = MyDTOAcompanhamentoTutor.Nota_2Ano
                    Dim Nota3 As Double = MyDTOAcompanhamentoTutor.Nota_3Ano

                    'horas da FCT
                    Dim List3My As List(Of Integer) = bdT.DaLista3TurmasCurso(IDTurma, IDDaEscola)
                    Dim MyListDTODisciplinasCurso As List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasCurso) = bdc.DaCargaHorariaDisciplinaFCT(List3My.Item(0), List3My.Item(1), List3My.Item(2), False)
                    Dim HorasFCT1Ano As Double = 0
                    Dim HorasFCT2Ano As Double = 0
                    Dim HorasFCT3Ano As Double = 0
                    Dim HorasFCTTotal As Double = 0

                    For Each dto As InovarProfissionalDAL.DALDTOs.DTODisciplinasCurso In MyListDTODisciplinasCurso
                        HorasFCT1Ano += dto.Horas1Ano
                        HorasFCT2Ano += dto.Horas2Ano
                        HorasFCT3Ano += dto.Horas3Ano
                    Next
                    HorasFCTTotal = HorasFCT1Ano + HorasFCT2Ano + HorasFCT3Ano
                    ' A year with mark 0 is left out of the weighted average but still counts in
                    ' HorasFCTTotal. For example, marks 14/16/0 with hours 100/200/300 give
                    ' TotalHoras 300 and HorasFCTTotal 600.
                    If Nota1 = 0 Then HorasFCT1Ano = 0
                    If Nota2 = 0 Then HorasFCT2Ano = 0
                    If Nota3 = 0 Then HorasFCT3Ano = 0

                    Dim TotalHoras As Double = HorasFCT1Ano + HorasFCT2Ano + HorasFCT3Ano
                    'Projecto Nota_1Ano * HorasFCT1Ano + Nota_2Ano * HorasFCT2Ano + Nota_3Ano * HorasFCT3Ano
                    Dim NotaxHoras As Double = Nota1 * HorasFCT1Ano + Nota2 * HorasFCT2Ano + Nota3 * HorasFCT3Ano
                    Dim Media As Integer = 0
                    ' A non-zero Double counts as True, so the division happens only when some
                    ' hours remain. With every mark at 0, Media stays 0.
                    If TotalHoras Then
                        ' Continuing the example, (14×100 + 16×200) / 300 = 4600 / 300 ≈ 15.33,
                        ' which Arredonda rounds to 0 decimals.
                        Media = InovarProfissionalDAL.DAL.UtilService.Arredonda(NotaxHoras / TotalHoras, 0)
                    End If

                    'qual é a FCT
                    Fct_aux = Media & " ( " & bdu.PorExtenso2(Media) & " )"
                    ' Gives text such as "300 num total de 600": the hours that count toward the
                    ' grade, followed by all FCT hours.
                    HorasFCT = TotalHoras & " num total de " & HorasFCTTotal
                End If
            End If
        End If

        ' Judging by its use below, Tables(0) lists disciplines with NumeroDisciplina,
        ' Classificacao and Disciplina. Tables(1) feeds P078a, the tables from 2 to Last−1 feed
        ' P078d pages, and the last table feeds P078b.
        Dim ds As DataSet = bdI.ImprimirMapa078(IDAluno, IDTurma, IDDaEscola, ConfigOrdemNAturalModulos, AnoCurricular123, CodigoEscolaMISI)

        Dim NomeCurso As String = bdc.DaNomeCursoPelaTurma(IDTurma)
        Dim AnoInicioFim As String = bdT.DaAnoInicioFimCurso(IDTurma)

        Dim SituacaoAlunoSeTransferido As String = bdA.DaSituacaoAlunoSeTransferido(IDAluno, "/")
        Dim DataTransferencia As String = ""
        Dim EscolaTransferencia As String = ""
        ' The situation text is split on "#": the first part is the transfer date and the second
        ' is the destination school. Blank parts leave the fields empty.
        Dim ListaSituacao As String() = Split(SituacaoAlunoSeTransferido, "#")
        If Trim(ListaSituacao(0)) <> "" Then DataTransferencia = ListaSituacao(0)
        If Trim(ListaSituacao(1)) <> "" Then EscolaTransferencia = ListaSituacao(1)

        Dim Pc As New Relatorios.Profissional.P078a.Construtor With {.AnoInicioFim = AnoInicioFim,
                                                                      .ConcelhoNaturalidade = ConcelhoNaturalidade,
                                                                      .ConcelhoResidencia = ConcelhoResidencia,
                                                                      .DataNascimento = DataNasc,
                                                                      .FreguesiaNaturalidade = FreguesiaNaturalidade,
                                                                      .NomeAluno = Aluno.Nome,
                                                                      .NomeCurso = NomeCurso,
                                                                      .NomeMae = NomeMae,
                                                                      .NomePai = NomePAI,
                                                                      .NumeroIdentificacao = NumeroIdentificacao,
                                                                      .NumProcesso = nProcesso,
                                                                      .ResidenciaAluno = MoradaAluno,
                                                                      .TelefoneAluno = TELEFONEAluno,
                                                                      .TipoIdentificacao = TipoIdentificacao,
                                                                      .FotoAluno = New InovarProfissionalDAL.DALIMAGENS.Imagem(InovarProfissionalDAL.DALIMAGENS.Imagem.Fk_AlunoColumn.ColumnName, IDAluno).ImagemX.ToImage}
        Dim utils As New InovarServices.GLOBAL_.UtilService

        Dim dic As New Dictionary(Of String, Object)
        ' The first page takes disciplines 1 to 6 under the keys Disciplina1..6 and NF_Disc1..6.
        ' Decimal commas become dots, and when two rows share a number the later row wins.
        For j As Integer = 1 To 6
            Dim resultados As DataRow() = ds.Tables(0).Select("NumeroDisciplina = " & j & "")
            For Each dr As DataRow In resultados
                dic("Disciplina" & j) = CStr(dr("Disciplina"))
                dic("NF_Disc" & j) = Replace(dr("Classificacao"), ",", ".")
            Next
        Next

        ' Copies the Disciplina/NF_Disc values into Pc through SetValuesOfDictionaryTo before
        ' P078a is built from it.
        utils.SetValuesOfDictionaryTo(Of Relatorios.Profissional.P078a.Construtor)(dic, Pc)

        Dim MyObject As New Relatorios.Profissional.P078a(Pc)
        MyObject.AddSource(ds.Tables(1))
        MyObject.SetToReport()

        rbRegisto.AddPage(MyObject)

        'ENSINO GERAL

        Dim bdt2 As New InovarProfissionalDAL.DAL.TurmaWebService
        Dim AnoLectivoPortariaDAL235 As Integer = (New InovarProfissionalDAL.DAL.CursoServiceNew).GetAnoLetivoParaPortaria235("", False)
        Dim PortariaDAL235 As Boolean = (bdt2.GetAnoInicialCursoDaOferta_PelaOfertaOuMatriculaIDTurma(0, 0, IDTurma) >= AnoLectivoPortariaDAL235)

        ' When the administrative-services signature is requested, the management role label is
        ' swapped for the head of administrative services label on P078b.
        If AssinaturaServicosAdministracaoEscolar Then EscolaNomeCargoOrgaoGestao = TipoChefeServicosAdministrativos

        ' Missing dates appear as "__/__/____". HorasFCT gets the unit "h" only when it has text
        ' and "--" otherwise, and an empty final grade shows as "-- valores".
        Dim Pc3 As New Relatorios.Profissional.P078b.Construtor With {.CargoDireccao = EscolaNomeCargoOrgaoGestao,
                                                                      .DataConclusaoCurso = DataConclusaoCurso,
                                                                      .DataDiploma = DataCartaCurso,
                                                                      .DataTransferencia = If(String.IsNullOrWhiteSpace(DataTransferencia), "__/__/____", DataTransferencia),
                                                                      .Empresa = NomeEmpresaNosRelatorios,
                                                                      .EscolaLicenciada = LicenciadoNosRelatorios,
                                                                      .EscolaTransferencia = EscolaTransferencia,
                                                                      .h_horasFCT = If(String.IsNullOrWhiteSpace(HorasFCT), "--", "h"),
                                                                      .HorasFCT = HorasFCT,
                                                                      .IDRelatorio = "Mod. P078",
                                                                      .MostraLicenciamento = MostraLicencaNosRelatorios,
                                                                      .NomePAP = NomePap,
                                                                      .NotaComponenteCurricular = Mcd_aux,
                                                                      .NotaFCT = Fct_aux,
                                                                      .NotaFinalCurso = Formula1_aux & If(String.IsNullOrWhiteSpace(Formula1_aux), "-- valores", " valores"),
                                                                      .NotaFinalCursoDecLei139 = Mcd_DecLei139_aux,
                                                                      .NotaMCDDecLei139 = Cfc_aux,
                                                                      .NotaPAP = Pap_aux,
                                                                      .DataMatricula = "__/__/____",
                                                                      .DataRenovacaoMatr1 = "__/__/____",
                                                                      .DataRenovacaoMatr2 = "__/__/____",
                                                                      .Observacoes = Observacoes}

        If MostraDatasMatricula Then

            ' Each non-empty date from the three enrolment years replaces its placeholder, with
            ' "-" changed to "/".
            Dim T3Datas As Tuple(Of String, String, String) = bdM.GetDatasMatriculaAluno3Anos(IDAluno, IDTurma)
            If Not String.IsNullOrWhiteSpace(T3Datas.Item1) Then Pc3.DataMatricula = Replace(T3Datas.Item1, "-", "/")
            If Not String.IsNullOrWhiteSpace(T3Datas.Item2) Then Pc3.DataRenovacaoMatr1 = Replace(T3Datas.Item2, "-", "/")
            If Not String.IsNullOrWhiteSpace(T3Datas.Item3) Then Pc3.DataRenovacaoMatr2 = Replace(T3Datas.Item3, "-", "/")

        End If


        Dim Last As Integer = ds.Tables.Count - 1

        ' Each middle table j covers disciplines (j−1)·6+1 to (j−1)·6+6, renumbered by delta so
        ' the keys are always Disciplina7..12. For example, j=2 covers 7–12 and j=3 covers 13–18,
        ' both as keys 7..12. With Last=2 this loop does not run.
        For j As Integer = 2 To Last - 1
            Dim Inf = (j - 1) * 6 + 1

            Dim delta As Integer = (j - 2) * 6
            Dim lisDic As New Dictionary(Of String, Object)
            For i As Integer = Inf To Inf + 5
                Dim resultados2 As DataRow() = ds.Tables(0).Select("NumeroDisciplina = " & i & "")
                For Each dr As DataRow In resultados2
                    lisDic("Disciplina" & (i - delta)) = CStr(dr("Disciplina"))
                    lisDic("NF_Disc" & (i - delta)) = Replace(dr("Classificacao"), ",", ".")
                Next
            Next

            Dim Pc4 As New Relatorios.Profissional.P078d.Construtor()
            utils.SetValuesOfDictionaryTo(Of Relatorios.Profissional.P078d.Construtor)(lisDic, Pc4)
            Dim MyObject4 As New Relatorios.Profissional.P078d(Pc4)
            MyObject4.AddSource(ds.Tables(j))
            MyObject4.SetToReport()
            rbRegisto.AddPage(MyObject4)
        Next

        ' The final page takes the next block of six, also renumbered to keys 7..12. For example,
        ' with Last=3 it takes disciplines 13–18.
        Dim InfU = (Last - 1) * 6 + 1
        Dim deltaU As Integer = (Last - 2) * 6
        Dim lisDicF As New Dictionary(Of String, Object)
        For i As Integer = InfU To InfU + 5
            Dim resultados2 As DataRow() = ds.Tables(0).Select("NumeroDisciplina = " & i & "")
            For Each dr As DataRow In resultados2
                lisDicF("Disciplina" & (i - deltaU)) = CStr(dr("Disciplina"))
                lisDicF("NF_Disc" & (i - deltaU)) = Replace(dr("Classificacao"), ",", ".")
            Next
        Next

        ' The discipline keys are merged into Pc3 after its other fields, and only then is P078b
        ' built from it.
        utils.SetValuesOfDictionaryTo(Of Relatorios.Profissional.P078b.Construtor)(lisDicF, Pc3)

        ' PortariaDAL235 is true when the course's starting year is at or after the year
        ' GetAnoLetivoParaPortaria235 returns. It is passed to P078b along with Pc3.
        Dim MyObject3 As New Relatorios.Profissional.P078b(Pc3, PortariaDAL235)
        MyObject3.AddSource(ds.Tables(Last))
        MyObject3.SetToReport()
        rbRegisto.AddPage(MyObject3)

        Return rbRegisto

    End Function

    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))
        ' Names the personal data fields this report shows; they are recorded in the log entry.
        Dim MyLista As List(Of String) = {"Nome",
                                  "Data Nascimento",
                                  "Telefone",
                                  "Tipo Identificação",
                                  "Número Identificação",
                                  "Freguesia Naturalidade",
                                  "Concelho Naturalidade",
                                  "Pai",
                                  "Mãe",
                                  "Morada",
                                  "Concelho Residência"}.ToList

        ' The caller's IP is recorded with the access.
        Dim IPRemoto As String = Me.GetCallerIP()

        ' All the given students are grouped into one entity, so a single log entry covers the
        ' whole batch.
        Dim ALastRGPDEntidade = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
        Dim list As New List(Of MembershipRolesProfiles.RGPD.RGPD_Log)
        ' The entry records the IP, the label "ButtonText-ButtonToolTip", the student entity, the
        ' field list and the current user's entity.
        list.Add(RGPD_Helper.BuildLog(IPRemoto, $"{NomeReduzidoRelatorio}-{NomeExtensoRelatorio}", ALastRGPDEntidade, MyLista, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        If list.Any Then InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(list)

    End Sub
End Class
