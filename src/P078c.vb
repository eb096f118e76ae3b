' Builds and publishes the P078c individual school-path report for the student currently selected
' in the session. Print reads that student, lists the student's course classes and opens a dialog.
' The dialog calls back into Imprime with the chosen class and output options. Imprime writes an
' RGPD access log, then GerarMapa_P078c gathers identity, grade and FCT-hours data and adds one
' report page. PublishWithFileName then produces the output, which the PDF property exposes. The
' fields _send and _IDAluno carry state from Print to Imprime, so Imprime relies on Print having
' run first.
Imports System.Drawing
Imports Gizmox.WebGUI.Forms
Imports InovarDestaques.EnsinoBasico
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Reporting
Imports MembershipRolesProfiles
Imports MembershipRolesProfiles.RGPD
Imports InovarServices
Imports InovarServices.Profissional
Imports InovarServices.RESTClient
Imports InovarServices.EnsinoBasico
Imports RelatorioP078c = Relatorios.Profissional.P078c

Public Class P078c
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Passed to PublishWithFileName in Imprime; Print(send) overwrites it before each run, and it
    ''' stays True when the parameterless path is used.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Holds whatever PublishWithFileName returned on the last Imprime call; it stays Nothing until
    ''' a report has been published.
    ''' </summary>
    Dim _pdf() As Byte
    ''' <summary>
    ''' Set by Print from the session report and read by Imprime and SaveRGPD, so every generated
    ''' report is for the student chosen when the dialog was opened.
    ''' </summary>
    Dim _IDAluno As Integer = 0

    ''' <summary>
    ''' The button text comes from the school service, which gets the menu name and the fixed code
    ''' "P078c" as arguments, while the tooltip is fixed. Both later form the names the interface
    ''' exposes.
    ''' </summary>
    Public Sub New(nomeMenu As String)

        NomeOriginalBotao = "P078c"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Registo Individual do Percurso Escolar (com Ano e Horas)"

        SetActionToPrintClick(AddressOf Print)
    End Sub
    ''' <summary>
    ''' Interface entry point: it records whether the result should be sent, then runs the same
    ''' dialog flow as a button click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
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
    ''' Builds a fresh dictionary on each read that maps every ReportDataNeeded value to False, so
    ''' callers get an entry for every enum member and none is marked as needed.
    ''' </summary>
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(item) = False
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Returns a single-element array holding the value 46, converted to NivelEnsino.
    ''' </summary>
    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {46}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()


        ' Users for whom E_GALMELIO is true get no report and no message.
        If SessionHelper.GetFromSession().User.E_INOVAR() Then
            Exit Sub
        End If

        ' The wait cursor covers only the session and class lookups and is reset before the modal
        ' dialog opens.
        Cursor = Cursors.WaitCursor

        Dim sessao = SessionHelper.GetFromSession
        ' Stores the student ID for the later Imprime callback, which has no student parameter of
        ' its own.
        _IDAluno = sessao.Report.FK_Aluno

        Dim da As New InovarProfissionalDAL.DAL.AlunoService
        ' Lists the student's course class IDs for the session's full school year; the dialog is
        ' populated from this list so the user can pick one.
        Dim lIDTurmas = New UtilsMatriculaService().DaListaIDTurmaCursoAluno(_IDAluno, SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro)

        Cursor = Cursors.Default

        Dim form = New JEscolherDadosP078c
        form.PopulateForm(lIDTurmas)

        ' The dialog receives the six-argument Imprime overload as its print callback and calls it
        ' after the user confirms.
        form.PodeImprimir = AddressOf Imprime

        form.ShowDialog()

    End Sub

    ''' <summary>
    ''' Turns the two format flags into one content type. PDF is the default, and Excel is checked
    ''' last, so it wins when both Word and Excel are set.
    ''' </summary>
    Private Sub Imprime(IDTurma As Integer, ImpWord As Boolean, ImpExcel As Boolean, Portaria As String, Observacoes As String, AssinaturaServicosAdministracaoEscolar As Boolean)

        Dim tipo As DownloadContentType = DownloadContentType.Pdf

        If ImpWord Then tipo = DownloadContentType.Word
        If ImpExcel Then tipo = DownloadContentType.Excel


        Imprime(IDTurma, tipo, Portaria, Observacoes, AssinaturaServicosAdministracaoEscolar)


    End Sub
    ''' <summary>
    ''' Logs the data access, builds the report page from application and session settings, and
    ''' publishes it.
    ''' </summary>
    Private Sub Imprime(IDTurma As Integer, tipo As DownloadContentType, Portaria As String, Observacoes As String, AssinaturaServicosAdministracaoEscolar As Boolean)

        Cursor = Cursors.WaitCursor

        ' Logging happens before generation, so an access entry is written even if a later step
        ' throws.
        SaveRGPD(New List(Of Integer) From {_IDAluno})

        Dim appHelper = ApplicationHelper.GetFromApplication
        Dim sessao = SessionHelper.GetFromSession

        ' Nearly every argument comes from the application helper: school, professional
        ' configuration and logo settings. The student comes from _IDAluno and the year from the
        ' session.
        GerarMapa_P078c(_IDAluno, IDTurma, sessao.AnoLectivoProfissional.AnoLectivoInteiro, appHelper.Escola.ID, appHelper.Config_profissional.ConfigOrdemNAturalModulos, appHelper.Escola_Profissional.LogotiposRelatoriosDataTable, appHelper.Escola_Profissional.NomeImpressao, appHelper.Escola.TipoOrgaoGestao, appHelper.Config_profissional.LicenciadoNosRelatorios, appHelper.Config_profissional.NomeEmpresaNosRelatorios, appHelper.Config_profissional.MostraLicencaNosRelatorios, appHelper.Config_profissional.AnoCurricular123, Observacoes, Portaria, appHelper.Escola_Profissional.CodigoMISI, tipo, AssinaturaServicosAdministracaoEscolar, appHelper.Escola.TipoChefeServicosAdministrativos)

        ' Stores the published bytes in _pdf, which the PDF property then returns to interface
        ' callers.
        _pdf = PublishWithFileName(_send, tipo, "", "Registo_Percurso_Escolar", False)

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Loads the student's identity, the qualification grades and the FCT hours, then the
    ''' per-module rows from ImprimirMapa078c. It emits one Formula per discipline, each repeating
    ''' the same student header fields, and adds the result as one page. When IDAluno is 0, nothing
    ''' is added.
    ''' </summary>
    Public Sub GerarMapa_P078c(IDAluno As Integer, IDTurma As Integer, AnoLectivoInteiro As Integer, IDDaEscola As Integer, ConfigOrdemNAturalModulos As Boolean, LogotiposRelatoriosDataTable As DataTable, EscolaNomeEscolaImpressao As String, EscolaNomeCargoOrgaoGestao As String, LicenciadoNosRelatorios As String, NomeEmpresaNosRelatorios As String, MostraLicencaNosRelatorios As Boolean, AnoCurricular123 As Boolean, Observacoes As String, Portaria As String, CodigoEscolaMISI As String, tipo As DownloadContentType, AssinaturaServicosAdministracaoEscolar As Boolean, TipoChefeServicosAdministrativos As String)


        Dim AlunoServices As New InovarProfissionalDAL.DAL.AlunoService
        Dim MatriculaService As New InovarProfissionalDAL.DAL.MatriculaService
        Dim OutrosServices As New InovarProfissionalDAL.DAL.UtilService
        Dim HabilitacoesService As New InovarProfissionalDAL.DAL.HabilitacaoService
        Dim TurmaService As New InovarProfissionalDAL.DAL.TurmaService
        Dim CursoService As New InovarProfissionalDAL.DAL.CursoService

        Dim AlunoData_Nascimento As String = ""
        Dim idMatricula As Integer = 0
        Dim AlunoNome_Pai As String = ""
        Dim AlunoNome_Mae As String = ""
        Dim AlunoNumero_Processo As String = ""
        Dim AlunoTelemovel As String = ""
        Dim AlunoNumero_identificacao As String = ""
        Dim AlunoTipo_identificacao As String = ""
        Dim AlunoResidencia As String = ""
        Dim Campo_Naturalidade_concelho As String = ""
        Dim Campo_Naturalidade_freguesia As String = ""
        Dim Campo_Residencia_concelho As String = ""

        'Identificação
        Dim iID As InovarProfissionalDAL.DALIDENT.IdentAluno

        ' A zero student ID skips everything, and no page is added for that call.
        If (IDAluno <> 0) Then

            ' verificar se existe um ano terminus antes do ultimo
            If IDTurma = 0 Then IDTurma = AlunoServices.DaIDTurmaAluno(IDAluno, AnoLectivoInteiro)

            idMatricula = MatriculaService.DaIDMatriculaAluno(IDAluno, IDTurma, "")

            '*********************************************************************
            'Dados do aluno
            iID = New InovarProfissionalDAL.DALIDENT.IdentAluno(IDAluno)

            Dim AlunoNome As String = iID.Nome
            AlunoNome_Pai = iID.Pai
            AlunoNome_Mae = iID.Mae

            AlunoNumero_Processo = iID.NumeroProcesso

            ' The date is formatted with ToShortDateString and stays empty when no birth date is
            ' stored.
            If iID.NascimentoHasValue Then AlunoData_Nascimento = iID.Nascimento.ToShortDateString

            If iID.Id_NaturalidadeHasValue Then
                Dim Campo_Naturalidade_codigo As String = OutrosServices.DaCodFreguesia(iID.Id_Naturalidade)
                ' The concelho is found from the first four characters of the freguesia code,
                ' while the freguesia itself uses the full code.
                Dim Campo_Naturalidade_codigo_final = Mid(Campo_Naturalidade_codigo, 1, 4)
                Campo_Naturalidade_concelho = New InovarDal.DALMISI.Concelhos_Misi(OutrosServices.DaIDConcelho(Campo_Naturalidade_codigo_final)).Concelho
                Campo_Naturalidade_freguesia = New InovarDal.DALMISI.Freguesias_Misi(OutrosServices.DaIDFreguesia(Campo_Naturalidade_codigo)).Freguesia
            End If

            If iID.Id_Freguesia_ResidenciaHasValue Then
                Dim Campo_Residencia_codigo As String = OutrosServices.DaCodFreguesia(iID.Id_Freguesia_Residencia)
                Dim Campo_Residencia_codigo_final = Mid(Campo_Residencia_codigo, 1, 4)
                Campo_Residencia_concelho = New InovarDal.DALMISI.Concelhos_Misi(OutrosServices.DaIDConcelho(Campo_Residencia_codigo_final)).Concelho
            End If

            If iID.Id_TipoDocIdentHasValue Then AlunoTipo_identificacao = OutrosServices.DaTipoIdentificacao(iID.Id_TipoDocIdent, False)

            If iID.OutroDocIdent IsNot DBNull.Value Then AlunoNumero_identificacao = iID.OutroDocIdent

            ' Picks the first phone, in the order Telemovel, TELEFONE1, TELEFONE2, TELEFONE3, that
            ' is neither blank nor "0". If none matches, the phone stays empty.
            If Trim(iID.Telemovel) <> "" And iID.Telemovel <> "0" Then
                AlunoTelemovel = iID.Telemovel
            ElseIf Trim(iID.TELEFONE1) <> "" And iID.TELEFONE1 <> "0" Then
                AlunoTelemovel = iID.TELEFONE1
            ElseIf Trim(iID.TELEFONE2) <> "" And iID.TELEFONE2 <> "0" Then
                AlunoTelemovel = iID.TELEFONE2
            ElseIf Trim(iID.TELEFONE3) <> "" And iID.TELEFONE3 <> "0" Then
                AlunoTelemovel = iID.TELEFONE3
            End If

            AlunoResidencia = UtilsProfissional.FazTexto(iID.Residencia)
            '**********************************************************************


            '**********************************************************************
            'Dados da Habilitacao
            Dim NotaPAP As String = ""
            Dim NomeProjectoPAP As String = ""
            Dim NotaFCT As String = ""
            Dim HorasFCT As String = ""
            Dim Media As String = ""
            Dim ClassificacaoFinalCurso As String = ""
            Dim ClassificacaoFinalCursoPorExtenso As String = ""
            Dim vMediaCausa As String()

            ' Loads the qualification record by matriculation. If one exists, the grades come from
            ' it; otherwise the else branch computes an FCT grade from per-year marks.
            Dim habilitacao As New InovarProfissionalDAL.DAL.Habilitacao(InovarProfissionalDAL.DAL.Habilitacao.Columns.Fk_Matricula, idMatricula)
            If Not habilitacao.IsNew Then
                If habilitacao.PapHasValue Then
                    Dim auxnota As Double = habilitacao.Pap
                    ' The separator test uses the Double's own ToString, so it follows the current
                    ' culture. For example, 14.5 under a dot culture splits into {"14","5"} and
                    ' gives "14.5 ( <words for 14> vírgula <words for 5> )". A whole 14 gives one
                    ' part and "14 ( <words for 14> )".
                    If InStr(auxnota.ToString, ",", CompareMethod.Text) <> 0 Then
                        vMediaCausa = Split(habilitacao.Pap, ",")
                    Else
                        vMediaCausa = Split(habilitacao.Pap, ".")
                    End If
                    If vMediaCausa.Length = 1 Then
                        NotaPAP = habilitacao.Pap & " ( " & OutrosServices.PorExtenso2(habilitacao.Pap) & " )"

                    Else
                        NotaPAP = habilitacao.Pap & " ( " & OutrosServices.PorExtenso2(vMediaCausa(0)) & " vírgula " & OutrosServices.PorExtenso2(vMediaCausa(1)) & " )"
                    End If

                    ' The PAP project name is fetched only when a PAP grade exists, so it stays
                    ' empty otherwise.
                    NomeProjectoPAP = HabilitacoesService.DaNomeProjectoPAP(IDTurma, IDAluno)

                End If

                If habilitacao.FctHasValue Then
                    Dim auxnota As Double = habilitacao.Fct
                    If InStr(auxnota.ToString, ",", CompareMethod.Text) <> 0 Then
                        vMediaCausa = Split(habilitacao.Fct, ",")
                    Else
                        vMediaCausa = Split(habilitacao.Fct, ".")
                    End If
                    If vMediaCausa.Length = 1 Then
                        NotaFCT = habilitacao.Fct & " ( " & OutrosServices.PorExtenso2(habilitacao.Fct) & " )"
                    Else
                        NotaFCT = habilitacao.Fct & " ( " & OutrosServices.PorExtenso2(vMediaCausa(0)) & " vírgula " & OutrosServices.PorExtenso2(vMediaCausa(1)) & " )"
                    End If

                    ' Expects at least three class IDs, because items 0, 1 and 2 are passed
                    ' straight on as the three years of the course.
                    Dim vIDs As List(Of Integer) = TurmaService.DaLista3TurmasCurso(IDTurma, IDDaEscola)

                    Dim LDisciplinas As List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasCurso) = CursoService.DaCargaHorariaDisciplinaFCT(vIDs.Item(0), vIDs.Item(1), vIDs.Item(2), False)

                    Dim totalHorasFCT As Double = 0
                    For Each DC In LDisciplinas
                        totalHorasFCT += DC.HorasTotal
                    Next

                    ' In this branch, HorasFCT is the plain sum of HorasTotal over all FCT
                    ' disciplines, with no "num total de" part.
                    HorasFCT = totalHorasFCT

                End If

                If habilitacao.MediaCursoHasValue Then
                    Dim auxnota As Double = habilitacao.MediaCurso
                    If InStr(auxnota.ToString, ",", CompareMethod.Text) <> 0 Then
                        vMediaCausa = Split(habilitacao.MediaCurso, ",")
                    Else
                        vMediaCausa = Split(habilitacao.MediaCurso, ".")
                    End If
                    If vMediaCausa.Length = 1 Then
                        Media = habilitacao.MediaCurso & " ( " & OutrosServices.PorExtenso2(habilitacao.MediaCurso) & " ) valores "
                    Else
                        Media = habilitacao.MediaCurso & " ( " & OutrosServices.PorExtenso2(vMediaCausa(0)) & " vírgula " & OutrosServices.PorExtenso2(vMediaCausa(1)) & " ) valores "
                    End If

                End If

                ' A stored value of 0 is treated like a missing one, so the second classification
                ' is left empty.
                If habilitacao.MediaCurso_DecLei139HasValue Then
                    If habilitacao.MediaCurso_DecLei139 <> 0 Then
                        Dim auxnota As Double = habilitacao.MediaCurso_DecLei139
                        If InStr(auxnota.ToString, ",", CompareMethod.Text) <> 0 Then
                            vMediaCausa = Split(habilitacao.MediaCurso_DecLei139, ",")
                        Else
                            vMediaCausa = Split(habilitacao.MediaCurso_DecLei139, ".")
                        End If
                        If vMediaCausa.Length = 1 Then
                            ClassificacaoFinalCursoPorExtenso = habilitacao.MediaCurso_DecLei139 & " ( " & OutrosServices.PorExtenso2(habilitacao.MediaCurso_DecLei139) & " ) valores"
                        Else
                            ClassificacaoFinalCursoPorExtenso = habilitacao.MediaCurso_DecLei139 & " ( " & OutrosServices.PorExtenso2(vMediaCausa(0)) & " vírgula " & OutrosServices.PorExtenso2(vMediaCausa(1)) & " ) valores"
                        End If

                    End If
                End If

                ' Joins the course average with the second classification when that exists. For
                ' example, averages 15 and 14 give "15 ( … ) valores  e 14 ( … ) valores (S/ Ed.
                ' Física)". With only the average, the result is just Media.
                ClassificacaoFinalCurso = Media + If(ClassificacaoFinalCursoPorExtenso <> "", " e " & ClassificacaoFinalCursoPorExtenso & " (S/ Ed. Física)", "")

            Else

                ' Without a qualification record, the FCT grade is computed here unless
                ' VerificaAlunoAM_TR returns 1. In that case, NotaFCT and HorasFCT stay empty.
                If MatriculaService.VerificaAlunoAM_TR(idMatricula) <> 1 Then

                    Dim turmaid As Integer = IDTurma

                    Dim LPAFCT = New InovarProfissionalDAL.DAL.TurmaWebService().DaListaAlunosParaAvaliacaoFCT(turmaid, 1, New List(Of Integer) From {IDAluno}, False)

                    If LPAFCT IsNot Nothing Then

                        ' The service is asked for this one student, but the match is still
                        ' searched by FK_Aluno. Nothing is set if the student is absent.
                        Dim paFCT = LPAFCT.Find(Function(x) x.FK_Aluno = IDAluno)

                        If paFCT IsNot Nothing Then

                            Dim NotaFCT1 As Double = paFCT.Nota_1Ano
                            Dim NotaFCT2 As Double = paFCT.Nota_2Ano
                            Dim NotaFCT3 As Double = paFCT.Nota_3Ano

                            Dim vIDs As List(Of Integer) = TurmaService.DaLista3TurmasCurso(IDTurma, IDDaEscola)

                            Dim LDisciplinas As List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasCurso) = CursoService.DaCargaHorariaDisciplinaFCT(vIDs.Item(0), vIDs.Item(1), vIDs.Item(2), False)

                            Dim totalHorasFCT1 As Double = 0
                            Dim totalHorasFCT2 As Double = 0
                            Dim totalHorasFCT3 As Double = 0
                            Dim totalHorasFCT As Double = 0
                            Dim auxtotalHorasFCT As Double = 0
                            For Each DC In LDisciplinas
                                totalHorasFCT1 += DC.Horas1Ano
                                totalHorasFCT2 += DC.Horas2Ano
                                totalHorasFCT3 += DC.Horas3Ano
                            Next

                            ' Total planned FCT hours over all three years, kept before any year
                            ' is zeroed, for the "num total de" text.
                            auxtotalHorasFCT = totalHorasFCT1 + totalHorasFCT2 + totalHorasFCT3

                            ' A year with a zero mark drops its hours, so it counts neither in the
                            ' weighted average nor in the hours done.
                            If NotaFCT1 = 0 Then totalHorasFCT1 = 0
                            If NotaFCT2 = 0 Then totalHorasFCT2 = 0
                            If NotaFCT3 = 0 Then totalHorasFCT3 = 0

                            totalHorasFCT = totalHorasFCT1 + totalHorasFCT2 + totalHorasFCT3

                            ' Hour-weighted average. Example: marks 14, 0 and 17 with 100, 200 and
                            ' 300 hours give x = 1400 + 5100 = 6500 and y = 400. Arredonda then
                            ' rounds 16.25 to 0 decimals, and HorasFCT becomes "400 num total de
                            ' 600".
                            Dim x = NotaFCT1 * totalHorasFCT1 + NotaFCT2 * totalHorasFCT2 + NotaFCT3 * totalHorasFCT3
                            Dim y = totalHorasFCT

                            Dim auxNotaFCTCurso As Integer = 0

                            ' When every year has a zero mark, y is 0, so the division is skipped
                            ' and the grade shown is 0.
                            If y <> 0 Then auxNotaFCTCurso = InovarProfissionalDAL.DAL.UtilService.Arredonda(x / y, 0)

                            NotaFCT = auxNotaFCTCurso & " ( " & OutrosServices.PorExtenso2(auxNotaFCTCurso) & " )"
                            HorasFCT = totalHorasFCT & " num total de " & auxtotalHorasFCT


                        End If

                    End If

                End If

            End If

            '***************************************************************************


            Dim tabela As DataTable = New InovarProfissionalDAL.DAL.ImpressoesServiceNew().ImprimirMapa078c(IDAluno, IDTurma, IDDaEscola, ConfigOrdemNAturalModulos, AnoCurricular123, CodigoEscolaMISI)

            Dim NomeCurso As String = CursoService.DaNomeCursoPelaTurma(IDTurma)
            Dim AnoInicioFim As String = TurmaService.DaAnoInicioFimCurso(IDTurma)

            ' Loads the student's photo by the alumnus foreign key. The same Image instance is
            ' shared by every discipline group below.
            Dim imgFotoDB As Image = New InovarProfissionalDAL.DALIMAGENS.Imagem(InovarProfissionalDAL.DALIMAGENS.Imagem.Fk_AlunoColumn.ColumnName, IDAluno).ImagemX.ToImage

            ' When the admin-services signature is chosen, the sign-off title shown as
            ' CargoDirecaoFinal switches from the management body to the head of administrative
            ' services.
            If AssinaturaServicosAdministracaoEscolar Then
                EscolaNomeCargoOrgaoGestao = TipoChefeServicosAdministrativos
            End If

            Dim formulas As New List(Of RelatorioP078c.Formula)

            Dim RegistosIndividuaisPercursoEscolar = tabela.ToTypedList(Of RelatorioP078c.Formula.RegistoIndividualPercursoEscolar)

            ' Groups rows by Disciplina. Each group becomes one Formula carrying its own rows,
            ' plus copies of all student-level fields, so the report can repeat the header per
            ' discipline.
            For Each gKey In RegistosIndividuaisPercursoEscolar.GroupBy(Function(x) x.Disciplina).ToList
                Dim f = New RelatorioP078c.Formula With {
                    .CargoDirecaoFinal = EscolaNomeCargoOrgaoGestao,
                    .ConcelhoNaturalidade = Campo_Naturalidade_concelho,
                    .ConcelhoResidencia = Campo_Residencia_concelho,
                    .DataNascimento = AlunoData_Nascimento,
                    .FotoAluno = imgFotoDB,
                    .FreguesiaNaturalidade = Campo_Naturalidade_freguesia,
                    .h_horasFCT = If(String.IsNullOrWhiteSpace(HorasFCT), "--", "h"),
                    .HorasFCT = HorasFCT,
                    .NomeAluno = iID.Nome,
                    .AnoInicioFim = AnoInicioFim,
                    .NomeCurso = NomeCurso,
                    .NomeMae = AlunoNome_Mae,
                    .NomePai = AlunoNome_Pai,
                    .NomePAP = NomeProjectoPAP,
                    .NotaFCT = NotaFCT,
                    .NotaPAP = NotaPAP,
                    .NumeroIdentificacao = AlunoNumero_identificacao,
                    .NumProcesso = AlunoNumero_Processo,
                    .Observacoes = Observacoes,
                    .ResidenciaAluno = AlunoResidencia,
                    .TelefoneAluno = AlunoTelemovel,
                    .TipoIdentificacao = AlunoTipo_identificacao,
                    .IDRelatorio = "Mod. P078c",
                    .Portaria = Portaria,
                    .Disciplina = gKey.Key,
                    .ClassificacaoFinalCurso = ClassificacaoFinalCurso,
                    .RegistosIndividuaisPercursoEscolar = gKey.ToList
                }

                formulas.Add(f)

            Next

            Dim rp As New RelatorioP078c

            rp.AddRows(formulas)

            ' Adds the filled report as a page in the chosen format; Imprime publishes the
            ' accumulated output afterwards.
            AddPage(rp, tipo, True)

        End If

    End Sub


    ''' <summary>
    ''' Records one RGPD log entry for the listed students. The entry holds the caller IP, the
    ''' report label built as ButtonText-ButtonToolTip, the session user and the names of the
    ''' personal fields the report shows.
    ''' </summary>
    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))

        ' Field names that should match the personal data GerarMapa_P078c places on the report.
        ' Keep the two in step when fields are added or removed.
        Dim Campos As New List(Of String) From {"Nome", "Data Nascimento", "Telefone", "Tipo Identificação", "Número Identificação", "Freguesia Naturalidade", "Concelho Naturalidade", "Pai", "Mãe", "Morada", "Concelho Residência"}

        Dim UserIP As String = UI.General.GetCallerIP(Me)
        Dim LRGPD_LOG_Entidades As List(Of RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
        Dim RGPD_Logs As New List(Of RGPD_Log)

        Dim relatorio As String = $"{NomeReduzidoRelatorio}-{NomeExtensoRelatorio}"

        RGPD_Logs.Add(RGPD_Helper.BuildLog(UserIP, relatorio, LRGPD_LOG_Entidades, Campos, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        If RGPD_Logs.Any Then
            ' Hands the built logs to the helper's parallel save.
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(RGPD_Logs)
        End If

    End Sub


End Class
