' Three report buttons for the print framework: EB063 prints a transfer bulletin for each selected
' student, EB064 a simplified absence letter to one student's guardian, and EB067 a timetable for
' each selected class. Each constructor sets the caption and tooltip and registers the private
' Print as the click action. The public Print(send) stores the publish flag and then follows the
' same path. That path checks the session selection, opens the PrePrint dialog and continues in
' the callback it receives. EB063 and EB067 add pages inside an ASyncTask and publish in its
' finish callback, while EB064 builds and publishes a single report directly. EB063 and EB064 also
' write an RGPD log of the personal data printed.
Imports Telerik.Reporting
Imports Relatorios.Alunos
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarServices.GLOBAL_
Imports InovarServices
Imports InovarDal

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
''' <summary>
''' Adds one page per student to the button's page set, remembers each student id, then publishes
''' all pages as one document and logs the access.
''' </summary>
Public Class EB063 : Inherits ButtonTelerik : Implements IAmReportButton, IHaveDadosSensiveis
    ''' <summary>
    ''' Passed to the publish call; it stays True unless Print(send) overrides it.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the output of the last publish and is exposed through PDF.
    ''' </summary>
    Private _pdf() As Byte
    ''' <summary>
    ''' Gets one entry per printed page and feeds SaveRGPD, which applies Distinct before logging.
    ''' </summary>
    Private iDsAlunos As New List(Of Integer)

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB063")
        ButtonToolTip = "Boletim de Transferência"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Recomputed from ButtonText on every read, so the page header, file name and log text
            ' all share the same value.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Entry point for callers other than the button click; the flag must be stored before Print
    ''' runs because Finish reads it later.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' No level restriction is declared: the result is always an empty array.
            Dim mNvE As New List(Of NivelEnsino)
            Return mNvE.ToArray
        End Get
    End Property


    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim R As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every enum value gets a False key first, so indexing any value never fails; only
            ' Aluno is then switched on.
            For Each k As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                Dim myKey As ReportDataNeeded = CType(k, ReportDataNeeded)
                R.Item(myKey) = False
            Next
            R(ReportDataNeeded.Aluno) = True
            Return R
        End Get
    End Property

    Private Sub Print()
        Dim M As SessionHelper = SessionHelper.GetFromSession
        ' Requires either a single student or a batch of enrolments; with neither, the user is
        ' warned and no dialog opens.
        If M.Report.FK_Aluno = 0 AndAlso M.Report.Matriculas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If
        PrePrint.Open(AddressOf Generate, PrePrint.Opcao.PDF_DOC)
    End Sub

    Private Sub Imprime(data As DTOReport)
        ' The enrolment dictionary's values are student ids. With batch {10:5, 11:7} and FK_Aluno
        ' 9 the loop prints 5, 7, 9; with FK_Aluno 7 it prints only 5, 7, so no student is
        ' repeated.
        Dim lstMat As List(Of Integer) = data.MySession.Report.Matriculas.Values.ToList()
        If data.MySession.Report.FK_Aluno > 0 AndAlso Not lstMat.Contains(data.MySession.Report.FK_Aluno) Then
            lstMat.Add(data.MySession.Report.FK_Aluno)
        End If
        For Each Mat As Integer In lstMat
            Imprime(Mat, data)
        Next
    End Sub

    Private Sub Generate(data As PrePrintDTO)
        ' ERRORES SITE galmeLio - 1477: RETIRAR NOME DO UTILIZADOR DOS DOCUMENTOS
        Dim myData As New DTOReport() With {.PrePrintConfis = data}
        ' Finish runs after Imprime, so every page is already added when the document is
        ' published.
        Call New ASyncTask(300, "", Nothing).Run(Sub() Imprime(myData), Sub() Finish(myData))
    End Sub

    ''' <summary>
    ''' Builds one student's page from the identity record and the lookups below; fields with no
    ''' value stay empty strings.
    ''' </summary>
    Private Sub Imprime(ByVal pkAluno As Integer, data As DTOReport)

        Dim U As New InovarServices.GLOBAL_.UtilService
        Dim IdentAluno As New DALIDENT.IdentAluno(pkAluno)


        ' definir variaveis
        Dim strConcelhoNat As String = ""
        Dim strNatDataNasc As String = ""
        Dim strNaturalidadePais As String = ""
        Dim strLocalidadeAluno As String = ""

        ' NASCIMENTO
        If IdentAluno.NascimentoHasValue Then
            strNatDataNasc = IdentAluno.Nascimento
        End If

        'PAIS
        If IdentAluno.Id_NaturalidadeHasValue Then
            Dim nac_pais As New DALMISI.Nacionalidade_Misi(IdentAluno.Id_NaturalidadePais)
            If Not nac_pais.IsNew Then
                strNaturalidadePais = nac_pais.Nacionalidade
            End If
        End If

        ' LOCALIDADE & CODIGO POSTAL
        Dim CP As DALDTOs.DTOCodigoPostal = U.DaDadosCodigoPostal(U.TryGetValue(IdentAluno.Id_Codigo_Postal, ""))
        strLocalidadeAluno = CP.CP4
        strLocalidadeAluno &= "-" & CP.CP3
        strLocalidadeAluno &= " " & CP.Localidade

        ' CONCELHO DA NATURALIDADE
        Dim cod_concelhoFregNat As String
        Dim cod_concelhoNat As String
        Dim concelhoNat As DALMISI.Concelhos_Misi
        Dim cod_freGueNat As String
        cod_freGueNat = U.DaCodFreguesia(U.TryGetValue(IdentAluno.Id_Naturalidade, 0))
        ' The first four characters of the birthplace parish code select the municipality; Mid
        ' returns the whole string when it is shorter than four.
        cod_concelhoFregNat = Mid(cod_freGueNat, 1, 4)
        cod_concelhoNat = Mid(cod_freGueNat, 1, 2)
        concelhoNat = New DALMISI.Concelhos_Misi(U.DaIDConcelho(cod_concelhoFregNat))
        ' IsNew means no municipality was found, so the municipality field stays empty.
        If Not concelhoNat.IsNew Then
            strConcelhoNat = concelhoNat.Concelho
        End If

        'NIVEL ENSINO
        ' The student's own enrolment in the batch, else the session's current one.
        Dim idMatricula As Integer = data.MySession.Report.Matriculas.FirstOrDefault(Function(m) m.Value = pkAluno).Key
        ' FirstOrDefault on a dictionary yields a default pair with Key 0 when no value matches,
        ' which is why zero triggers the fallback.
        If idMatricula = 0 Then idMatricula = data.MySession.Report.FK_Matricula
        ' The education level is read through the school year of the chosen enrolment.
        Dim fkNvEnsino As Integer = New DALIDENT.NomeAnoEscolar(New MatriculaService().DaNivelDaMatricula(idMatricula)).Fk_NivelEnsino
        Dim NomeNivelEnsino As New DALMISI.NivelEnsino(fkNvEnsino)

        Dim constr As New Relatorios.Alunos.EB063.Construtor With
            {
                .AndarAluno = "",
                           .AnoLetivo = data.MySession.AnoLectivo.Texto,
                           .CodigoPostalAluno = strLocalidadeAluno,
                           .ConcelhoAluno = strConcelhoNat,
                           .DataNascimento = strNatDataNasc,
                           .EstabelecimentoEnsino = data.MyApp.Escola.Nome,
                           .IDRelatorio = NomeReduzidoRelatorio,
                           .LocalidadeAluno = CP.Localidade,
                           .MoradaAluno = IdentAluno.Residencia,
                           .Naturalidade = strNaturalidadePais,
                           .NivelEnsino = NomeNivelEnsino.Designacao,
                           .NomeAluno = IdentAluno.Nome,
                           .NomeMae = IdentAluno.Mae,
                           .NomePai = IdentAluno.Pai,
                            .NumBI_Cedula = IdentAluno.OutroDocIdent,
                           .NumLote = "",
                           .NumProcesso = IdentAluno.NumeroProcesso
                       }
        Dim R As New Relatorios.Alunos.EB063(constr)
        ' The page joins the button's collection; nothing is published until Finish.
        AddPage(R, data.PrePrintConfis.Formato, False)
        ' Recorded only after the page is added, so the log covers printed students only.
        iDsAlunos.Add(pkAluno)
    End Sub

    Private Sub Finish(data As DTOReport)
        ' Publishes every page added during this run as one file named after the short report
        ' name.
        _pdf = PublishWithFileName(_send, data.PrePrintConfis, NomeReduzidoRelatorio)
        SaveRGPD(iDsAlunos)
    End Sub

    Private Sub SaveRGPD(iDsAlunos As List(Of Integer))
        ' Logs only when at least one page was produced; the change list names the sensitive
        ' fields shown: birth date, identity document and address.
        If iDsAlunos.HasItems Then
            Dim changes As List(Of String) = {"Data de nascimento", "Doc. Ident", "Morada"}.ToList
            RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(General.GetCallerIP(Me), $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}", InovarServices.RGPD_Helper.GetEntidadeFromAlunos(iDsAlunos.Distinct.ToList), changes, RGPD_Helper.GetEntidadeUtilizador))
        End If
    End Sub

End Class

''' <summary>
''' Prints one guardian letter listing a student's absences; it runs from the button with a chosen
''' date or from PrintComunicacoes with the current time.
''' </summary>
Public Class EB064 : Inherits ButtonTelerik : Implements IAmReportButton, IHaveDadosSensiveis, IAmReportComunicacoes
    ''' <summary>
    ''' Captured in Print or PrintComunicacoes and read by Imprime, so one of them must run first.
    ''' </summary>
    Private _mysession As SessionHelper
    Private _myapp As ApplicationHelper
    Private _send As Boolean = True
    Private _pdf() As Byte

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB064")
        ButtonToolTip = "Comun. Faltas Simp."
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Dim mNvE As New List(Of NivelEnsino)
            Return mNvE.ToArray
        End Get
    End Property


    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim R As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each k As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                Dim myKey As ReportDataNeeded = CType(k, ReportDataNeeded)
                R.Item(myKey) = False
            Next
            R(ReportDataNeeded.Turma) = True
            R(ReportDataNeeded.Aluno) = True
            Return R
        End Get
    End Property

    Private Sub Print()
        _mysession = SessionHelper.GetFromSession
        _myapp = ApplicationHelper.GetFromApplication()
        ' Stops before the dialog when the class, student or enrolment is missing.
        If BadDataOn(_mysession.Report.FK_Turma, _mysession.Report.FK_Aluno, _mysession.Report.FK_Matricula) Then Exit Sub
        ' The RGPD data is set before printing so that RGPD_SaveLog in Imprime has the user and
        ' report name.
        SetDadosRGPD(RGPD_Helper.GetEntidadeUtilizador)
        ' The dialog asks for a date; it is used both to list absences and as the printed current
        ' date.
        PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.Data)

    End Sub

    ''' <summary>
    ''' Collects every problem into one warning. For example, class 0 and student 0 show both lines
    ''' and return True.
    ''' </summary>
    Private Function BadDataOn(idTurma As Integer, idAluno As Integer, idMatricula As Integer) As Boolean
        Dim mensagemErro As String = ""
        If idTurma = 0 Then
            mensagemErro &= "Não selecionou a Turma." & vbCrLf
        End If

        ' A missing student and a missing enrolment give the same message.
        If idAluno = 0 OrElse idMatricula = 0 Then
            mensagemErro = mensagemErro & "Não selecionou o(a) aluno(a)."
        End If

        If mensagemErro <> "" Then
            MyMsg.W(mensagemErro)
            Return True
        End If
        Return False
    End Function

    Private Sub Imprime(config As PrePrintDTO)
        Imprime(_mysession.Report.FK_Aluno, _mysession.Report.FK_Matricula, _mysession.Report.FK_Turma, config)
    End Sub

    Private Sub Imprime(pkAluno As Integer, pkMatricula As Integer, pkTurma As Integer, config As PrePrintDTO)
        Dim E As New Entidade
        E.LoadAluno(pkAluno, _mysession.AnoLectivo.Inteiro)

        Dim S As New InovarServices.EnsinoBasico.Impressao.EB064
        ' The absence rows depend on the chosen date, the school year, whether the school is in
        ' the Azores, the setting that counts absences by hours, and a special case keyed by
        ' school NIF and year.
        Dim dt As DataTable = S.Listar(pkTurma, E.PK_Alunos, pkMatricula, config.Data, _mysession.AnoLectivo.Inteiro, _myapp.Escola.Acores, _myapp.Config.CalculaContagemPelasHoras, EnsinoBasico.Vars.SingularCases.UsaMX_CEF_Manual(_myapp.Escola.NIF, _mysession.AnoLectivo.Inteiro))

        ' With no rows nothing is published and PDF becomes Nothing, so callers can tell that no
        ' letter exists.
        If dt.Rows.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            _pdf = Nothing
            Exit Sub
        End If

        Dim T As New InovarServices.EnsinoBasico.TurmaService
        Dim U As New InovarServices.GLOBAL_.UtilService
        Dim Mat As New InovarServices.EnsinoBasico.MatriculaService
        Dim encEdu As InovarServices.DALDTOs.DTOEncEducacao = Mat.DaDadosEncarregadoEducacaoPelaMatricula(pkMatricula)
        ' Line breaks in the guardian's address become spaces so it prints as one line.
        Dim MoradaEncEdu As String = Replace(encEdu.Residencia, vbCrLf, " ")
        Dim CodPosEncEdu As String = encEdu.CP4 & "-" & encEdu.CP3 & " " & encEdu.Localidade
        Dim DirTurma As InovarServices.DALDTOs.DTODirectorTurma = T.DaDadosDirectorTurma(pkTurma)

        'TEXTO DO CARGO DO DETENTOR DO CARGO 
        Dim nivelTitular As Dictionary(Of NivelEnsino, Boolean) = (New TurmaServiceNovoLayout).VerificaAnoTurmaPelaTurma(pkTurma)
        Dim vCargoAssinante As String
        ' Pre-school levels are signed by the class's titular teacher; every other level is signed
        ' by the class director.
        If (nivelTitular.Item(NivelEnsino.PRE_ESCOLAR) = True OrElse nivelTitular.Item(NivelEnsino.PRE_PRIMARIO) = True) Then
            vCargoAssinante = "Docente Titular"
        Else
            vCargoAssinante = "Director de Turma"
        End If

        'NIVEL ENSINO
        Dim NvService As New CurriculosService
        Dim fkNvEnsino As NivelEnsino = NvService.DaIDNivelEnsinoPelaTurma(pkTurma)

        Dim vConstr As Relatorios.Alunos.EB064.Construtor
        Dim relatorio As Relatorios.Alunos.EB064.Relatorio

        vConstr = New Relatorios.Alunos.EB064.Construtor With {
            .Ano = T.DaNomeAnoTurma(pkTurma),
           .CodPostal = CodPosEncEdu,
           .Concelho = _myapp.Escola.LocalidadeImpressao,
           .DataAtual = config.Data.To_ddmmyyyy_ZeroPadded,
           .DataDetentorCargo = Utils.ConstroiDataExtenso(Now.Date, True),
           .DiaSemana = DirTurma.DiaAtendimentoTexto,
           .EncEducacao = encEdu.Nome,
           .HoraAtendimento = DirTurma.HoraAtendimento,
           .IDRelatorio = NomeReduzidoRelatorio,
           .Localidade = "",
           .Morada = MoradaEncEdu,
           .NomeAluno = E.Nome,
           .NomeDetentorCargo = U.ReduzNomeEColocaPriLetraMaiuscula(DirTurma.Nome),
           .NumProcesso = E.Processo,
           .Turma = T.DaDesignacaoTurma(pkTurma),
           .CargoAssinatura = vCargoAssinante
        }

        relatorio = New Relatorios.Alunos.EB064.Relatorio(vConstr)
        relatorio.AddSource(dt)
        relatorio.SetToReport()
        ' This overload publishes the single report directly rather than the collected pages.
        _pdf = PublishWithFileName(relatorio, _send, [Shared].DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio)

        ' Logs access to the guardian's address only after a document was produced.
        RGPD_SaveLog(InovarServices.RGPD_Helper.GetEntidadesFromEncEdus({encEdu}.ToList, [Shared].BdItem.DadosPessoais), {"Morada"}.ToList)
        dt.Dispose() : dt = Nothing
    End Sub

    Private Sub SetDadosRGPD(entidadeUser As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade)
        RGPD_SetDados(entidadeUser, NomeReduzidoRelatorio & " " & NomeExtensoRelatorio)
    End Sub

    ''' <summary>
    ''' Used when letters are generated in batch: it clears earlier pages and output first, so a
    ''' validation failure leaves PDF as Nothing instead of the previous result.
    ''' </summary>
    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ClearPages()
        _pdf = Nothing
        _send = send
        _mysession = dtoR.MySession
        _myapp = dtoR.MyApp
        If BadDataOn(idTurma, idAluno, idMatricula) Then Exit Sub
        SetDadosRGPD(dtoR.GetEntidadeUtilizador)
        Imprime(idAluno, idMatricula, idTurma, New PrePrintDTO With {.Data = Now})
    End Sub

End Class

''' <summary>
''' Adds one timetable page per selected class and publishes them together.
''' </summary>
Public Class EB067 : Inherits ButtonTelerik : Implements IAmReportButton
    Private _send As Boolean = True
    Private _pdf() As Byte
    ''' <summary>
    ''' Recomputed on each Print from a school-specific check and passed to the report to control
    ''' how teacher names are shown.
    ''' </summary>
    Private _UsarNomeReduzidoDocenteHorario As Boolean = False
    ''' <summary>
    ''' Protected, so a derived class can supply another teaching modality; it is passed straight to
    ''' GetReport.
    ''' </summary>
    Protected _modalidade As InovarServices.ModalidadeDeEnsino = ModalidadeDeEnsino.JS_CJ_SP
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB067")
        ButtonToolTip = "Horário Letivo"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Dim mNvE As New List(Of NivelEnsino)
            Return mNvE.ToArray
        End Get
    End Property


    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim R As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each k As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                Dim myKey As ReportDataNeeded = CType(k, ReportDataNeeded)
                R.Item(myKey) = False
            Next
            R(ReportDataNeeded.Turma) = True
            R(ReportDataNeeded.Turmas) = True
            Return R
        End Get
    End Property

    Protected Sub Print()
        Dim M As SessionHelper = SessionHelper.GetFromSession
        _UsarNomeReduzidoDocenteHorario = EnsinoBasico.Vars.SingularCases.GetManager.EscolaProfissionalIxtalor()
        ' Requires a single class or a batch of classes; otherwise the user is warned.
        If M.Report.FK_Turma = 0 AndAlso M.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        ' An invalid timetable date becomes the next Monday from Dates.GetNext and is saved to the
        ' session before the dialog opens.
        If Not Utils.EData(M.Report.DataHorario) Then
            M.Report.DataHorario = InovarMais.Core.Extensions.Dates.GetNext(Now, DayOfWeek.Monday)
            M.SetToSession()
        End If
        ' The dialog collects the Saturday option, the class plan date and the time-list choice
        ' that GenerateReportPage reads.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.ComSabado, PrePrint.Opcao.DataPlanoTurma, PrePrint.Opcao.ListaTempos)
    End Sub

    Private Sub Print(data As PrePrintDTO)
        Dim myData As New MyData With {.Config = data}
        ' The same MyData instance goes to both the work step and the finish step, so the publish
        ' sees the dialog config.
        Call New ASyncTask(300, "", Nothing).Run(AddressOf StartASyncPrint, myData, AddressOf ShowFinalStream, myData)
    End Sub

    Private Sub StartASyncPrint(data As MyData)
        Dim lstTurmas As Dictionary(Of Integer, String) = data.MySession.Report.Turmas
        If data.MySession.Report.FK_Turma > 0 Then
            ' Assigning through the indexer adds the current class without throwing when it is
            ' already in the batch.
            lstTurmas(data.MySession.Report.FK_Turma) = ""
        End If
        For Each kvp As KeyValuePair(Of Integer, String) In lstTurmas
            GenerateReportPage(data, kvp.Key)
        Next
    End Sub

    Private Sub ShowFinalStream(data As MyData)
        _pdf = PublishWithFileName(_send, data.Config, NomeReduzidoRelatorio)
    End Sub

    Private Sub GenerateReportPage(data As MyData, classID As Integer)
        ' When the fixed time list is not chosen, the timetable is printed in compact form.
        Dim compacto As Boolean = Not data.Config.ListaTemposFixo
        Dim report As IReportDocument = InovarServices.EnsinoBasico.Impressao.EB067_Report.GetReport(classID, _modalidade, data.Config.ComSabado, data.Config.DataPlanoTurma, data.MySession.AnoLectivo.Texto, _UsarNomeReduzidoDocenteHorario, NomeReduzidoRelatorio, compacto)
        AddPage(report, data.Config.Formato, False)
    End Sub

    ''' <summary>
    ''' Adds the dialog choices to DTOReport, which supplies the session used for the class list and
    ''' the school year.
    ''' </summary>
    Private Class MyData : Inherits DTOReport

        Private _Config As PrePrintDTO
        Public Property Config As PrePrintDTO
            Get
                Return _Config
            End Get
            Set(value As PrePrintDTO)
                _Config = value
            End Set
        End Property

    End Class

End Class
