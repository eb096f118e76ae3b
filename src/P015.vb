' Builds a certificate of a student's qualifications for the student and class held in the
' session, fills a Crystal Reports template and either sends the file to the user or publishes it
' on the message bus. A click or the interface Print(send) runs the private Print, which reads the
' student and class and checks them. Administrators then get an options form, and other users get
' PDF defaults; both paths lead to GeraMapa. GeraMapa builds the discipline table, may ask a
' yes/no question, and then calls Imprime. Imprime logs the sensitive-data access, turns the
' grades into text and exports the report. These steps share state only through the private
' fields, so GeraMapa must set _Opcoes, _DT, _IDMatricula and _Frequenta before Imprime reads
' them.
Imports System.Linq.Expressions
Imports Gizmox.WebGUI.Forms
Imports i9.Services
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarProfissionalDAL.DAL
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.EnsinoBasico
Imports MembershipRolesProfiles.RGPD

''' <summary>
''' Report button offered only for the vocational teaching level; it needs a student and a class
''' selected.
''' </summary>
Public Class P015
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Implements IHaveDadosSensiveis '27581

    ''' <summary>
    ''' When True, Imprime sends the exported file to the user; when False it publishes the bytes on
    ''' the bus instead. Print(send) sets it for one call and then resets it.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Bytes of the last export, whatever format was chosen; Nothing until Imprime has run once.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' Copied from the session report selection by Print; zero means nothing is selected and stops
    ''' printing.
    ''' </summary>
    Private _IDAluno As Integer = 0
    Private _IDTurma As Integer = 0

    ''' <summary>
    ''' Output options chosen in GeraMapa and read by Imprime for the export format and file
    ''' extension, so Imprime cannot run before GeraMapa.
    ''' </summary>
    Private _Opcoes As PrePrintDTO
    Private mySession As SessionHelper = SessionHelper.GetFromSession()
    Private app As ApplicationHelper = ApplicationHelper.GetFromApplication()
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
    Private ServicoHabilitacao As New InovarProfissionalDAL.DAL.HabilitacaoService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoMatricula As New InovarProfissionalDAL.DAL.MatriculaService
    Private sEscola As New InovarProfissionalDAL.DAL.EscolaService

    ''' <summary>
    ''' Main data source of the report, produced by ImprimirCertidaoHabilitacoes in GeraMapa.
    ''' </summary>
    Private _DT As DataTable = New DataTable
    Private _IDMatricula As Integer = 0
    ''' <summary>
    ''' Attendance phrase placed in the "Frequencia" formula. It starts as "frequenta" and may
    ''' become "frequentou", "concluiu" or a longer phrase with a date.
    ''' </summary>
    Private _Frequenta As String = ""
    Private _TextoInicial As String = ""

    ''' <summary>
    ''' The button text comes from the school service using the menu name, with "P015" as the report
    ''' code and fallback. A click runs the private Print.
    ''' </summary>
    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P015"
        ButtonToolTip = "Certidão de habilitações"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)

        SetActionToPrintClick(AddressOf Print)
    End Sub
    ''' <summary>
    ''' _send is set only while the private Print runs and goes back to True as soon as it returns.
    ''' The flag therefore affects only an Imprime call made before that return.
    ''' </summary>
    Public Sub [Print](send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub
    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Starts with every ReportDataNeeded value set to False, so callers get a complete map in
    ''' which only Aluno and Turma are requested.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim pedidos = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each need In [Enum].GetValues(GetType(ReportDataNeeded))
                pedidos(CType(need, ReportDataNeeded)) = False
            Next
            ' Colocar NEEDED a TRUE
            pedidos(ReportDataNeeded.Aluno) = True
            pedidos(ReportDataNeeded.Turma) = True

            Return pedidos
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Reads the student and class from the session, warns and stops when either is zero, then
    ''' chooses how the output options are obtained.
    ''' </summary>
    Private Sub [Print]()
        ' Users flagged E_GALMELIO get no report and no message.
        If SessionHelper.GetFromSession.User.E_INOVAR Then Return
        With SessionHelper.GetFromSession()
            _IDAluno = .Report.FK_Aluno
            _IDTurma = .Report.FK_Turma
        End With
        If _IDAluno = 0 Then
            MyMsg.W("Não existe nenhum aluno para Imprimir.", "Impressões")
            Return
        End If
        If _IDTurma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If


        ' Administrators choose options in JEscolherDadosP015, which calls GeraMapa through
        ' PodeImprimir. Everyone else gets a PDF with extension ".pdf" directly.
        If SessionHelper.GetFromSession.User.E_Administrador() Then
            Dim Frm As New JEscolherDadosP015()
            Frm.PodeImprimir = AddressOf GeraMapa
            Frm.PopulateForm()
            Frm.ShowDialog()
        Else
            Dim pre As New PrePrintDTO
            pre.Formato = DownloadContentType.PDF : pre.Extensao = ".pdf"
            GeraMapa(pre)
        End If
    End Sub

    ''' <summary>
    ''' Stores the options, prepares the attendance phrase and the opening text, builds the report
    ''' table, then hands over to Imprime.
    ''' </summary>
    Private Sub GeraMapa(data As PrePrintDTO)
        _Opcoes = data

        _Frequenta = "frequenta"
        _TextoInicial = sEscola.GetTextoInicialCertidaoHabilitacoes(app.Escola.ID)
        ' The enrolment id found here is what Imprime later uses to load the grade record and the
        ' enrolment situation.
        _IDMatricula = ServicoMatricula.DaIDMatriculaAluno(_IDAluno, _IDTurma, "")

        If _IDTurma = 0 Then
            ' ********************************************************************************************************************************
            ' Deve-se ter a certeza que existe turma ***
            Dim DadosMatricula As List(Of Integer) = ServicoMatricula.DaDadosMatriculaAluno(_IDAluno, mySession.AnoLectivoProfissional.AnoLectivoInteiro, 0)
            ' When data is found, index 0 holds the class id and index 1 holds the enrolment id,
            ' so a non-empty list must have both.
            If DadosMatricula.Count <> 0 Then
                ' Existe MATRICULA no ANO SELECIONADO
                _IDTurma = DadosMatricula(0)
                _IDMatricula = DadosMatricula(1)
            End If
            _Frequenta = "frequentou"
            ' ********************************************************************************************************************************
        End If

        ' 2024/05/28 ---------------------------------------------------------
        ' A "Frequenta" tem de ter em conta se a "Turma" é de um ano leivo diferente do que está selecionado
        Dim t = New Turma(_IDTurma)
        ' A class from a different school year than the one selected is written in the past tense.
        ' For example, class year 2022 with 2023 selected gives "frequentou".
        If t.AnoLectivo <> mySession.AnoLectivoProfissional.AnoLectivoInteiro Then
            _Frequenta = "frequentou"
        End If
        ' --------------------------------------------------------------------
        Dim LTurmas As List(Of Integer) = ServicoTurma.DaLista3TurmasCurso(_IDTurma, app.Escola.ID)

        Dim DS As New DataSet
        Dim DT = ServicoHabilitacao.DaListaDisciplinasHabilitacoesDataTable(_IDTurma, _IDAluno, app.Escola.ID, app.Escola_Profissional.CodigoMISI, "")

        Dim DrFCT As DataRow = Nothing
        ' Rows whose Pk_Disciplina matches the discipline with internal code "2" are the
        ' candidates for removal below.
        Dim PKDisciplina = ServicoCurso.GetPKDisciplinaPeloCodigoInterno("2")
        ' ---------------------------------------------------------------
        ' 2024/05/28
        ' Já não exigem que seja a primeira disciplina de FCT que tenha classificação zero para tirar da listagem
        ' Basta ter classificação ZERO e que não seja do primeiro ano de implementação da FCT
        '--------------------------------------
        For Each dr As DataRow In DT.Rows
            ' A missing grade reads as 0 through Try, so it counts as zero. Only the first
            ' matching row whose offer start year is at least the year from
            ' GetAnoLetivoParaPortaria235 is kept for removal. Zero-grade rows from earlier offers
            ' stay in the list.
            If dr.Try("Pk_Disciplina", 0) = PKDisciplina Then
                If dr.Try(Of Double)("ClassificacaoFinal", 0) = 0 Then
                    'RETIRAMOS DA LISTA 
                    Dim AnoLetivoInicial = (New InovarProfissionalDAL.DAL.CursoServiceNew).GetAnoLetivoParaPortaria235("", False)
                    Dim sTurma = New InovarProfissionalDAL.DAL.TurmaWebService
                    Dim AnoInicialOfertaMatricula As Integer = sTurma.GetAnoInicialCursoDaOferta_PelaOfertaOuMatriculaIDTurma(dr.Try("Pk_OfertaCurricular", 0), 0, 0)
                    If AnoInicialOfertaMatricula >= AnoLetivoInicial Then
                        DrFCT = dr
                        Exit For
                    End If
                End If
            End If
        Next
        ' The removal waits until the loop ends, because removing a row while For Each walks
        ' DT.Rows would invalidate the enumeration.
        If DrFCT IsNot Nothing Then DT.Rows.Remove(DrFCT)
        '-------------------------------------
        'FIM 2024/05/28
        ' ---------------------------------------------------------------
        DS.Tables.Add(DT)
        ' Turns the class list and the filtered disciplines into the table the report prints,
        ' using the configured module order and curricular year setting.
        _DT = ServicoImpressoes.ImprimirCertidaoHabilitacoes(LTurmas, _IDAluno, DS, app.Config_profissional.ConfigOrdemNAturalModulos, app.Config_profissional.AnoCurricular123)

        Me.Cursor = Cursors.Default
        If _DT.Rows.Count <> 0 Then
            ' If any row has FaltamModulos other than zero, the user is asked first, and Imprime
            ' runs only from the yes callback. An empty table prints without asking.
            If _DT.Select("FaltamModulos <> 0").Count <> 0 Then
                MyMsg.YN(
                    $"Atenção! {vbCrLf}O(A) aluno(a) não tem todos os módulos concluidos.{vbCrLf}{vbCrLf} - Pretende imprimir ?",
                    "Impressão", AddressOf Imprime)
            Else
                Imprime()
            End If
        Else
            Imprime()
        End If
    End Sub

    ''' <summary>
    ''' Gathers identity data and grades, writes them into the report formulas and exports the
    ''' report. It depends on the fields set by GeraMapa.
    ''' </summary>
    Private Sub Imprime()
        Me.Cursor = Cursors.WaitCursor
        '27581 - Log de acesso a dados sensiveis
        SaveRGPD({_IDAluno}.ToList())

        ' Identity record of the student, used for names, birth data, document and process number.
        Dim ia As New InovarProfissionalDAL.DALIDENT.IdentAluno(_IDAluno)
        Dim sNomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)
        Dim sNome As String = ia.Nome
        Dim sPai As String = ia.Pai
        Dim sMae As String = ia.Mae

        '27163
        Dim AlunoService As New InovarProfissionalDAL.DAL.AlunoService
        Dim zDataNascimento As String = ""
        Dim sFreguesiaConcelhoPais As String = AlunoService.GetTextoFreguesiaConcelho_OU_Pais_ParaReports(ia)

        ' The birth date stays an empty string when none is stored.
        If ia.NascimentoHasValue Then zDataNascimento = ia.Nascimento.ToShortDateString()

        Dim TipoDocIdent As String = ""
        Dim NumeroDoc As String = ""
        If ia.Id_TipoDocIdentHasValue Then TipoDocIdent = ServicoUtil.DaTipoIdentificacao(ia.Id_TipoDocIdent, False)
        If ia.OutroDocIdent IsNot DBNull.Value Then NumeroDoc = ia.OutroDocIdent
        ' With no document type and no number this still prints " com o número ".
        Dim sNumeroIdentificacoa As String = TipoDocIdent & " com o número " & NumeroDoc

        ' Dashes are printed for any grade that has no value or when no qualification record
        ' exists.
        Dim sPAP As String = "---------------"
        Dim sFCT As String = "---------------"
        Dim sMediaCurso As String = "---------------"
        Dim sMediaES As String = "---------------"
        Dim sMediaDL139 As String = ""
        Dim sMediaES_DL139 As String = ""

        Dim sG() As String = Nothing

        ' Qualification record looked up by enrolment id. IsNew means none was found, so every
        ' grade keeps its placeholder.
        With New InovarProfissionalDAL.DAL.Habilitacao(InovarProfissionalDAL.DAL.Habilitacao.Columns.Fk_Matricula, _IDMatricula)
            If Not .IsNew Then
                If .PapHasValue Then
                    ' The decimal separator depends on culture, so the text is split on a comma if
                    ' one is present and on a dot otherwise. For 14,5 the parts "14" and "5" are
                    ' each spelled out with PorExtenso2 and joined by " vírgula ".
                    If InStr(.Pap.ToString, ",", CompareMethod.Text) Then
                        sG = Split(.Pap, ",")
                    Else
                        sG = Split(.Pap, ".")
                    End If
                    If sG.Length = 1 Then
                        ' A whole value gives a single part, so the value itself is spelled out.
                        sPAP = CStr(.Pap) & " " & "( " & ServicoUtil.PorExtenso2(.Pap) & " ) Valores"
                    Else
                        sPAP = CStr(.Pap) & " " & "( " & ServicoUtil.PorExtenso2(CInt(sG(0))) & " vírgula " &
                               ServicoUtil.PorExtenso2(CInt(sG(1))) & " ) Valores"
                    End If
                End If
                If .FctHasValue Then
                    If InStr(.Fct.ToString, ",", CompareMethod.Text) Then
                        sG = Split(.Fct, ",")
                    Else
                        sG = Split(.Fct, ".")
                    End If
                    If sG.Length = 1 Then
                        sFCT = CStr(.Fct) & " " & "( " & ServicoUtil.PorExtenso2(.Fct) & " ) Valores"
                    Else
                        sFCT = CStr(.Fct) & " " & "( " & ServicoUtil.PorExtenso2(CInt(sG(0))) & " vírgula " &
                               ServicoUtil.PorExtenso2(CInt(sG(1))) & " ) Valores"
                    End If
                End If
                If .MediaCursoHasValue Then
                    If InStr(.MediaCurso.ToString, ",", CompareMethod.Text) Then
                        sG = Split(.MediaCurso, ",")
                    Else
                        sG = Split(.MediaCurso, ".")
                    End If
                    If sG.Length = 1 Then
                        sMediaCurso = CStr(.MediaCurso) & " " & "( " & ServicoUtil.PorExtenso2(.MediaCurso) &
                                      " ) Valores"
                    Else
                        sMediaCurso = CStr(.MediaCurso) & " " & "( " & ServicoUtil.PorExtenso2(CInt(sG(0))) &
                                      " vírgula " & ServicoUtil.PorExtenso2(CInt(sG(1))) & " ) Valores"
                    End If

                    ' A course average above 9 marks the course as completed. For example, 9.5 or
                    ' 10 changes the phrase to "concluiu".
                    If .MediaCurso > 9 Then
                        _Frequenta = "concluiu"
                    End If
                End If

                If .MediaCurso_DecLei139HasValue Then
                    ' A stored zero is treated like no value, so the string stays empty and that
                    ' formula prints blank.
                    If .MediaCurso_DecLei139 <> 0 Then
                        If InStr(.MediaCurso_DecLei139.ToString, ",", CompareMethod.Text) Then
                            sG = Split(.MediaCurso_DecLei139, ",")
                        Else
                            sG = Split(.MediaCurso_DecLei139, ".")
                        End If
                        If sG.Length = 1 Then
                            sMediaDL139 = CStr(.MediaCurso_DecLei139) & " " & "( " &
                                          ServicoUtil.PorExtenso2(.MediaCurso_DecLei139) &
                                          " ) Valores"
                        Else
                            sMediaDL139 = CStr(.MediaCurso_DecLei139) & " " & "( " &
                                          ServicoUtil.PorExtenso2(CInt(sG(0))) &
                                          " vírgula " & ServicoUtil.PorExtenso2(CInt(sG(1))) & " ) Valores"
                        End If

                        If .MediaCurso_DecLei139 > 9 Then
                            _Frequenta = "concluiu"
                        End If
                    End If
                End If

                If .MediaAcessoESHasValue Then
                    Dim nRes As Integer = 0
                    ' Values under 20 are taken as a 0–20 scale and converted to points. For
                    ' example, 15.4 × 10 gives 154, and 165 stays 165.
                    If .MediaAcessoES < 20 Then
                        nRes = CInt(.MediaAcessoES * 10)
                    Else
                        nRes = CInt(.MediaAcessoES)
                    End If
                    sMediaES = CStr(nRes) & " " & "( " & ServicoUtil.PorExtenso2(nRes) & " ) Pontos"
                End If
                If .MediaAcessoES_DecLei139HasValue Then
                    If .MediaAcessoES_DecLei139 <> 0 Then
                        Dim nRes As Integer = 0
                        If .MediaAcessoES_DecLei139 < 20 Then
                            nRes = CInt(.MediaAcessoES_DecLei139 * 10)
                        Else
                            nRes = CInt(.MediaAcessoES_DecLei139)
                        End If
                        sMediaES_DL139 = CStr(nRes) & " " & "( " & ServicoUtil.PorExtenso2(nRes) & " ) Pontos"
                    End If
                End If

            End If

            '27163 - 20240220 - turmas a partir de 2023/2024 não levam as classificações do DL 139.
            Dim AnoLetivoInicial = (New InovarProfissionalDAL.DAL.CursoServiceNew).GetAnoLetivoParaPortaria235("", False)
            Dim sTurma = New InovarProfissionalDAL.DAL.TurmaWebService
            ' Classes whose offer starts in or after the year returned above drop both alternative
            ' averages, so those formulas print empty.
            Dim AnoInicialOfertaTurma As Integer = sTurma.GetAnoInicialCursoDaOferta_PelaOfertaOuMatriculaIDTurma(0, 0, _IDTurma)
            If AnoInicialOfertaTurma >= AnoLetivoInicial Then
                sMediaDL139 = ""
                sMediaES_DL139 = ""
            End If
            '///fim da modificação 27163 ****************

            If _Frequenta = "frequenta" Or _Frequenta = "frequentou" Then
                ' The situation comes back as "code#date". Codes 2, 3 and 4 replace the phrase
                ' with a dated one, while any other code keeps "frequenta" or "frequentou". The
                ' three handled codes need the date part to exist.
                Dim sSituacao() As String = Split(ServicoMatricula.DaDadosSituacaoAlunoPelaMatricula(_IDMatricula, True), "#")
                Select Case CInt(sSituacao(0))
                    Case 2
                        _Frequenta = "frequentou até " & sSituacao(1) & " (tendo anulado a matricula nesta data)"
                    Case 3
                        _Frequenta = "frequentou até " & sSituacao(1) & " (tendo sido transferido(a) nesta data)"
                    Case 4
                        _Frequenta = "frequentou até " & sSituacao(1) & " (tendo sido excluído(a) por faltas nesta data)"
                End Select
            ElseIf Trim(.AnoLectivoConclusao) <> "" Then
                ' A completion year such as "2022" produces ", no ano letivo 2022/2023" before the
                ' qualification level text.
                sNomeCurso &= ", no ano letivo " & .AnoLectivoConclusao & "/" & (CInt(.AnoLectivoConclusao) + 1) & ", o que lhe confere o nível 4 de qualificação do Quadro Nacional de Qualificações"
            Else
                sNomeCurso &= ", o que lhe confere o nível 4 de qualificação do Quadro Nacional de Qualificações"
            End If
        End With

        Dim sNomeProjectoPAP As String = ServicoHabilitacao.DaNomeProjectoPAP(_IDTurma, _IDAluno)

        ' Using disposes the report document after export. Subreports 0 and 1 are the footers and
        ' both take the school logo table.
        Using rpt As New P015_Certidao_Concluidos
            rpt.Database.Tables(0).SetDataSource(_DT)

            'Rodape
            rpt.Subreports(0).Database.Tables(0).SetDataSource(app.Escola_Profissional.LogotiposRelatoriosDataTable)

            rpt.Subreports(1).Database.Tables(0).SetDataSource(app.Escola_Profissional.LogotiposRelatoriosDataTable)
            ' Formula text is given as a quoted literal. FazTexto is applied to the free-text
            ' values before quoting, while dates, grades and configuration values go in as they
            ' are.
            rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" &
                            UtilsProfissional.FazTexto(app.Escola_Profissional.NomeImpressao) & "'"

            rpt.DataDefinition.FormulaFields("TextoInicial").Text = "'" & UtilsProfissional.FazTexto(_TextoInicial) & "'"

            '27163 Trocar sNomeAluno por sNome.
            rpt.DataDefinition.FormulaFields("NomeAluno").Text = "'" & UtilsProfissional.FazTexto(sNome) & "'"

            rpt.DataDefinition.FormulaFields("NomePai").Text = "'" & UtilsProfissional.FazTexto(sPai) & "'"
            rpt.DataDefinition.FormulaFields("NomeMae").Text = "'" & UtilsProfissional.FazTexto(sMae) & "'"
            rpt.DataDefinition.FormulaFields("DataNascimento").Text = "'" & zDataNascimento & "'"
            rpt.DataDefinition.FormulaFields("FreguesiaConcelhoPais").Text = "'" & UtilsProfissional.FazTexto(sFreguesiaConcelhoPais) & "'"
            rpt.DataDefinition.FormulaFields("BI").Text = "'" & CStr(sNumeroIdentificacoa) & "'"
            rpt.DataDefinition.FormulaFields("Frequencia").Text = "'" & _Frequenta & "'"
            rpt.DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(sNomeCurso) & "'"
            rpt.DataDefinition.FormulaFields("PAP").Text = "'" & sPAP & "'"
            rpt.DataDefinition.FormulaFields("IdentificacaoPAP").Text = "'" & UtilsProfissional.FazTexto(sNomeProjectoPAP) & "'"
            rpt.DataDefinition.FormulaFields("FCT").Text = "'" & sFCT & "'"
            rpt.DataDefinition.FormulaFields("MediaFinalCurso").Text = "'" & sMediaCurso & "'"
            rpt.DataDefinition.FormulaFields("MediaFinalCursoDL139").Text = "'" & sMediaDL139 & "'"
            rpt.DataDefinition.FormulaFields("MediaAcessoEnsinoSuperior").Text = "'" & sMediaES & "'"
            rpt.DataDefinition.FormulaFields("MediaAcessoEnsinoSuperiorDL139").Text = "'" & sMediaES_DL139 & "'"
            rpt.DataDefinition.FormulaFields("NumProcAluno").Text = "'" & ia.NumeroProcesso & "'"
            rpt.DataDefinition.FormulaFields("ConcelhoEscola").Text =
                "'" & app.Escola_Profissional.EscolaConcelhoFreguesiaImprimir & "'"

            '25796  CHEFE SERVIÇOS ADMINISTRATIVOS
            rpt.DataDefinition.FormulaFields("ChefeSAE").Text =
                            "'" & app.Escola.NomeChefeServicos & "'"
            rpt.DataDefinition.FormulaFields("CargoServicosAdministrativos").Text =
                            "'" & app.Escola.TipoChefeServicosAdministrativos & "'"

            ' An unquoted True or False, so the formula receives a boolean rather than text.
            rpt.DataDefinition.FormulaFields("RelatorioExcel").Text =
                CStr(_Opcoes.Formato = DownloadContentType.Excel) & ""

            'Rodape
            rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P015'"
            rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text =
                "'" & UtilsProfissional.FazTexto(app.Config_profissional.LicenciadoNosRelatorios) &
                "'"
            rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text =
                "'" & app.Config_profissional.NomeEmpresaNosRelatorios & "'"
            rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text =
                CStr(app.Config_profissional.MostraLicencaNosRelatorios) & ""

            ' Exports in the chosen format, so _pdf may hold Word or Excel bytes rather than a
            ' PDF.
            _pdf = rpt.ExportToStream(_Opcoes.Formato.ToCrystalFormat()).ToByteArray
            ' Word output is named with ".doc" instead of the option's extension. The same name
            ' and format are used whether the file is sent or published.
            If _send Then SendFile(_pdf,
                     "Certidao_Concluido{0}".FormatWith(
                         IIf(_Opcoes.Formato = DownloadContentType.Word, ".doc", _Opcoes.Extensao)), _Opcoes.Formato) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Certidao_Concluido", IIf(_Opcoes.Formato = DownloadContentType.Word, ".doc", _Opcoes.Extensao), _Opcoes.Formato))
        End Using
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes one access-log entry listing the sensitive fields this certificate prints, for the
    ''' given students, with the caller's IP, the current user and an action id made from the short
    ''' and full report names.
    ''' </summary>
    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))
        Dim LCampos = (New String() {"Data Nascimento", "Número Identificação", "Nome Pai", "Nome Mãe", "Freguesia Naturalidade", "Concelho Naturalidade"}).ToList()

        Dim llog = New List(Of RGPD_Log)
        Dim le As List(Of RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
        Dim ID_Acao As String = NomeReduzidoRelatorio & "-" & NomeExtensoRelatorio
        llog.Add(RGPD_Helper.BuildLog(General.GetCallerIP(Me), ID_Acao, le, LCampos, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))
        If llog.Any() Then InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(llog)
    End Sub

End Class
