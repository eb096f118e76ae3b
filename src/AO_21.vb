Imports EnsinoBasico.Printing
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarServices.EnsinoBasico

''' <summary>
''' Report button for the transfer bulletin of the student selected in the session. It runs at once,
''' with no pre-print options and no background task.
''' </summary>
Public Class AO_21
  Inherits ButtonTelerik
  Implements IAmReportButton

  Public Property HasObservacoes As Boolean

  ''' <summary>
  ''' Holds Nothing until a print has run in this instance, then the bytes returned by Publish for
  ''' the last run.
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
      ' Passes the class's ToString and the current ButtonText to PrintHelper, which also built
      ' ButtonText in the constructor from the fixed code "AO21".
      Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
    End Get
  End Property

  Public Sub Print(send As Boolean) Implements IAmReportButton.Print
    ' Stored before the click handler runs so that Publish receives it; the flag persists, so a
    ' later button click reuses the last value passed here.
    _send = send

    btPrint_Click()
  End Sub

  Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
    Get
      ' A one-element array: this report is offered only for Ensino Básico.
      Return New InovarServices.EnsinoBasico.NivelEnsino() {
        InovarServices.EnsinoBasico.NivelEnsino.EnsinoBasico
      }
    End Get
  End Property

  Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
    Get
      ' Every ReportDataNeeded value is first added as False, so the dictionary holds a key for
      ' each member and lookups on any member never miss; then only Turma and Aluno are switched
      ' to True.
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
  ''' Defaults to True, so a button click before any call to Print(send) publishes with True.
  ''' </summary>
  Private _send As Boolean = True
  Private _pdf As Byte()
  Private _Tipo As DownloadContentType
  Private _Extensao As String

  Public Sub New()
    ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "AO21")
    ButtonToolTip = "Boletim de Transferência"

    ' Routes the button's print action to the same handler that Print(send) calls, so both paths
    ' share one code path.
    SetActionToPrintClick(AddressOf btPrint_Click)
  End Sub

  Public Overridable Sub btPrint_Click()
    ' Overridable, so a subclass can replace the click behaviour; the base version only delegates
    ' to the private Print.
    Print()
  End Sub

  ''' <summary>
  ''' Only the student is checked before printing.
  ''' </summary>
  Private Sub Print()
    Dim session As SessionHelper = SessionHelper.GetFromSession
    ' A student key of 0 means none is selected: a warning is shown, no report is built and _pdf
    ' keeps its previous value.
    If session.Report.FK_Aluno = 0 Then
      MyMsg.W("Não selecionou o(a) Aluno(a).")
      Return
    End If

    ImprimeMapa063(session.Report.FK_Aluno)
  End Sub

  Private Sub ImprimeMapa063(ByVal pkAluno As Integer)
    Dim [Shared] As New InovarServices.GLOBAL_.UtilService
    Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication
    Dim sesh As SessionHelper = SessionHelper.GetFromSession

    Dim Parametro As New DTOReport
    Dim Relatorio As New Relatorios.Alunos.AN21.Construtor
    ' All identity fields below come from this one record loaded by the student key.
    Dim pObjIdent As New IdentAluno(pkAluno)
    Dim DataNasc As String = ""
    Dim Naturalidade As String = ""

    ' A missing birth date or naturality prints blank. So does a naturality key that finds no
    ' record (IsNew).
    If pObjIdent.NascimentoHasValue Then
      DataNasc = pObjIdent.Nascimento
    End If
    If pObjIdent.Id_NaturalidadePaisHasValue Then
      Dim INAC As New Nacionalidade_Misi(pObjIdent.Id_NaturalidadePais)
      If Not INAC.IsNew Then
        Naturalidade = INAC.Nacionalidade
      End If
    End If

    ' Floor, postal code, municipality, locality and lot number are always printed blank.
    Relatorio.AndarAluno = ""
    Relatorio.AnoLetivo = sesh.AnoLectivo.Texto
    Relatorio.CodigoPostalAluno = ""
    Relatorio.ConcelhoAluno = ""
    Relatorio.DataNascimento = DataNasc
    Relatorio.EnsinoBasico = False
    Relatorio.EstabelecimentoEnsino = app.Escola.Nome
    Relatorio.IDRelatorio = ButtonText
    Relatorio.LocalidadeAluno = ""
    ' The two residence parts are joined with one space, so an empty second part leaves a trailing
    ' space.
    Relatorio.MoradaAluno = pObjIdent.Residencia & " " & pObjIdent.Residencia2
    Relatorio.Naturalidade = Naturalidade
    Dim BLL As New InovarServices.EnsinoBasico.MatriculaService
    ' Enrollment of the session's school year. A result of 0 means none, and NivelEnsino is then
    ' left unset.
    Dim FK_matricula As Integer = BLL.DaIDMatriculaPeloAnoLectivo(pkAluno, SessionHelper.GetFromSession.AnoLectivo.Inteiro)
    If FK_matricula <> 0 Then
      ' Level chain: enrollment, then its school year id, then that year's level key, then the
      ' level's designation.
      Dim IdAnoEscolar = BLL.DaNivelDaMatricula(FK_matricula)

      Dim NOME_ANO_ESCOLAR As New NomeAnoEscolar(IdAnoEscolar)
      Dim NIVEL_ENSINO As New InovarDal.DALMISI.NivelEnsino(NOME_ANO_ESCOLAR.Fk_NivelEnsino)
      Relatorio.NivelEnsino = NIVEL_ENSINO.Designacao
    End If
    Relatorio.NomeAluno = pObjIdent.Nome
    Relatorio.NomeMae = pObjIdent.Mae
    Relatorio.NomePai = pObjIdent.Pai
    Relatorio.NumBI_Cedula = pObjIdent.OutroDocIdent
    Relatorio.NumLote = ""
    Relatorio.NumProcesso = pObjIdent.NumeroProcesso
    ' Both provinces are looked up by key, one for residence and one for the birth province, and
    ' print the loaded record's Designacao.
    Relatorio.ProvinciaMoradaAluno = (New Ao_Provincium(pObjIdent.Fk_ProvinciaResidencia)).Designacao
    Relatorio.ProvinciaNatuaralidadeAluno = (New Ao_Provincium(pObjIdent.Fk_Provincia)).Designacao

    ' The report takes the fully filled builder; fields must be set before this line to appear.
    Dim Report As New Relatorios.Alunos.AN21(Relatorio)
    ' The value returned by Publish is what the PDF property exposes.
    _pdf = Publish(Report, _send)

  End Sub

End Class
