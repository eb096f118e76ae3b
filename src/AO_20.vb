' Builds a student data-update report, for one selected student or for every enrolled student of
' the selected class, and publishes the collected pages as one document. A click, or
' Print(Boolean), opens the PrePrint options dialog, which calls back Print(PrePrintDTO). That
' method validates the session selection, and StartPrinting copies the ids and output format into
' a MyData object. It then runs StartPrintTask through ASyncTask with DoFinalWork as the
' follow-up. StartPrintTask calls GenerateReport once per student, and each call fills a fresh
' AN20 builder and adds one page. DoFinalWork publishes all pages into _pdf, using _send, _Tipo
' and _Extensao, which are set before the task starts.
Imports EnsinoBasico.Printing
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarServices.EnsinoBasico

Public Class AO_20
  Inherits ButtonTelerik
  Implements IAmReportButton

  ''' <summary>
  ''' When True, GenerateReport overwrites the builder's Obs with the dialog's Observacoes text,
  ''' replacing the title-plus-footer text it composed earlier.
  ''' </summary>
  Public Property HasObservacoes As Boolean

  ''' <summary>
  ''' Holds the bytes returned by Publish in DoFinalWork; it stays Nothing until a print run has
  ''' finished.
  ''' </summary>
  Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    Get
      Return _pdf
    End Get
  End Property

  Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
    Get
      Return ButtonToolTip
    End Get
  End Property

  Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
    Get
      ' Derived from the type's ToString and the button text; GenerateReport also writes it into
      ' IDRelatorio and compares it with "EB008a".
      Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
    End Get
  End Property

  ''' <summary>
  ''' Stores the send flag, then takes the same dialog path as a click; the flag is only read later,
  ''' when DoFinalWork publishes.
  ''' </summary>
  Public Sub Print(send As Boolean) Implements IAmReportButton.Print
    _send = send

    btPrint_Click()
  End Sub

  Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
    Get
      Return New NivelEnsino() {
        NivelEnsino.EnsinoBasico
      }
    End Get
  End Property

  Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
    Get
      ' Every ReportDataNeeded value starts as False and only Turma and Aluno are switched on;
      ' indexer assignment, unlike Add, simply overwrites a key that is already present.
      Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
      For Each i In [Enum].GetValues(GetType(ReportDataNeeded))
        result(CType(i, ReportDataNeeded)) = False
      Next

      result(ReportDataNeeded.Turma) = True
      result(ReportDataNeeded.Aluno) = True
      Return result
    End Get
  End Property

  ''' <summary>
  ''' Defaults to True, so a print started by clicking, without Print(Boolean), publishes with send
  ''' set.
  ''' </summary>
  Private _send As Boolean = True
  Private _pdf As Byte()
  ''' <summary>
  ''' Parameter object handed to the background task; the class key is fixed at construction, while
  ''' enrolment and student keys stay writable so StartPrintTask can reuse one instance for each
  ''' student.
  ''' </summary>
  Private Class MyData
    Inherits DTOReport
    Public Config As PrePrintDTO

    Private _PK_Turma As Integer
    Public ReadOnly Property PK_Turma As Integer
      Get
        Return _PK_Turma
      End Get
    End Property

    Private _PK_Matricula As Integer
    Public Property PK_Matricula As Integer
      Get
        Return _PK_Matricula
      End Get
      Set
        _PK_Matricula = Value
      End Set
    End Property

    Private _PK_Aluno As Integer
    Public Property PK_Aluno As Integer
      Get
        Return _PK_Aluno
      End Get
      Set
        _PK_Aluno = Value
      End Set
    End Property

    Public Sub New(pkTurma As Integer, pkMatricula As Integer, pkAluno As Integer, config As PrePrintDTO)
      _PK_Turma = pkTurma
      Me.PK_Matricula = pkMatricula
      Me.PK_Aluno = pkAluno
      Me.Config = config
    End Sub
  End Class

  ''' <summary>
  ''' Format and extension chosen in the dialog; StartPrinting sets them before the task runs, and
  ''' both GenerateReport (AddPage) and DoFinalWork (Publish) read them.
  ''' </summary>
  Private _Tipo As DownloadContentType
  Private _Extensao As String
  Public Sub New()
    ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "AO20")
    ButtonToolTip = "Pedido de atualização de dados"

    SetActionToPrintClick(AddressOf btPrint_Click)
  End Sub


  Public Overridable Sub btPrint_Click()
    ' The dialog offers all-students, guardian signature, observations title and renewal footer
    ' options, and passes the user's choices to Print(PrePrintDTO).
    PrePrint.Open(AddressOf Print, New PrePrint.Opcao() {PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.AssinaturaEncEdc, PrePrint.Opcao.TituloParaObservacoes, PrePrint.Opcao.TituloRodapeBoletimRenovacao})
  End Sub

  Public Sub Print(data As PrePrintDTO)
    ' A failed validation ends here without starting any task.
    If BadDataOn(data.TodosAlunos) Then
      Return
    End If

    StartPrinting(data)
  End Sub

  Private Function BadDataOn(todosAlunos As Boolean) As Boolean
    Dim errors As New Dictionary(Of String, Boolean)
    Dim session As SessionHelper = SessionHelper.GetFromSession

    errors(MyMsg.MyWarnings.NaoSelecionouATurma.GetDescription) = session.Report.FK_Turma = 0
    ' IsIn is true when either FK_Aluno or FK_Matricula is 0, so both must be set for a
    ' single-student print.
    errors(MyMsg.MyWarnings.NaoSelecionouOAluno.GetDescription) = Not todosAlunos AndAlso (0).IsIn(session.Report.FK_Aluno, session.Report.FK_Matricula)

    Return Utils.BadDataOn(errors)
  End Function

  Private Sub StartPrinting(data As PrePrintDTO)
    Dim sessao As SessionHelper = SessionHelper.GetFromSession
    _Tipo = data.Formato
    _Extensao = data.Extensao

    ' Takes the session ids at this moment, so later changes to the session selection don't affect
    ' the task already started.
    Dim Param As New MyData(sessao.Report.FK_Turma, sessao.Report.FK_Matricula, sessao.Report.FK_Aluno, data)

    Dim task As New ASyncTask(300, "", Nothing)
    ' The lambda adapts Run's Object argument to StartPrintTask's MyData parameter; DoFinalWork is
    ' passed as the callback that follows the work.
    task.Run(Sub(i As Object) StartPrintTask(i), Param, AddressOf DoFinalWork)
  End Sub

  Private Sub StartPrintTask(param As MyData)
    ' For all students, each pair from the service gives an enrolment key (Key) and a student key
    ' (Value). The same param is overwritten before each GenerateReport, which adds one page per
    ' pair. A class with no enrolled pairs adds no pages.
    If param.Config.TodosAlunos Then
      Dim coisa As New MatriculasNovoLayoutService
      For Each i In coisa.Get_PKsMatriculaEAlunoDaTurma_Matriculados(param.PK_Turma)
        param.PK_Matricula = i.Key
        param.PK_Aluno = i.Value

        GenerateReport(param)
      Next
    Else
      GenerateReport(param)
    End If
  End Sub

  ''' <summary>
  ''' Publishes every page added by GenerateReport in this run, showing a wait cursor while it does
  ''' so.
  ''' </summary>
  Private Sub DoFinalWork()
    Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

    _pdf = Publish(_send, _Tipo, _Extensao, "", False)

    Cursor = Gizmox.WebGUI.Forms.Cursors.Default
  End Sub

  ''' <summary>
  ''' Loads the student's identity and enrolment by key, turns lookup ids into display text, fills
  ''' the builder and appends one page in the chosen format.
  ''' </summary>
  Private Sub GenerateReport(param As MyData)
    Dim [shared] As New InovarServices.GLOBAL_.UtilService

    Dim ServiceEscola As New InovarServices.GLOBAL_.EscolaService
    Dim reportConstrutor As New Relatorios.Alunos.AN20.Construtor
    Dim ident As New InovarDal.DALIDENT.IdentAluno(param.PK_Aluno)

    ' Any value other than "F", including an empty one, is printed as "Masculino".
    Dim sexo As String = "Masculino"
    If ident.Sexo = "F" Then
      sexo = "Feminino"
    End If

    Dim DocIdentidade As String = ident.OutroDocIdent
    Dim DtValidade As String = ""
    Dim Descr As String = ""

    ' The document description and validity are only looked up when another identity document is
    ' present; otherwise both stay empty.
    If DocIdentidade <> "" Then
      If ident.Id_ArquivoHasValue Then
        Descr = (New InovarDal.DALMISI.ArquivoIdentificacao(ident.Id_Arquivo)).Descr
      End If
      If ident.ValidadeDocIdentHasValue Then
        DtValidade = ident.ValidadeDocIdent.ToShortDateString
      End If
    End If

    Dim Provincia As String = (New InovarDal.DALMISI.Ao_Provincium(ident.Fk_Provincia)).Designacao

    Dim Nac As InovarDal.DALMISI.Nacionalidade_Misi = New InovarDal.DALMISI.Nacionalidade_Misi(ident.Id_Nacionalidade)
    ' TryGetValue falls back to "" when the nationality lookup gives no value.
    Dim Nacionalidade As String = [shared].TryGetValue(Of String)(Nac.Nacionalidade, "")

    Dim Computador As String = ""
    Dim Internet As String = ""
    Dim ObjMat As New InovarDal.DALENSINOBASICO.Matricula(param.PK_Matricula)
    ' The computer and internet answers stay empty when unset, so the report does not show an
    ' unanswered question as "Não".
    If ObjMat.TemComputadorHasValue Then
      Computador = If(ObjMat.TemComputador = True, "Sim", "Não")
    End If
    If ObjMat.TemInternetHasValue Then
      Internet = If(ObjMat.TemInternet = True, "Sim", "Não")
    End If

    Nac = New InovarDal.DALMISI.Nacionalidade_Misi(ident.Id_Naturalidade_Pai)
    Dim NaturalidadePai As String = [shared].TryGetValue(Of String)(Nac.Nacionalidade, "")

    Nac = New InovarDal.DALMISI.Nacionalidade_Misi(ident.Id_Nacionalidade_Pai)
    Dim NacionalidadePai As String = [shared].TryGetValue(Of String)(Nac.Nacionalidade, "")

    Nac = New InovarDal.DALMISI.Nacionalidade_Misi(ident.Id_Naturalidade_Mae)
    Dim NaturalidadeMae As String = [shared].TryGetValue(Of String)(Nac.Nacionalidade, "")

    Nac = New InovarDal.DALMISI.Nacionalidade_Misi(ident.Id_Nacionalidade_Mae)
    Dim NacionalidadeMae As String = [shared].TryGetValue(Of String)(Nac.Nacionalidade, "")

    Dim ProfissaoPai As String = ""
    Dim ProfissaoMae As String = ""

    ' Profession lookups run only when a code is set; otherwise the text stays empty.
    If ident.Codigo_Socio_PaiHasValue Then
      ProfissaoPai = (New InovarDal.DALMISI.Profissao_Misi(ident.Codigo_Socio_Pai)).Profissao
    End If
    If ident.Codigo_Socio_MaeHasValue Then
      ProfissaoMae = (New InovarDal.DALMISI.Profissao_Misi(ident.Codigo_Socio_Mae)).Profissao
    End If

    Dim GrauParentescoEE As String = ""
    Dim NomeEE As String = ""
    Dim TelefoneEE As String = ""
    Dim TelemovelEE As String = ""
    Dim NifEE As String = ""
    Dim NacionalidadeEE As String = ""
    Dim NaturalidadeEE As String = ""
    Dim ProfissaoEE As String = ""
    Dim EmailEE As String = ""

    ' The guardian ids default to 0. DaCampoProf has no key 0, so with no guardian no employment
    ' box is marked; DaCampoHab does map 0, which is why the guardian's education field is guarded
    ' further down.
    Dim IdSituacaoEmpregoEE As Integer = 0
    Dim IdSituacaoEmpregoPai As Integer = ident.Id_SituacaoEmp_Pai
    Dim IdSituacaoEmpregoMae As Integer = ident.Id_SituacaoEmp_Mae
    Dim IdFormacaoProfissionalEE As Integer = 0

    Dim IdHabilitacoesPai As Integer = ident.Codigo_Nivel_Pai
    Dim IdHabilitacoesMae As Integer = ident.Codigo_Nivel_Mae

    ' Every guardian field, including residence and province, is filled only when the enrolment
    ' has a guardian; otherwise the empty defaults above are printed.
    If ObjMat.Fk_EncarregadoEducacaoHasValue Then
      Dim objEncEduc As New InovarDal.DALIDENT.EncarregadoEducacao(ObjMat.Fk_EncarregadoEducacao)
      Dim Parentesco As New InovarDal.DALMISI.Parentesco_Misi(objEncEduc.Tipo)
      IdSituacaoEmpregoEE = objEncEduc.Fk_SituacaoEmprego
      IdFormacaoProfissionalEE = objEncEduc.Fk_FormacaoProfissional

      GrauParentescoEE = Parentesco.Parentesco
      NomeEE = objEncEduc.Nome
      TelefoneEE = objEncEduc.Telefone
      TelemovelEE = objEncEduc.Telemovel
      NifEE = objEncEduc.Nif
      EmailEE = objEncEduc.Email

      If objEncEduc.Fk_NacionalidadeHasValue Then
        NacionalidadeEE = (New InovarDal.DALMISI.Nacionalidade_Misi(objEncEduc.Fk_Nacionalidade)).Nacionalidade
      End If

      If objEncEduc.Fk_NaturalidadeHasValue Then
        NaturalidadeEE = (New InovarDal.DALMISI.Nacionalidade_Misi(objEncEduc.Fk_Naturalidade)).Nacionalidade
      End If

      If objEncEduc.Fk_ProfissaoHasValue Then
        ProfissaoEE = (New InovarDal.DALMISI.Profissao_Misi(objEncEduc.Fk_Profissao)).Profissao
      End If

      reportConstrutor.ResidenciaEE = objEncEduc.Residencia
      If objEncEduc.Fk_ProvinciaHasValue Then
        Dim ProvinciaEE As New InovarDal.DALMISI.Ao_Provincium(objEncEduc.Fk_Provincia)
        ' CodPostalEE receives the province designation, not a postal code.
        reportConstrutor.CodPostalEE = ProvinciaEE.Designacao
      End If
    End If

    Dim ServicoSocial As String = ""
    If ident.Id_Servico_SocialHasValue Then
      ServicoSocial = (New InovarDal.DALMISI.SistemaSaude(ident.Id_Servico_Social)).Nome
    End If

    ' SubsidioEntidade 2 fills NumSS and 3 fills NumCGA; any other value leaves both unset.
    If ident.SubsidioEntidade = 2 Then
      reportConstrutor.NumSS = ident.SubsidioNumero
    End If
    If ident.SubsidioEntidade = 3 Then
      reportConstrutor.NumCGA = ident.SubsidioNumero
    End If

    Dim TpIdent As New InovarDal.DALENSINOBASICO.Z_TipoIdentificacao(ident.Id_TipoDocIdent)
    reportConstrutor.SiglaDoc = TpIdent.Abreviatura

    reportConstrutor.TCEC = Computador
    reportConstrutor.TIEC = Internet

    reportConstrutor.Escola = (New InovarServices.GLOBAL_.EscolaService).DaNomeEscolaPelaTurma(param.PK_Turma)
    reportConstrutor.NumProcesso = ident.NumeroProcesso
    reportConstrutor.Nome = ident.Nome
    reportConstrutor.Sexo = sexo
    reportConstrutor.DataNascimento = ident.Nascimento
    reportConstrutor.NIF = ident.NFiscal
    reportConstrutor.CC = DocIdentidade
    reportConstrutor.ArquivoIdentificacao = Descr
    reportConstrutor.Validade = DtValidade

    reportConstrutor.NumCedula = ident.Cedula
    reportConstrutor.NumPassaporte = ident.Passaporte
    reportConstrutor.Naturalidade = Provincia
    reportConstrutor.Nacionalidade = Nacionalidade

    ' Joined with a space, so an empty second line leaves a trailing space.
    reportConstrutor.Residencia = ident.Residencia & " " & ident.Residencia2
    Dim Provinciaa As String = (New InovarDal.DALMISI.Ao_Provincium(ident.Fk_ProvinciaResidencia)).Designacao
    reportConstrutor.CodigoPostal = Provinciaa
    reportConstrutor.Telefone = ident.TELEFONE1
    reportConstrutor.Telemovel = ident.Telemovel
    reportConstrutor.EMAIL = ident.Email
    reportConstrutor.TCEC = Computador
    reportConstrutor.TIEC = Internet

    reportConstrutor.NomePai = ident.Pai

    ' String.Join keeps the separator even when one number is empty, e.g. mobile "912" with no
    ' landline gives "912 / ".
    reportConstrutor.TelefonePai = String.Join(" / ", {ident.Telemovel_Pai, ident.TELEFONE2})

    reportConstrutor.NIFPai = ident.NFiscalPAI
    reportConstrutor.NacionalidadePai = NacionalidadePai
    reportConstrutor.NaturalidadePai = NaturalidadePai
    reportConstrutor.ProfissaoPai = ProfissaoPai
    Dim ProvinciaPai As String = (New InovarDal.DALMISI.Ao_Provincium(ident.Fk_ProvinciaPai)).Designacao
    reportConstrutor.CodPostalPai = ProvinciaPai
    reportConstrutor.ResidenciaPai = ident.MoradaPai
    reportConstrutor.EntidadePatronalPai = ident.EntidadeEmpregadoraPai

    reportConstrutor.NomeMae = ident.Mae

    reportConstrutor.TelefoneMae = String.Join(" / ", {ident.Telemovel_Mae, ident.TELEFONE3})

    reportConstrutor.NIFMae = ident.NFiscalMAE
    reportConstrutor.NacionalidadeMae = NacionalidadeMae
    reportConstrutor.NaturalidadeMae = NaturalidadeMae
    reportConstrutor.ProfissaoMae = ProfissaoMae
    Dim ProvinciaMae As String = (New InovarDal.DALMISI.Ao_Provincium(ident.Fk_ProvinciaMae)).Designacao
    reportConstrutor.CodPostalMae = ProvinciaMae
    reportConstrutor.ResidenciaMae = ident.MoradaMae
    reportConstrutor.EntidadePatronalMae = ident.EntidadeEmpregadoraMae

    reportConstrutor.GrauParentescoEE = GrauParentescoEE
    reportConstrutor.NomeEE = NomeEE
    reportConstrutor.TelefoneEE = String.Join(" / ", {TelemovelEE, TelefoneEE})
    reportConstrutor.NIFEE = NifEE
    reportConstrutor.NacionalidadeEE = NacionalidadeEE
    reportConstrutor.NaturalidadeEE = NaturalidadeEE
    reportConstrutor.ProfissaoEE = ProfissaoEE

    reportConstrutor.SistemaSaude = ServicoSocial
    reportConstrutor.NumBeneficiario = ident.N_Benef

    reportConstrutor.EmailPai = ident.Email_Pai
    reportConstrutor.EmailMae = ident.Email_Mae
    reportConstrutor.EmailEE = EmailEE

    reportConstrutor.ImprimirAssEE = param.Config.AssinaturaEncEdc
    ' The default observations text is the dialog's title followed by the renewal footer text.
    reportConstrutor.Obs = param.Config.TituloParaObservacoes & " " & param.Config.TextoRodaPEBoletimRenovacao

    Dim vec As New List(Of String)
    ' Each helper returns the name of a builder property to mark, or "" when the code is not in
    ' its map.
    Dim camposPai = DaCampoProf(IdSituacaoEmpregoPai, "Pai")
    Dim camposMae = DaCampoProf(IdSituacaoEmpregoMae, "Mae")
    Dim camposEE = DaCampoProf(IdSituacaoEmpregoEE, "EE")

    Dim HabilitacoesPai = DaCampoHab(IdHabilitacoesPai, "Pai")
    Dim HabilitacoesMae = DaCampoHab(IdHabilitacoesMae, "Mae")
    ' Without a guardian, IdFormacaoProfissionalEE is 0, which would map to "SemHabEE", so the
    ' field is forced to "" instead.
    Dim HabilitacoesEE = If(ObjMat.Fk_EncarregadoEducacaoHasValue, DaCampoHab(IdFormacaoProfissionalEE, "EE"), "")

    vec.Add(camposPai)
    vec.Add(camposMae)
    vec.Add(camposEE)

    vec.Add(HabilitacoesPai)
    vec.Add(HabilitacoesMae)
    vec.Add(HabilitacoesEE)

    ' Empty names from unmapped codes are dropped before marking.
    Dim ListaMarcar As List(Of String) = vec.Where(Function(x) x <> "").ToList
    atribuirCoisas(ListaMarcar, reportConstrutor)

    If HasObservacoes Then
      reportConstrutor.Obs = param.Config.Observacoes
    End If

    ' The travel section is hidden for exactly one school NIF and shown for all others.
    reportConstrutor.ExibirDeslocacao = param.MyApp.Escola.NIF <> 500224226

    reportConstrutor.IDRelatorio = NomeReduzidoRelatorio
    ' True only when the short report name is exactly "EB008a".
    reportConstrutor.ImprimeRelatorioEB008a = NomeReduzidoRelatorio = "EB008a"

    Dim report As New Relatorios.Alunos.AN20.Relatorio
    report.SetConstrutor(reportConstrutor)

    ' Pages build up across calls until DoFinalWork publishes them.
    AddPage(report, _Tipo)
  End Sub

  ''' <summary>
  ''' Turns an employment situation code into a property name by adding the actor suffix, e.g. 4
  ''' with "Mae" gives "DesemprMae". Codes 8 and 9 both give "Outra" plus the suffix, and any other
  ''' code, including 0, gives "".
  ''' </summary>
  Private Function DaCampoProf(idSituacaoEmprego As Integer, ator As String) As String
    Dim daQuemE As New Dictionary(Of Integer, String) From {
        {1, "TrabContaOutrem" & ator},
        {2, "TrabContaPropriaIsolado" & ator},
        {3, "TrabContaPropriaEmpregador" & ator},
        {4, "Desempr" & ator},
        {5, "Estudan" & ator},
        {6, "Domestico" & ator},
        {7, "Reformado" & ator},
        {8, "Outra" & ator},
        {9, "Outra" & ator}
      }

    Return daQuemE.Try(idSituacaoEmprego, "")
  End Function

  ''' <summary>
  ''' Receives education level codes despite the parameter name, e.g. 8 with "Pai" gives "LicenPai".
  ''' Codes 12 and 13 share "OutraHab", and codes 4, 11 and anything not listed give "".
  ''' </summary>
  Private Function DaCampoHab(idSituacaoEmprego As Integer, ator As String) As String
    Dim tipos As New Dictionary(Of Integer, String) From {
        {0, "SemHab" & ator},
        {1, "PrimeiroCiclo" & ator},
        {2, "SegundoCiclo" & ator},
        {3, "TerceiroCiclo" & ator},
        {5, "Sec" & ator},
        {6, "PosGrad" & ator},
        {7, "Bachar" & ator},
        {8, "Licen" & ator},
        {9, "Mestr" & ator},
        {10, "Dout" & ator},
        {12, "OutraHab" & ator},
        {13, "OutraHab" & ator}
      }

    Return tipos.Try(idSituacaoEmprego, "")
  End Function

  ''' <summary>
  ''' Scans the builder's public properties by reflection and sets "X" on each writable one whose
  ''' name appears in lDados. Names that match no property are silently ignored, and duplicate names
  ''' mark the same property once.
  ''' </summary>
  Private Sub atribuirCoisas(lDados As IEnumerable(Of String), ByRef construtor As Relatorios.Alunos.AN20.Construtor)
    Dim properties() As System.Reflection.PropertyInfo = construtor.GetType().GetProperties()

    For Each Item In properties
      If lDados.Contains(Item.Name.ToString) Then
        If construtor.GetType().GetProperty(Item.Name).CanWrite Then
          construtor.GetType().GetProperty(Item.Name).SetValue(construtor, "X")
        End If
      End If
    Next
  End Sub

End Class
