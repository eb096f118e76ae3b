' Prints a student's diploma request as a Crystal Reports document and records the access in an
' RGPD log. Print checks the data, captures the user entity, caller IP and view name, and then
' calls ImprimeMapa004. That method loads the student's active secondary qualification, latest
' enrolment, course and qualifications. It prints only when the student has qualifications and has
' completed the twelfth year. It fills the main report and two subreports, then either sends a PDF
' download or stores the bytes and publishes them on the bus. The RGPD log is written afterwards
' using the fields that Print captured.
Imports InovarMais.Core.Extensions
Imports InovarServices.CrystalReportsExtensions

Public Class S04 : Inherits ButtonTelerik : Implements IAmReportButton, IHaveDadosSensiveis

  ''' <summary>
  ''' True by default, so a click sends a download; Print(send) set to False keeps the bytes in _pdf
  ''' and publishes them instead.
  ''' </summary>
  Private _send As Boolean = True
  Private _pdf As Byte()

  ''' <summary>
  ''' These three fields are captured in Print and read only by SaveRGPDLog, so Print must run
  ''' before any log is written.
  ''' </summary>
  Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
  Private _ip As String
  Private _vista As String

  Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    Get
      Return _pdf
    End Get
  End Property


#Region "Construtor"

  Public Sub New()

    Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S04")
    Me.ButtonToolTip = "Requerimento de diploma"

    Me.SetActionToPrintClick(AddressOf Print)

  End Sub

#End Region

  Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
    Get
      Return Me.ButtonToolTip
    End Get
  End Property

  Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
    Get
      Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
    End Get
  End Property

  Public Sub Print(send As Boolean) Implements IAmReportButton.Print
    _send = send
    Print()
  End Sub

  Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
    Get
      ' Returns an empty array, so no teaching level is listed for this report.
      Return {}
    End Get
  End Property

  Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
    Get
      Dim lista As New Dictionary(Of ReportDataNeeded, Boolean)

      ' Every ReportDataNeeded key is present and none is flagged.
      For Each item As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
        lista(item) = False
      Next

      Return lista

    End Get
  End Property

  Private Sub Print()

    Dim Faltas As New Dictionary(Of String, Boolean)
    SessionHelper.GetFromSession()

    ' Printing continues only when BadDataOn returns False for the Faltas dictionary.
    If Utils.BadDataOn(Faltas) = False Then
      _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
      _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
      _vista = Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio
      Imprime()
    End If

  End Sub

  Private Sub Imprime()

    ImprimeMapa004()

  End Sub

  Private Sub ImprimeMapa004()
    Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

    Dim session = SessionHelper.GetFromSession
    Dim appH = ApplicationHelper.GetFromApplication
    ' Takes the first qualification row for the session's student whose Activo is not 0. If there
    ' is none, the method just restores the cursor.
    Dim qHabilitacoes = InovarDal.DALIDENT.DB.Select.From(InovarDal.DALIDENT.HabilitacoesSecundario.Schema) _
      .Where(InovarDal.DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(session.Report.FK_Aluno) _
      .And(InovarDal.DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteAsCollection(Of InovarDal.DALIDENT.HabilitacoesSecundarioCollection).FirstOrDefault

    If Not qHabilitacoes Is Nothing Then

      Dim alunoService As New InovarServices.GLOBAL_.AlunoService
      Dim currService As New InovarServices.EnsinoSecundario.CurriculosService
      Dim utilServ As New InovarServices.GLOBAL_.UtilService
      ' The latest enrolment is the one with the highest Pk_Matricula; it supplies both the course
      ' and the student id.
      Dim _matricula = (New InovarDal.DALENSINOBASICO.MatriculaCollection).Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno, session.Report.FK_Aluno).OrderByDesc(InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula).Load.FirstOrDefault

      Dim _curso = currService.DaCursoDaMatricula(_matricula.Pk_Matricula)
      Dim qAluno As New InovarDal.DALIDENT.IdentAluno(_matricula.Fk_Aluno)

      Dim habil As InovarServices.DALDTOs.DTOHabilitacoesSecundario
      ' Qualifications are read for the curriculum of the active row found above.
      habil = alunoService.DaHabilitacoesSecundario(qAluno.Pk_IdentAluno, qHabilitacoes.Fk_Curriculo)

      ' There are three outcomes: no qualifications gives a warning, a course not completed
      ' (Transita12Ano False) gives another warning, and only the remaining case prints.
      If habil Is Nothing Then
        MyMsg.W("O(a) aluno(a) selecionado(a) não tem habilitações.")
      ElseIf habil.Transita12Ano = False Then
        MyMsg.W("O(a) aluno(a) selecionado(a) ainda não completou o curso.")
      Else
        Dim dto = (New InovarServices.EnsinoBasico.AlunoService).Get_DadosMoradaNaturalidade(_matricula.Fk_Aluno)

        Using report As New SEC004_Requerimento

          ' Subreport 0 takes the school logo as its data source and the school name as a formula.
          report.Subreports(0).Database.Tables(0).SetDataSource(appH.Logo)

          report.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text =
            appH.Escola.NomeImpressao.ToCrystal(True)

          report.SetFormula("AnoLectivoConclusao", session.AnoLectivo.Texto)
          report.SetFormula("CargoDireccao", appH.Escola.TipoOrgaoGestao)
          report.SetFormula("Concelho", dto.Naturalidade.Concelho)
          ' Joins the day number, the month name from DaNomeMes and the year with " de ".
          report.SetFormula("Data", Now.Day & " de " & utilServ.DaNomeMes(Now.Month, False) & " de " & Now.Year)
          report.SetFormula("DataDespacho", Now.To_ddmmyyyy_ZeroPadded)
          report.SetFormula("DataNascimento", qAluno.Nascimento.To_ddmmyyyy_ZeroPadded)
          report.SetFormula("Escola", appH.Escola.Nome)
          report.SetFormula("Freguesia", dto.Naturalidade.Freguesia)
          report.SetFormula("Local", appH.Escola.LocalidadeImpressao)
          report.SetFormula("LocalidadeEscola", appH.Escola.LocalidadeImpressao)
          ' Removes "Curso" wherever it appears, so "Curso de Ciências" becomes " de Ciências".
          report.SetFormula("NivelEnsino", _curso.Nome.Replace("Curso", ""))
          report.SetFormula("NomeAluno", qAluno.Nome)
          report.SetFormula("NomeMae", qAluno.Mae)
          report.SetFormula("NomePai", qAluno.Pai)
          report.SetFormula("NumProcesso", CStr(qAluno.NumeroProcesso))
          report.SetFormula("Estrangeiro", dto.Naturalidade.Estrangeiro)
          report.SetFormula("Naturalidade", dto.Naturalidade.NaturalidadePais)

          ' The single quotes make the text a string literal in the Crystal formula; subreport 1
          ' also gets the school's address and contact fields.
          report.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'S04'"
          report.Subreports(1).DataDefinition.FormulaFields("MoradaEscola").Text = String.Concat(appH.Escola.Morada, " - ", appH.Escola.CodigoPostal).ToCrystal(True)
          report.Subreports(1).DataDefinition.FormulaFields("TelEscola").Text = appH.Escola.Telefone.ToCrystal(True)
          report.Subreports(1).DataDefinition.FormulaFields("FaxEscola").Text = appH.Escola.Fax.ToCrystal(True)
          report.Subreports(1).DataDefinition.FormulaFields("EmailEscola").Text = appH.Escola.Email.ToCrystal(True)

          If _send Then
            Me.SendFile(report.ExportToStream(InovarMais.Core.Shared.DownloadContentType.PDF.ToCrystalFormat), Me.NomeReduzidoRelatorio & ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF)
          Else
            _pdf = report.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat).ToByteArray(8192)
            Bus.Publish(Of EnsinoBasico.Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(Me.SessionId, _pdf, Me.NomeReduzidoRelatorio, ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
          End If

          ' Reached after export in both branches, so every document that is produced is logged.
          SaveRGPDLog(qAluno)
          report.Close()

        End Using
        ' Restored here for the printing path; the final reset also covers the early exits and the
        ' warnings.
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default

      End If

    End If

    Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
  End Sub

  Private Sub SaveRGPDLog(aluno As InovarDal.DALIDENT.IdentAluno)
    ' Skips logging for a missing student or one that was never saved.
    If Not aluno Is Nothing AndAlso Not aluno.IsNew Then
      ' Date of birth is recorded as the sensitive field exposed, matching the DataNascimento
      ' formula set on the report.
      Dim listaDadosAntes As New List(Of String) From {"Data de nascimento"}

      Dim log = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.BuildEntidadeFromAluno(aluno), listaDadosAntes, _entUtilizador)

      RGPD_Helper.SaveRGPDLog(log)
    End If
  End Sub

End Class
