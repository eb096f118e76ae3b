' Builds a "data update request" PDF form for each selected vocational-course student, merges the
' forms into one file, and either downloads it or publishes it on the message bus. The constructor
' routes the button click to Print. Print copies school and configuration values into fields and
' opens a selection dialog, whose PodeImprimir callback is ConfiguraImpressao. ConfiguraImpressao
' takes the student-to-class map from the session and starts an async task: GeraMapa first writes
' RGPD access logs for the students and their guardians, then renders each student with
' ImprimeMapa056, and MostraResultado delivers the merged file. The _send flag chooses the
' delivery route and is set back to True whenever MostraResultado finishes.
Imports InovarDal.DALEBAS
Imports InovarDal.DALMISI
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALIDENT
Imports i9.Services.Reports
Imports InovarServices.EnsinoBasico
Imports ManuaisEscolares
Imports Telerik.Reporting
Imports System.IO
Imports MembershipRolesProfiles.RGPD
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms

Public Class P056a
  Inherits ButtonReport_Profissional
  Implements IAmReportButton
  Implements IHaveDadosSensiveis
  ''' <summary>
  ''' True makes MostraResultado download the file with SendFile; False makes it publish an
  ''' ImprimeRelatorio message instead. Only the interface Print(send) sets it to False.
  ''' </summary>
  Private _send As Boolean = True
  ''' <summary>
  ''' Merged PDF from the last successful run, exposed through PDF. It stays Nothing until a run
  ''' reaches the merge step.
  ''' </summary>
  Private _pdf As Byte()

  Private ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
  Private ServicoAluno As New InovarProfissionalDAL.DAL.AlunoService
  Private ServicoMatricula As New InovarProfissionalDAL.DAL.MatriculaService
  Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
  ''' <summary>
  ''' School name, logos and licensing settings are copied here in Print, and ImprimeMapa056 reads
  ''' them during the background task.
  ''' </summary>
  Private _AnoLectivoInteiro As Integer = 0
  Private _LogotiposRelatoriosDataTable As New DataTable
  Private _EscolaNomeEscolaImpressao As String = ""
  Private _LicenciadoNosRelatorios As String = ""
  Private _NomeEmpresaNosRelatorios As String = ""
  Private _MostraLicencaNosRelatorios As Boolean = False

  Private _ObservacoesMapa As String = ""
  ''' <summary>
  ''' Student key mapped to class key. Because the student is the dictionary key, each student gets
  ''' exactly one form, for one class.
  ''' </summary>
  Private _ListaPKsAlunosPKsTurmas As New Dictionary(Of Integer, Integer)
  ''' <summary>
  ''' One exported stream per student, added in the order the map's keys enumerate. Print replaces
  ''' the list, so earlier runs do not add pages.
  ''' </summary>
  Private _ListaPDF As New List(Of Stream)
  ''' <summary>
  ''' Caller IP captured in Print and written into every RGPD log built by SaveRGPD.
  ''' </summary>
  Private _IP As String = ""
  ''' <summary>
  ''' Exception text handed from GeraMapa to MostraResultado; an empty or blank value means the task
  ''' succeeded.
  ''' </summary>
  Private _ErroBarraProgresso As String = ""

  ''' <summary>
  ''' The visible text comes from EscolaService using the menu name and the report name, and the
  ''' click goes to the parameterless Print.
  ''' </summary>
  Public Sub New(nomeMenu As String, Optional NomeRelatorioAutilizar As String = "P056a")
    NomeOriginalBotao = NomeRelatorioAutilizar
    ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeRelatorioAutilizar)
    ButtonToolTip = "Pedido de atualização de dados"
    SetActionToPrintClick(AddressOf Print)
  End Sub

  ''' <summary>
  ''' Interface entry point: it stores the delivery choice before running the normal flow, and that
  ''' choice lasts until MostraResultado resets it.
  ''' </summary>
  Public Sub Print(send As Boolean) Implements IAmReportButton.Print
    _send = send
    Print()
  End Sub

  ''' <summary>
  ''' The tooltip text doubles as the long report name, and SaveRGPD joins it with the short name to
  ''' label the log module.
  ''' </summary>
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
  ''' Every ReportDataNeeded value maps to False, so this report asks the caller for none of them; a
  ''' new dictionary is built on each read.
  ''' </summary>
  Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
    Get
      Dim dados As New Dictionary(Of ReportDataNeeded, Boolean)
      For Each nd As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
        dados(nd) = False
      Next
      Return dados
    End Get
  End Property

  ''' <summary>
  ''' Offered only for the CursosProfissionais teaching level.
  ''' </summary>
  Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
    Get
      Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.CursosProfissionais}
    End Get
  End Property

  Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    Get
      Return _pdf
    End Get
  End Property


  Private Sub Print()
    ' Users whose session has E_GALMELIO set never reach the dialog, so nothing is printed or
    ' logged for them.
    If SessionHelper.GetFromSession().User.E_INOVAR = True Then Exit Sub
    ' Session and application values are copied into fields here, before the dialog opens, so the
    ' rendering code reads only these fields.
    Dim sessao = SessionHelper.GetFromSession()
    Dim app = ApplicationHelper.GetFromApplication
    _AnoLectivoInteiro = sessao.AnoLectivoProfissional.AnoLectivoInteiro
    _LogotiposRelatoriosDataTable = app.Escola_Profissional.LogotiposRelatoriosDataTable
    _EscolaNomeEscolaImpressao = app.Escola_Profissional.NomeImpressao
    _LicenciadoNosRelatorios = app.Config_profissional.LicenciadoNosRelatorios
    _NomeEmpresaNosRelatorios = app.Config_profissional.NomeEmpresaNosRelatorios
    _MostraLicencaNosRelatorios = app.Config_profissional.MostraLicencaNosRelatorios

    ' New collections for each run, so students and streams from an earlier run are not mixed in.
    _ListaPKsAlunosPKsTurmas = New Dictionary(Of Integer, Integer)
    _ListaPDF = New List(Of Stream)
    _IP = Extensions.UI.General.GetCallerIP(Me)
    Dim jq As New JEscolherDadosP056
    jq.PopulateForm(False)
    jq.PodeImprimir = New Action(Of Boolean, String, Boolean, Boolean, Boolean, Boolean)(AddressOf ConfiguraImpressao)
    jq.ShowDialog()
  End Sub

  ''' <summary>
  ''' Runs when the dialog confirms. Both branches restore the default cursor and show a warning
  ''' before leaving when their list is Nothing or empty, so no task is started.
  ''' </summary>
  Private Sub ConfiguraImpressao(Todos As Boolean, Observacoes As String, MostraAutorizacaoSaida As Boolean, incluirConsentimentosEE As Boolean, incluirEnquadramentosEE As Boolean, legendaFolhaSeparada As Boolean)
    Me.Cursor = Cursors.WaitCursor
    Dim s = SessionHelper.GetFromSession()
    If Todos = True Then
      If s.ReportProfissional.Reporting_FK_AlunosFK_TurmasFCTEmpresas Is Nothing OrElse s.ReportProfissional.Reporting_FK_AlunosFK_TurmasFCTEmpresas.Count = 0 Then
        Me.Cursor = Cursors.Default
        MyMsg.W("Não existem alunos para imprimir.", "Impressão")
        Exit Sub
      End If
      _ListaPKsAlunosPKsTurmas = s.ReportProfissional.Reporting_FK_AlunosFK_TurmasFCTEmpresas
    Else
      _ListaPKsAlunosPKsTurmas = s.ReportProfissional.Reporting_FK_Aluno_FK_TurmaFCTEmpresas
      If _ListaPKsAlunosPKsTurmas Is Nothing OrElse _ListaPKsAlunosPKsTurmas.Count = 0 Then
        Me.Cursor = Cursors.Default
        MyMsg.W("Não selecionou o aluno que pretende imprimir.", "Impressão")
        Exit Sub
      End If
    End If
    ' The same remarks text is printed on every student's form.
    _ObservacoesMapa = Observacoes
    Me.Cursor = Cursors.Default
    ' GeraMapa runs as the task and MostraResultado runs when the task is marked finished.
    StartAsyncTask(AddressOf GeraMapa, AddressOf MostraResultado, 300, "", Nothing)
  End Sub

  ''' <summary>
  ''' The previous error is cleared first, so an earlier failure is not reported again. The Finally
  ''' block runs even after the Exit Sub in Catch, so SetAsyncTaskAsFinished is always called and
  ''' MostraResultado always runs. If any student fails, the whole batch is reported as an error.
  ''' </summary>
  Private Sub GeraMapa()
    _ErroBarraProgresso = ""
    Try
      If _ListaPKsAlunosPKsTurmas.Count > 0 Then
        ' Keys and Values of the same dictionary enumerate in matching order, so the student list
        ' and class list passed here line up position by position. The RGPD logs are saved before
        ' any form is rendered.
        Dim LFKEE = ServicoMatricula.GetPKEncarregadoEducacao(_ListaPKsAlunosPKsTurmas.Keys.ToList, _ListaPKsAlunosPKsTurmas.Values.ToList)
        SaveRGPD(_ListaPKsAlunosPKsTurmas.Keys.ToList, LFKEE)
      End If

      ' Each student is rendered with its own class key. One exception stops the loop, and the
      ' streams already added are not delivered because MostraResultado reports the error first.
      For Each IDAluno In _ListaPKsAlunosPKsTurmas.Keys
        _ListaPDF.Add(ImprimeMapa056(IDAluno, _ListaPKsAlunosPKsTurmas.Item(IDAluno)))
      Next

    Catch ex As Exception
      _ErroBarraProgresso = ex.ToString
      Exit Sub
    Finally
      SetAsyncTaskAsFinished()
    End Try
  End Sub

  ''' <summary>
  ''' Has three outcomes: show the error text, warn when no stream was produced, or merge and
  ''' deliver the streams. Every path sets _send back to True, so a later plain click downloads
  ''' again.
  ''' </summary>
  Private Sub MostraResultado()

    If Trim(_ErroBarraProgresso) <> "" Then
      MyMsg.Print(_ErroBarraProgresso)
      _send = True
      Exit Sub
    End If
    If _ListaPDF.Count = 0 Then
      Me.Cursor = Cursors.Default
      MyMsg.W("Não existem dados para Imprimir.", "Impressões")
      _send = True
      Exit Sub
    End If
    Me.Cursor = Cursors.WaitCursor

    ' The merged bytes are also kept in _pdf, where the PDF property reads them.
    _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
    ' The download uses the file name Pedido_Actualizacao_Dados.pdf; the bus message carries the
    ' session id, the bytes, and the name and extension separately.
    If _send Then SendFile(_pdf, "Pedido_Actualizacao_Dados.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Pedido_Actualizacao_Dados", ".pdf", DownloadContentType.PDF))
    Me.Cursor = Cursors.Default
    _send = True
  End Sub


  ''' <summary>
  ''' Loads the student record and turns its lookup ids into display text, leaving "" whenever a
  ''' value is missing or the lookup finds no row. It then fills the Crystal Reports formula fields
  ''' and returns the report exported as a PDF stream.
  ''' </summary>
  Private Function ImprimeMapa056(IDAluno As Integer, IdTurma As Integer) As Stream

    Dim StreamMapa As Stream = Nothing
    Dim A As New IdentAluno(IDAluno)

    Dim Distrito As String = ""
    Dim Concelho As String = ""
    Dim Freguesia As String = ""
    ' The default is Feminino, and only Sexo = "M" changes it to Masculino, so any other value,
    ' including an empty one, prints Feminino.
    Dim sexo As String = "Feminino"
    Dim dataEmissao As String = ""
    Dim DocumentoIdentificacaoFICHEIRO As String = ""
    Dim NacionalidadeAluno As String = ""
    Dim NacionalidadeAlunoCedula As String = ""
    Dim NacionalidadeAlunoPassaporte As String = ""

    Dim Naturalidade As String = ""
    Dim NumCedula As String = ""
    Dim NumPassaporte As String = ""
    Dim Nif_Aluno As String = ""
    Dim NumBenef As String = ""
    Dim SistSaude As String = ""
    Dim Nif_Pai As String = ""
    Dim TelemovelPai As String = ""

    Dim Nif_Mae As String = ""
    Dim TelemovelMae As String = ""
    Dim CodPost As String = ""
    Dim TemPC As String = ""
    Dim TemNet As String = ""
    Dim eAse As Integer = 0
    Dim Servicos As String = ""

    Dim NacionalidadeAlunoPai As String = ""
    Dim NacionalidadeAlunoMae As String = ""
    Dim NaturalidadePai As String = ""
    Dim NaturalidadeMae As String = ""
    Dim ProfPai As String = ""
    Dim ProfMae As String = ""

    Dim SocSocial As String = ""
    Dim NumAbonoFamilia As String = ""

    Dim Parentesco As String = ""
    Dim NomeEE As String = ""
    Dim TelefoneEE As String = ""
    Dim N_FiscalEE As String = ""
    Dim AreaProfEE As String = ""
    Dim EmailEE As String = ""
    Dim NacionalidadeEE As String = ""
    Dim NaturalidadeEE As String = ""


    ' Each lookup follows the same pattern: read only when the id has a value, and treat IsNew as
    ' "not found". The birthplace country is also read from the nationality table, using its
    ' Nacionalidade text.
    If A.Id_NaturalidadePaisHasValue Then
      Dim Nac = New Nacionalidade_Misi(A.Id_NaturalidadePais)
      If Not Nac.IsNew Then NacionalidadeAluno = Nac.Nacionalidade
    End If
    If A.Id_NacionalidadeHasValue Then
      Dim Nac = New Nacionalidade_Misi(A.Id_Nacionalidade)
      If Not Nac.IsNew Then NacionalidadeAlunoCedula = Nac.Nacionalidade
    End If

    If A.Id_Nacionalidade_PaiHasValue Then
      Dim Nac = New Nacionalidade_Misi(A.Id_Nacionalidade_Pai)
      If Not Nac.IsNew Then NacionalidadeAlunoPai = Nac.Nacionalidade
    End If
    If A.Id_Nacionalidade_MaeHasValue Then
      Dim Nac = New Nacionalidade_Misi(A.Id_Nacionalidade_Mae)
      If Not Nac.IsNew Then NacionalidadeAlunoMae = Nac.Nacionalidade
    End If

    If A.Id_Naturalidade_PaiHasValue Then
      Dim Nac = New Nacionalidade_Misi(A.Id_Naturalidade_Pai)
      If Not Nac.IsNew Then NaturalidadePai = Nac.Nacionalidade
    End If
    If A.Id_Naturalidade_MaeHasValue Then
      Dim Nac = New Nacionalidade_Misi(A.Id_Naturalidade_Mae)
      If Not Nac.IsNew Then NaturalidadeMae = Nac.Nacionalidade
    End If

    ' Profession needs two lookups: the profession row by code, then its class row through
    ' Classe_Id. Only the class name is printed.
    If A.Codigo_Socio_PaiHasValue Then
      Dim p As New Profissao_Misi(A.Codigo_Socio_Pai)
      If Not p.IsNew Then
        Dim CPr As New ClasseProfissaoMISI(ClasseProfissaoMISI.Columns.CodClasseProf, p.Classe_Id)
        If Not CPr.IsNew Then ProfPai = CPr.Classe_Profissao
      End If
    End If
    If A.Codigo_Socio_MaeHasValue Then
      Dim p As New Profissao_Misi(A.Codigo_Socio_Mae)
      If Not p.IsNew Then
        Dim CPr As New ClasseProfissaoMISI(ClasseProfissaoMISI.Columns.CodClasseProf, p.Classe_Id)
        If Not CPr.IsNew Then ProfMae = CPr.Classe_Profissao
      End If
    End If

    If A.Sexo = "M" Then sexo = "Masculino"
    ' This validity date is formatted with ToShortDateString, so the current culture sets its
    ' format; it is printed in the BIEmissao field.
    If A.ValidadeDocIdentHasValue Then dataEmissao = A.ValidadeDocIdent.ToShortDateString

    DocumentoIdentificacaoFICHEIRO = A.OutroDocIdent

    If A.NFiscalHasValue Then Nif_Aluno = CStr(A.NFiscal)
    ' DBNull columns are skipped, so the local keeps its "" default.
    If Not A.N_Benef Is System.DBNull.Value Then NumBenef = A.N_Benef
    If A.Id_Servico_SocialHasValue Then
      Dim ss As New SistemaSaude(A.Id_Servico_Social)
      If Not ss.IsNew Then SistSaude = ss.Nome
    End If

    If A.NFiscalPAIHasValue Then Nif_Pai = CStr(A.NFiscalPAI)
    If Not A.Telemovel_Pai Is System.DBNull.Value Then TelemovelPai = A.Telemovel_Pai


    If A.NFiscalMAEHasValue Then Nif_Mae = CStr(A.NFiscalMAE)
    If Not A.Telemovel_Mae Is System.DBNull.Value Then TelemovelMae = A.Telemovel_Mae


    If A.SubsidioEntidadeHasValue Then
      ' Entity values 0 and 1 leave SocSocial empty; a description is looked up only for values
      ' above 1.
      If A.SubsidioEntidade > 1 Then SocSocial = (New TipoAbonoFamilium(A.SubsidioEntidade)).Descricao
    End If

    If Not A.SubsidioNumero Is System.DBNull.Value Then NumAbonoFamilia = A.SubsidioNumero


    ' The postal-code lookup returns a "#"-separated string, and a missing id is sent as "0".
    ' Parts 0, 1 and 2 become "p0-p1 p2", so "a#b#c" gives "a-b c". A result with fewer than three
    ' parts makes the indexing throw, which fails the whole batch in GeraMapa.
    Dim IDCodPostal = ServicoUtil.DaDadosCodigoPostal(Utils.VerificaCampoNuloVemDaBaseDados(A.Id_Codigo_Postal, "0"))
    Dim T = Split(IDCodPostal, "#")
    CodPost = T(0)
    CodPost &= "-" & T(1)
    CodPost &= " " & T(2)

    '-Dados Identificativos do Aluno
    Dim IdFreguesia As Integer = 0
    If A.Id_Freguesia_ResidenciaHasValue Then
      IdFreguesia = A.Id_Freguesia_Residencia
    End If

    ' The first four characters of the parish code form the municipality code and the first two
    ' form the district code; for example, "123456" gives "1234" and "12". Mid returns whatever
    ' characters exist when the code is shorter.
    Dim Cod_Frg As String = ServicoUtil.DaCodFreguesia(Utils.VerificaCampoNuloVemDaBaseDados(IdFreguesia, 0))
    Dim CodConcelho = Mid(Cod_Frg, 1, 4)
    Dim CodDist = Mid(Cod_Frg, 1, 2)

    Dim co As New Concelhos_Misi(ServicoUtil.DaIDConcelho(CodConcelho))
    Dim Fr As New Freguesias_Misi(ServicoUtil.DaIDFreguesia(Cod_Frg))
    Dim Dst As New Distritos_Misi(ServicoUtil.DaIDDistrito(CodDist))

    If Not co.IsNew Then Concelho = co.Concelho
    If Not Fr.IsNew Then Freguesia = Fr.Freguesia
    If Not Dst.IsNew Then Distrito = Dst.Distrito

    Dim m As Matricula
    ' A result of 0 means no enrolment was found. The If below treats any non-zero value as True,
    ' so without an enrolment the ASE level, guardian and computer/internet fields stay at their
    ' defaults.
    Dim IdMatricula As Integer = ServicoMatricula.DaIDMatriculaAluno(IDAluno, IdTurma, "")

    Dim MoradaPais As String = ""
    Dim MoradaMae As String = ""
    Dim MoradaEE As String = ""
    Dim TelefonePai As String = ""
    Dim TelMae As String = ""
    Dim TelEE As String = ""

    Dim ParentescoPai As String = ""
    Dim ParentescoMae As String = ""
    Dim ParentescoEE As String = ""
    Dim CP As New List(Of String)
    ' Employment-situation and education-level codes are read here and later turn into checkbox
    ' field names. The guardian's employment code a1 stays 0.
    Dim sp As Integer = A.Id_SituacaoEmp_Pai
    Dim sm As Integer = A.Id_SituacaoEmp_Mae
    Dim a1 As Integer = 0
    Dim ap As Integer = A.Codigo_Nivel_Pai
    Dim am As Integer = A.Codigo_Nivel_Mae
    Dim iDocIdentBi As String = ""
    If A.Id_TipoDocIdentHasValue Then iDocIdentBi = ServicoUtil.DaTipoIdentificacao(A.Id_TipoDocIdent, False)

    If IdMatricula Then
      m = New Matricula(IdMatricula)
      If Not m.IsNew Then
        If Not m.EscalaoAse Is System.DBNull.Value Then eAse = m.EscalaoAse
      End If

      If m.EncarregadoEducacaoHasValue Then
        ' The guardian data list is read by position: 0 kinship id, 1 name, 8 phone, 10 email, 11
        ' tax number, 12 nationality id, 13 birthplace id, 18 profession code. If CP.Count means
        ' the list is not empty, and each If CInt(...) skips a lookup when the id is 0.
        CP = ServicoMatricula.DaDadosEncarregadoEducacao(m.EncarregadoEducacao)
        If CP.Count Then
          Dim Par As New Parentesco_Misi(CInt(CP.Item(0)))
          If Not Par.IsNew Then ParentescoEE = Par.Parentesco
          NomeEE = CP.Item(1)

          TelefoneEE = CP.Item(8)
          N_FiscalEE = CP.Item(11)

          EmailEE = CP.Item(10)
          If CInt(CP.Item(13)) Then
            Dim Nac = New Nacionalidade_Misi(CInt(CP.Item(13)))
            If Not Nac.IsNew Then NaturalidadeEE = Nac.Nacionalidade
          End If
          If CInt(CP.Item(12)) Then
            Dim Nac = New Nacionalidade_Misi(CInt(CP.Item(12)))
            If Not Nac.IsNew Then NacionalidadeEE = Nac.Nacionalidade
          End If
          If CInt(CP.Item(18)) Then
            Dim Prof As New Profissao_Misi(CInt(CP.Item(18)))
            If Not Prof.IsNew Then
              Dim CPr As New ClasseProfissaoMISI(ClasseProfissaoMISI.Columns.CodClasseProf, Prof.Classe_Id)
              If Not CPr.IsNew Then AreaProfEE = CPr.Classe_Profissao
            End If
          End If
        End If
      End If

      ' In a single-line If, the Else belongs to the inner If, so Sim/Não is set only when the
      ' value is present; otherwise the field stays "".
      If m.TemComputadorHasValue Then If m.TemComputador = True Then TemPC = "Sim" Else TemPC = "Não"
      If m.TemInternetHasValue Then If m.TemInternet = True Then TemNet = "Sim" Else TemNet = "Não"
    End If

    ' Using disposes the report once it is exported; the stream is created before disposal and
    ' returned afterwards.
    Using P056 As New P056_Pedido_Actualizacao_Dados
      ' Both subreports get the logo table: subreport 0 also receives the school name, and
      ' subreport 1 receives the footer and licensing fields.
      P056.Subreports.Item(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
      P056.Subreports.Item(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

      ' Each value is wrapped in single quotes so the formula evaluates to a string literal;
      ' FazTexto is applied to the free-text values.
      P056.Subreports.Item(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(_EscolaNomeEscolaImpressao) & "'"

      P056.DataDefinition.FormulaFields("NomeAluno").Text = "'" & FazTexto(A.Nome) & "'"
      P056.DataDefinition.FormulaFields("Numero").Text = "'" & A.NumeroProcesso & "'"
      P056.DataDefinition.FormulaFields("Sexo").Text = "'" & sexo & "'"
      P056.DataDefinition.FormulaFields("DataNascimento").Text = "'" & A.Nascimento & "'"

      P056.DataDefinition.FormulaFields("TipoDocIdent").Text = "'" & iDocIdentBi & "'"
      P056.DataDefinition.FormulaFields("NumBI").Text = "'" & DocumentoIdentificacaoFICHEIRO & "'"
      P056.DataDefinition.FormulaFields("BIEmissao").Text = "'" & dataEmissao & "'"
      P056.DataDefinition.FormulaFields("BIArquivoIdentificacao").Text = "'" & NacionalidadeAlunoPassaporte & "'"

      P056.DataDefinition.FormulaFields("NaturalidadeAluno").Text = "'" & FazTexto(NacionalidadeAluno) & "'"
      P056.DataDefinition.FormulaFields("NacionalidadeAluno").Text = "'" & FazTexto(NacionalidadeAlunoCedula) & "'"
      P056.DataDefinition.FormulaFields("NumCedula").Text = "'" & FazTexto(NumCedula) & "'"
      P056.DataDefinition.FormulaFields("NumPassaporte").Text = "'" & FazTexto(NumPassaporte) & "'"

      P056.DataDefinition.FormulaFields("Nif_Aluno").Text = "'" & Nif_Aluno & "'"

      P056.DataDefinition.FormulaFields("ResidenciaAluno").Text = "'" & FazTexto(A.Residencia) & "'"
      P056.DataDefinition.FormulaFields("CodigoPostalAluno").Text = "'" & FazTexto(CodPost) & "'"
      P056.DataDefinition.FormulaFields("DistritoAluno").Text = "'" & FazTexto(Distrito) & "'"
      P056.DataDefinition.FormulaFields("ConcelhoAluno").Text = "'" & FazTexto(Concelho) & "'"
      P056.DataDefinition.FormulaFields("FreguesiaAluno").Text = "'" & FazTexto(Freguesia) & "'"

      P056.DataDefinition.FormulaFields("TelefoneAluno").Text = "'" & A.TELEFONE1 & "'"
      P056.DataDefinition.FormulaFields("TelemovelAluno").Text = "'" & A.Telemovel & "'"
      P056.DataDefinition.FormulaFields("EmailAluno").Text = "'" & FazTexto(A.Email) & "'"

      P056.DataDefinition.FormulaFields("TemPC").Text = "'" & TemPC & "'"
      P056.DataDefinition.FormulaFields("TemNet").Text = "'" & TemNet & "'"

      P056.DataDefinition.FormulaFields("NumBeneficiario").Text = "'" & NumBenef & "'"
      P056.DataDefinition.FormulaFields("SistemaSaude").Text = "'" & SistSaude & "'"


      P056.DataDefinition.FormulaFields("SegSocialOuADSE").Text = "'" & SocSocial & "'"
      P056.DataDefinition.FormulaFields("NumSegSocialOuADSE").Text = "'" & NumAbonoFamilia & "'"

      P056.DataDefinition.FormulaFields("NomePai").Text = "'" & FazTexto(A.Pai) & "'"
      P056.DataDefinition.FormulaFields("Nif_Pai").Text = "'" & Nif_Pai & "'"
      P056.DataDefinition.FormulaFields("TelefonePai").Text = "'" & TelemovelPai & "'"
      P056.DataDefinition.FormulaFields("NacionalidadePai").Text = "'" & NacionalidadeAlunoPai & "'"
      P056.DataDefinition.FormulaFields("NaturalidadePai").Text = "'" & NaturalidadePai & "'"
      P056.DataDefinition.FormulaFields("AreaProfPai").Text = "'" & ProfPai & "'"
      P056.DataDefinition.FormulaFields("EmailPai").Text = "'" & FazTexto(A.Email_Pai) & "'"

      P056.DataDefinition.FormulaFields("NomeMae").Text = "'" & FazTexto(A.Mae) & "'"
      P056.DataDefinition.FormulaFields("Nif_Mae").Text = "'" & Nif_Mae & "'"
      P056.DataDefinition.FormulaFields("TelefoneMae").Text = "'" & TelemovelMae & "'"
      P056.DataDefinition.FormulaFields("NacionalidadeMae").Text = "'" & NacionalidadeAlunoMae & "'"
      P056.DataDefinition.FormulaFields("Naturalidade").Text = "'" & NaturalidadeMae & "'"
      P056.DataDefinition.FormulaFields("AreaProfMae").Text = "'" & ProfMae & "'"
      P056.DataDefinition.FormulaFields("EmailMae").Text = "'" & FazTexto(A.Email_Mae) & "'"

      P056.DataDefinition.FormulaFields("GrauParentescoEE").Text = "'" & ParentescoEE & "'"
      P056.DataDefinition.FormulaFields("NomeEE").Text = "'" & FazTexto(NomeEE) & "'"
      P056.DataDefinition.FormulaFields("Nif_EE").Text = "'" & N_FiscalEE & "'"
      P056.DataDefinition.FormulaFields("TelefoneEE").Text = "'" & TelefoneEE & "'"
      P056.DataDefinition.FormulaFields("NacionalidadeEE").Text = "'" & NacionalidadeEE & "'"
      P056.DataDefinition.FormulaFields("NaturalidadeEE").Text = "'" & NaturalidadeEE & "'"
      P056.DataDefinition.FormulaFields("AreaProfEE").Text = "'" & AreaProfEE & "'"
      P056.DataDefinition.FormulaFields("EmailEE").Text = "'" & FazTexto(EmailEE) & "'"

      P056.DataDefinition.FormulaFields("Observacoes").Text = "'" & FazTexto(_ObservacoesMapa) & "'"

      ''Para Rodape dos Relatorios
      P056.Subreports.Item(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P056'"
      P056.Subreports.Item(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(_LicenciadoNosRelatorios) & "'"
      P056.Subreports.Item(1).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(_NomeEmpresaNosRelatorios) & "'"
      ' The Boolean is concatenated without quotes, so the formula gets True or False as a boolean
      ' value rather than a string.
      P056.Subreports.Item(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & _MostraLicencaNosRelatorios & ""

      ' Builds checkbox field names from the codes, drops empty names, and sets each remaining
      ' field to the literal 'x' as a tick mark (the quoted text is not the lambda variable). For
      ' example, sp = 4 gives DesempregadoPai. The guardian always gets OutraProfEE, because 0 is
      ' not a key, and SemHabEE.
      Dim lista As String() = {DaCampoProf(sp, "Pai"), DaCampoProf(sm, "Mae"), DaCampoProf(a1, "EE"), DaCampoHab(ap, "Pai"), DaCampoHab(am, "Mae"), DaCampoHab(0, "EE")}
      lista.Where(Function(x) x <> "").ToList.ForEach(Sub(x) P056.DataDefinition.FormulaFields(x).Text = "'x'")

      StreamMapa = P056.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
    End Using
    Return StreamMapa
  End Function

  ''' <summary>
  ''' Maps an employment-situation code to a formula field name with the person suffix appended;
  ''' codes 8 and 9 both map to OutraProf. OutraProf plus the suffix is passed as the fallback for
  ''' any other code.
  ''' </summary>
  Private Function DaCampoProf(idSituacaoEmprego As Integer, ator As String) As String
    Dim RET = Extensions.Collections.Dictionaries.Try(New Dictionary(Of Integer, String) _
      From {{1, "TrabContaOutrem" & ator}, {2, "TrabContaOutremIso" & ator}, {3, "TrabContaOutremEmpregador" & ator}, {4, "Desempregado" & ator}, {5,
      "Estudante" & ator}, {6, "Domestico" & ator}, {7, "Reformado" & ator}, {8, "OutraProf" & ator}, {9, "OutraProf" & ator}}, idSituacaoEmprego,
            ("OutraProf" & ator))
    Return RET
  End Function

  ''' <summary>
  ''' Maps an education-level code to a field name with the person suffix. Codes 4 and 11 are absent
  ''' from the table and, like any other unlisted code, use the OutraHab fallback; for example, 5
  ''' with "Pai" gives SecPai.
  ''' </summary>
  Private Function DaCampoHab(idSituacaoEmprego As Integer, ator As String) As String
    Dim RET = Extensions.Collections.Dictionaries.Try(New Dictionary(Of Integer, String) _
      From {{0, "SemHab" & ator}, {1, "1Ciclo" & ator}, {2, "2Ciclo" & ator}, {3, "3Ciclo" & ator}, {5, "Sec" & ator}, {6, "PosGrad" & ator}, {7,
      "Bachar" & ator}, {8, "Licen" & ator}, {9, "Mest" & ator}, {10, "Doutu" & ator}, {12, "OutraHab" & ator}, {13, "OutraHab" & ator}}, idSituacaoEmprego,
                                                      ("OutraHab" & ator))
    Return RET
  End Function

  ''' <summary>
  ''' Records which personal-data categories this report exposes. One log covers all listed students
  ''' with 28 category labels (student, father and mother); a second log, written only when guardian
  ''' keys were found, covers the guardians with 6 labels. Both logs carry the caller IP, the module
  ''' label and the session user.
  ''' </summary>
  Private Sub SaveRGPD(LFKAlunos As List(Of Integer), LFKEE As List(Of Integer))
    If LFKAlunos.Count Then
      Dim CNAluno = {"Sexo", "Data Nascimento", "Doc. Identificação", "NIF", "Naturalidade", "Nacionalidade", "Morada", "Código Postal", "Distrito", "Concelho", "Freguesia", "Telefone",
         "Telemóvel", "Email", "NISS", "Nº Sistema Saúde",
         "Telefone Pai", "Email Pai", "NIF Pai", "Nacionalidade Pai", "Naturalidade Pai", "Área Profissional Pai",
         "Telefone Mãe", "Email Mãe", "NIF Mãe", "Nacionalidade Mãe", "Naturalidade Mãe", "Área Profissional Mãe"}.ToList
      Dim Alunos As List(Of RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
      Dim Logs As New List(Of RGPD_Log)
      Dim Modulo = NomeReduzidoRelatorio & "-" & NomeExtensoRelatorio
      Logs.Add(RGPD_Helper.BuildLog(_IP, Modulo, Alunos, CNAluno, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))
      If Logs.Any Then InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(Logs)
      ' The label list is reused here for the guardian categories, and the entities come from the
      ' guardian keys rather than the student keys.
      If LFKEE.Count Then
        CNAluno = {"Telefone EE", "Email EE", "NIF EE", "Nacionalidade EE", "Naturalidade EE", "Área Profissional EE"}.ToList
        Alunos = InovarServices.RGPD_Helper.GetEntidadesEncEduProfissional(LFKEE)
        Logs = New List(Of RGPD_Log)
        Logs.Add(RGPD_Helper.BuildLog(_IP, Modulo, Alunos, CNAluno, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))
        If Logs.Any Then InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(Logs)
      End If
    End If
  End Sub

End Class
