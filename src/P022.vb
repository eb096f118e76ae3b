' Builds the printable contract report for one student in one class and delivers it as a PDF. A
' button click runs the parameterless Print, which reads the student and class ids from the
' session, checks them and opens the pre-print dialog. Its callback, Imprime, loads the contract
' rows for the course's year range, gathers the student's identity, address and contract start
' date, writes an access log entry and hands everything to GetReport. The exported bytes are kept
' for the PDF property and then either sent to the browser or published on the bus, depending on
' the flag set by Print(send). GetReport and GetReportAsStream are shared so the report can be
' built without a button, and a further set of formula fields is filled only when the school's NIF
' passes the IsMELVAREN check.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Gizmox.WebGUI.Forms
Imports InovarDal
Imports InovarDal.DALMISI
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALIDENT
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.CrystalReportsExtensions
Imports MembershipRolesProfiles.RGPD

Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices


Public Class P022
  Inherits ButtonReport_Profissional
  Implements IAmReportButton
  Implements IHaveDadosSensiveis
#Region "Props"
  ''' <summary>
  ''' Chooses between sending the file and publishing it on the bus; defaults to True and is reset
  ''' to True after each Print(send) call, so a plain button click sends the file.
  ''' </summary>
  Private _send As Boolean = True
  ''' <summary>
  ''' Holds the bytes of the last exported PDF; stays Nothing until Imprime reaches the export step.
  ''' </summary>
  Private _pdf() As Byte
  ''' <summary>
  ''' Copied from the session report in Print and read later by the Imprime callback; 0 means
  ''' nothing was selected.
  ''' </summary>
  Private _IDAluno As Integer = 0
  Private _IDTurma As Integer = 0
#End Region

  Public Sub New(nomeMenu As String)
    NomeOriginalBotao = "P022"
    ButtonToolTip = "Contrato de formação"
    ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
    ' A click on the button runs the private parameterless Print, not the interface overload.
    SetActionToPrintClick(AddressOf Print)
  End Sub

  ''' <summary>
  ''' Sets the delivery mode for this call only, then restores the default.
  ''' </summary>
  Public Sub Print(send As Boolean) Implements IAmReportButton.Print
    _send = send
    Print()
    _send = True
  End Sub

#Region "IAmReportButton"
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
      ' Every ReportDataNeeded value gets a key set to False first, so callers can index any
      ' option; only Aluno and Turma are then marked as required.
      Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
      For Each option_ As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
        dict(option_) = False
      Next

      dict(ReportDataNeeded.Aluno) = True
      dict(ReportDataNeeded.Turma) = True

      Return dict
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

  Private Sub Print()
    ' When the session user has E_INOVAR set, nothing happens at all, with no message shown.
    If Not SessionHelper.GetFromSession().User.E_INOVAR Then
      '******************************************************************************************************************************************
      'Contrato de Formação
      '******************************************************************************************************************************************
      Dim SessionH As SessionHelper = SessionHelper.GetFromSession

      _IDAluno = SessionH.Report.FK_Aluno
      _IDTurma = SessionH.Report.FK_Turma
      ' The student is checked before the class, so when both are missing only the student warning
      ' appears.
      If _IDAluno = 0 Then
        MyMsg.W("Não existe nenhum aluno para imprimir.", "Impressões")
        Exit Sub
      End If
      If _IDTurma = 0 Then
        MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
        Exit Sub
      End If

      ' Imprime runs as the dialog's callback; the blank-separator-sheet option offered here comes
      ' back in the DTO and is passed on when the file is sent.
      PrePrint.Open(AddressOf Imprime, {Tuple.Create(PrePrint.Opcao.FolhaEmBrancoSeparar, New Object() {})})

    End If
  End Sub

  Private Sub Imprime(data As PrePrintDTO)
    ' The wait cursor is reset to the default both on the early exit for a missing contract and at
    ' the end.
    Cursor = Cursors.WaitCursor

    Dim AppH As ApplicationHelper = ApplicationHelper.GetFromApplication
    Dim dt As New InovarProfissionalDAL.DAL.ImpressoesService
    Dim dtUtil As New InovarProfissionalDAL.DAL.UtilService
    Dim daCurso As New InovarProfissionalDAL.DAL.CursoService
    Dim daMat As New InovarProfissionalDAL.DAL.MatriculaService
    Dim daTurma As New InovarProfissionalDAL.DAL.TurmaService

    Dim IDCurso As Integer = daCurso.DaIDCursoPelaTurma(_IDTurma)
    Dim IDMatricula As Integer = daMat.DaIDMatriculaAluno(_IDAluno, _IDTurma, "")

    ' The returned string must hold the start year at characters 1-4 and the end year at
    ' characters 6-9, or CInt throws.
    Dim AnoAtual As String = daTurma.DaAnoInicioFimCurso(_IDTurma)


    Dim AnoDe As Integer = CInt(Mid(AnoAtual, 1, 4))
    ' The upper year is the end year minus one; for example, "2023/2026" gives AnoDe 2023 and
    ' AnoAte 2025.
    Dim AnoAte As Integer = CInt(Mid(AnoAtual, 6, 4)) - 1


    Dim dtContrato As DataTable = dt.ImprimirContratoFormacaoCurso(IDCurso, AnoDe, AnoAte, AppH.Escola.ID)
    ' With no contract rows for the course, year range and school, no report is built.
    If dtContrato.Rows.Count = 0 Then
      Cursor = Cursors.Default
      MyMsg.W("Ainda não existe contrato para este curso.", "Impressões")
      Cursor = Cursors.Default
      Exit Sub
    End If

    Dim MoradaAluno As String = ""
    Dim Nif As String = ""
    Dim DadosIdAluno As String = ""
    Dim DataNascimento As String = ""
    Dim Nacionalidade As String = ""
    Dim TipoAutorizacaoResidencia As String = ""
    Dim ValidadeAutorizacaoResidencia As String = ""
    Dim EmitidoPor As String = ""
    Dim Residencia As String = String.Empty
    Dim Concelho As String = String.Empty
    ' Becomes True only for identity document type id 4; GetReport uses it to choose between the
    ' residence-authorisation text and the holder text.
    Dim is_autorizacao As Boolean = False
    Dim dia As String = ""
    Dim mes As String = ""
    Dim ano As String = ""
    Dim matricula As New InovarProfissionalDAL.DAL.Matricula(IDMatricula)
    ' With no contract start date, dia, mes and ano stay empty and the report's date fields come
    ' out blank; otherwise the day and year go through PorExtenso2 and the month through
    ' DaNomeMes.
    If matricula.DataInicioContratoHasValue Then
      dia = dtUtil.PorExtenso2(matricula.DataInicioContrato.Day)
      mes = InovarProfissionalDAL.DAL.UtilService.DaNomeMes(matricula.DataInicioContrato.Month, False, True)
      ano = dtUtil.PorExtenso2(matricula.DataInicioContrato.Year)
    End If
    Dim ident As New InovarProfissionalDAL.DALIDENT.IdentAluno(_IDAluno)

    Dim LFkAlunos As List(Of Integer) = New List(Of Integer)
    LFkAlunos.Add(_IDAluno)
    ' The access log is written for this one student before the data is placed on the report.
    SaveRGPD(LFkAlunos)

    Dim tipoIdent As String = ""
    Dim nIdent As String = ""
    If ident.Id_TipoDocIdentHasValue Then
      tipoIdent = dtUtil.DaTipoIdentificacao(ident.Id_TipoDocIdent, False)
    End If
    ' nIdent stays empty unless the other-document field holds a value other than DBNull.
    If Not ident.OutroDocIdent Is DBNull.Value Then
      nIdent = ident.OutroDocIdent
    End If

    ' Line breaks in the residence are replaced by spaces so the address fits on one line.
    MoradaAluno = Replace(ident.Residencia, vbCrLf, " ")
    If ident.Id_Codigo_PostalHasValue Then
      ' The postal-code data is split on "#" and the code reads three parts, so the string must
      ' contain at least two separators; for example, "Rua A" with parts "4000-001", "Porto" and
      ' "" gives "Rua A 4000-001 Porto".
      Dim Tmp As String() = Split(dtUtil.DaDadosCodigoPostal(ident.Id_Codigo_Postal), "#")
      If Not Tmp(0) = "" Then
        MoradaAluno = MoradaAluno & " " & Tmp(0)
      End If
      If Not Tmp(1) = "" Then
        MoradaAluno = MoradaAluno & " " & Tmp(1)
      End If
      If Not Tmp(2) = "" Then
        MoradaAluno = MoradaAluno & " " & Tmp(2)
      End If
    End If

    Dim dadosMoradaNaturalidade As DTOMoradaNaturalidadeAluno = New InovarProfissionalDAL.DAL.AlunoService().Get_DadosMoradaNaturalidade(_IDAluno)

    Nif = ident.NFiscal.ToString
    DataNascimento = If(ident.NascimentoHasValue, ident.Nascimento.To_ddmmyyyy_ZeroPadded, "")
    If ident.Id_NacionalidadeHasValue Then
      Dim nac As New Nacionalidade_Misi(ident.Id_Nacionalidade)
      ' The nationality name is used only when the record exists; otherwise it stays empty.
      If Not nac.IsNew Then
        Nacionalidade = nac.Nacionalidade
      End If
    End If
    ValidadeAutorizacaoResidencia = If(ident.ValidadeDocIdentHasValue, ident.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded, "")
    ' For document type id 4, the authorisation type and issuer are fixed strings, and the
    ' document's expiry date already read above serves as the authorisation's validity.
    If ident.Id_TipoDocIdent = 4 Then
      TipoAutorizacaoResidencia = "Longa duração"
      EmitidoPor = "AIMA"
      is_autorizacao = True
    End If
    ' Unlike MoradaAluno, this is the raw residence text, without the postal-code parts and with
    ' line breaks kept.
    Residencia = ident.Residencia
    Concelho = dadosMoradaNaturalidade.Residencia.Concelho

    ' The report is disposed when the Using block ends; the PDF bytes are exported first, so the
    ' PDF property still holds them afterwards.
    Using report As P022_Contrato_Formacao = GetReport(dtContrato, dia, mes, ano, ident.Nome, MoradaAluno, tipoIdent, nIdent, Nif,
                                                       DataNascimento, Nacionalidade, TipoAutorizacaoResidencia, ValidadeAutorizacaoResidencia, EmitidoPor, Residencia, Concelho, dadosMoradaNaturalidade.Naturalidade.Estrangeiro, is_autorizacao)

      _pdf = Export(report, DownloadContentType.PDF).ToByteArray
      ' When sending, the file goes out as Contrato_Formacao.pdf with the chosen separator-sheet
      ' option; otherwise the same bytes are published with the session id for other handlers to
      ' print.
      If _send Then SendFileWithFilename(report, "Contrato_Formacao.pdf", DownloadContentType.PDF, data.FolhaEmBrancoSeparar) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Contrato_Formacao", ".pdf", DownloadContentType.PDF))
    End Using

    Cursor = Cursors.Default
  End Sub

  Public Shared Function GetReportAsStream(DT As DataTable, dia As String, mes As String, ano As String, nomeAluno As String, moradaAluno As String, tipoIdent As String,
                                            nIdent As String, formato As ExportFormatType, nif As String, dataNascimento As String, nacionalidade As String,
                                            tipoAutorizacaoResidencia As String, validadeAutorizacaoResidencia As String, emitidoPorAutorizacaoResidencia As String, residencia As String,
                                            concelho As String, isEstrangeiro As Boolean, isAutorizacaoResidencia As Boolean
                                           ) As Stream
    ' Builds the report exactly as GetReport does and exports it in the requested format before
    ' the report is disposed.
    Using report As P022_Contrato_Formacao = GetReport(DT, dia, mes, ano, nomeAluno, moradaAluno, tipoIdent, nIdent, nif, dataNascimento, nacionalidade, tipoAutorizacaoResidencia, validadeAutorizacaoResidencia, emitidoPorAutorizacaoResidencia, residencia, concelho, isEstrangeiro, isAutorizacaoResidencia)
      Return report.ExportToStream(formato)
    End Using
  End Function

  Public Shared Function GetReport(DT As DataTable, dia As String, mes As String, ano As String, nomeAluno As String, moradaAluno As String, tipoIdent As String,
                                            nIdent As String, nif As String, dataNascimento As String, nacionalidade As String,
                                            tipoAutorizacaoResidencia As String, validadeAutorizacaoResidencia As String, emitidoPorAutorizacaoResidencia As String, residencia As String,
                                            concelho As String, isEstrangeiro As Boolean, isAutorizacaoResidencia As Boolean
                                           ) As P022_Contrato_Formacao
    Dim AppH As ApplicationHelper = ApplicationHelper.GetFromApplication
    Dim rep As New P022_Contrato_Formacao
    ' The main table takes the contract rows and both subreports take the school's logo table;
    ' subreports are addressed by position, so their order in the report layout matters.
    rep.Database.Tables(0).SetDataSource(DT)
    rep.Subreports(0).Database.Tables(0).SetDataSource(AppH.Escola_Profissional.LogotiposRelatoriosDataTable)
    rep.Subreports(1).Database.Tables(0).SetDataSource(AppH.Escola_Profissional.LogotiposRelatoriosDataTable)


    Dim nomeEscola As String = AppH.Escola.NomeImpressao
    ' School-level texts go through ToCrystal(True), while day, month, year and the identification
    ' fields are wrapped in single quotes directly as formula string literals; day and year are
    ' also lowercased.
    rep.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = nomeEscola.ToCrystal(True)
    rep.DataDefinition.FormulaFields("NomeEscola").Text = nomeEscola.ToCrystal(True)
    rep.DataDefinition.FormulaFields("NomePresCE").Text = AppH.Escola.NomeOrgaoGestao.ToCrystal(True)
    rep.DataDefinition.FormulaFields("Dia").Text = "'" & LCase(dia) & "'"
    rep.DataDefinition.FormulaFields("Mes").Text = "'" & mes & "'"
    rep.DataDefinition.FormulaFields("Ano").Text = "'" & LCase(ano) & "'"
    ' Uppercase by default; the IsMadeira branch below overwrites this with title case.
    rep.DataDefinition.FormulaFields("NomeAluno").Text = nomeAluno.ToUpper.ToCrystal(True)
    rep.DataDefinition.FormulaFields("MoradaAluno").Text = moradaAluno.ToCrystal(True)
    rep.DataDefinition.FormulaFields("TipoIdentificacao").Text = "'" & tipoIdent & "'"
    rep.DataDefinition.FormulaFields("NumeroIdentificacao").Text = "'" & nIdent & "'"
    rep.DataDefinition.FormulaFields("CargoDireccao").Text = AppH.Escola.TipoOrgaoGestao.ToCrystal(True)

    rep.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P022'"
    rep.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "Licenciado a {0}".FormatWith(AppH.Escola.NomeImpressao).ToCrystal(True)
    rep.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = My.Application.Info.CompanyName.ToCrystal(True)
    ' The licensing footer text is always set, and this configuration value decides whether it is
    ' shown.
    rep.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = AppH.Config_profissional.MostraLicencaNosRelatorios

    ' The result is passed to the report as the IsMadeira formula and also controls whether the
    ' fields below are filled; outside that branch they keep whatever the report layout defines.
    Dim isMadeira As Boolean = Vars.SingularCases.IsMELVAREN(AppH.Escola.NIF)

    rep.SetFormula("IsMadeira", isMadeira)
    If isMadeira Then

      Dim daUtil As New InovarProfissionalDAL.DAL.UtilService
      rep.DataDefinition.FormulaFields("NIFEscola").Text = AppH.Escola_Profissional.NIF.ToCrystal(True)
      rep.DataDefinition.FormulaFields("SedeEscola").Text = AppH.Escola_Profissional.Morada.ToCrystal(True)
      rep.DataDefinition.FormulaFields("TipoDocIdentDiretor").Text = If(AppH.Escola.TipoDocIdent.HasValue, daUtil.DaTipoIdentificacao(AppH.Escola.TipoDocIdent.Value, False), "").ToCrystal(True)
      rep.DataDefinition.FormulaFields("NumeroDocIdentDiretor").Text = AppH.Escola.NumeroDocIdent.ToCrystal(True)
      rep.DataDefinition.FormulaFields("ValidadeDocIdentDiretor").Text = If(AppH.Escola.ValidadeDocIdent.HasValue, AppH.Escola.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded(""), "").ToCrystal(True)

      rep.DataDefinition.FormulaFields("NIF").Text = nif.ToCrystal(True)
      rep.DataDefinition.FormulaFields("DataNascimento").Text = dataNascimento.ToCrystal(True)
      ' The country name is turned into its nationality adjective when a match is found, otherwise
      ' it is printed as given.
      rep.DataDefinition.FormulaFields("Nacionalidade").Text = DaNacionalidadeAdjetivo(nacionalidade).ToCrystal(True)
      ' Lowercasing first matters because ToTitleCase leaves all-caps words unchanged; for
      ' example, "ANA SILVA" becomes "Ana Silva".
      rep.DataDefinition.FormulaFields("NomeAluno").Text = CultureInfo.CurrentCulture.TextInfo.ToTitleCase(nomeAluno.ToLower()).ToCrystal(True)
      ' Replaces the school name set above with a fixed text, for the main report only; subreport
      ' 0 keeps the print name.
      rep.DataDefinition.FormulaFields("NomeEscola").Text = "EXE - Escola Exemplar do Norte".ToCrystal(True)

      ' Only one of the two text formulas is set per report, chosen by the document-type flag;
      ' both take the same validity date.
      If isAutorizacaoResidencia Then
        rep.DataDefinition.FormulaFields("TextoResidenciaEstrangeiro").Text = $"com autorização de residência {tipoAutorizacaoResidencia} válida até {validadeAutorizacaoResidencia}, conforme documento n.º {nIdent}, emitido por {emitidoPorAutorizacaoResidencia}, ".ToCrystal(True)
      Else
        rep.DataDefinition.FormulaFields("TextoPortador").Text = $"portador(A) Do {tipoIdent} n.º {nIdent} válido até {validadeAutorizacaoResidencia}, ".ToCrystal(True)
      End If

      rep.DataDefinition.FormulaFields("EmitidoPor").Text = emitidoPorAutorizacaoResidencia.ToCrystal(True)
      rep.DataDefinition.FormulaFields("Residencia").Text = residencia.ToCrystal(True)
      rep.DataDefinition.FormulaFields("Concelho").Text = concelho.ToCrystal(True)


    End If

    Return rep
  End Function

  ''' <summary>
  ''' Records that this report exposed the address, postal code and identification number of the
  ''' given students, with the caller's IP and the current user as the accessing entity.
  ''' </summary>
  Private Sub SaveRGPD(LFKAlunos As List(Of Integer))
    '' definir campos a guardar
    Dim lCampos As New List(Of String)
    lCampos.Add("Morada")
    lCampos.Add("Código Postal")
    lCampos.Add("Número Identificação")

    Dim listaEntidadeLog As List(Of RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
    Dim listaLog As New List(Of RGPD_Log)

    ' Combines the button text and the tooltip, giving for example "P022-Contrato de formação"
    ' when the button text is just the code.
    Dim NomeRelatorio As String = NomeReduzidoRelatorio & "-" & NomeExtensoRelatorio

    listaLog.Add(RGPD_Helper.BuildLog(General.GetCallerIP(Me), NomeRelatorio, listaEntidadeLog, lCampos, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession().User)))
    If listaLog.Any Then InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(listaLog)
  End Sub

#Region "Helper methods"
  ''' <summary>
  ''' Maps a country name to its nationality adjective, matching the name without regard to case and
  ''' falling back to the input unchanged.
  ''' </summary>
  Private Shared Function DaNacionalidadeAdjetivo(pais As String) As String

    '' tenta-se encontrar correspondencia entre pais e adjetivo de nacionalidade. Se não se encontrar, faz-se devolver o próprio pais.
    Dim nacionalidades = New FSEService().GetNacionalidades()
    ' Keys are Item3 and values Item2 of each nationality tuple; ToDictionary throws if two tuples
    ' have the same Item3 ignoring case, so the service must return unique country names.
    Dim dict = nacionalidades.ToDictionary(Function(t) t.Item3, Function(t) t.Item2, StringComparer.OrdinalIgnoreCase)
    Dim tmp As String = Nothing
    Dim final As String
    If dict.TryGetValue(pais, tmp) Then
      final = tmp
    Else
      final = pais
    End If

    Return final
  End Function
#End Region
End Class
