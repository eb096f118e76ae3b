' Produces an enrollment certificate ("Certidão de matrícula") for one student in one
' vocational-education class as a Telerik report, and keeps the resulting bytes. The constructor
' sets the button captions and makes the private Print the click action. Print(send) stores the
' send flag and then runs the same flow. That flow reads the student and class ids from the
' session, checks them, and opens an options dialog whose selection callback GeraMapa stores the
' options and calls Imprime. Imprime logs sensitive-data access through SaveRGPD, builds the
' identity and enrollment sentences, fills the P020 builder and publishes it into _pdf, which the
' PDF property exposes.
Imports ematricula
Imports Gizmox.WebGUI.Forms
Imports InovarAlunos.Relatorios.Crystal.BGalunosDataSetTableAdapters
Imports InovarMais.Core.Web.DL54
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Reporting.ReportBuilder
Imports InovarProfissionalDAL.DAL
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports MembershipRolesProfiles.RGPD
Imports Relatorios.Common
Imports Relatorios.Profissional
Imports Telerik.Reporting
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarProfissionalDAL.DALIDENT

Public Class P020
    Inherits ButtonReport_Profissional_Telerik

    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Passed to PublishWithFileName as its send argument. It stays True for click-started prints
    ''' and is overwritten only by Print(send).
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Set only at the end of Imprime. It is Nothing until a print finishes, and afterwards holds
    ''' the latest result.
    ''' </summary>
    Private _pdf As Byte()

    'Serviços
    Private ServicoAluno As New InovarProfissionalDAL.DAL.AlunoService
    Private ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
    Private ServicoCurso As New CursoService
    Private ServicoMatricula As New InovarProfissionalDAL.DAL.MatriculaService
    Private sTurma As New InovarProfissionalDAL.DAL.TurmaService
    ''' <summary>
    ''' Both ids are reloaded from the session on each Print, and Imprime reads them later through
    ''' the dialog callback. Zero means nothing is selected, and Print stops before the dialog in
    ''' that case.
    ''' </summary>
    Private _IDAluno As Integer = 0
    Private _IDTurma As Integer = 0
    ''' <summary>
    ''' Set only by GeraMapa. Imprime and SaveRGPD read .Ase, .Formato and .Extensao from it, so
    ''' both can run only after a dialog selection.
    ''' </summary>
    Private _Opcoes As PrePrintDTO

    Public Sub New(ByVal nomeMenu As String)
        NomeOriginalBotao = "P020"
        ButtonToolTip = "Certidão de matrícula"  'TIPO-P-nome do modelo na impressão
        Dim ps = New EscolaService()
        ButtonText = ps.DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ' A click runs the parameterless Print, so _send keeps whatever value it already had.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Entry point through the interface. Setting _send first is what lets the caller choose, via
    ''' PublishWithFileName, whether the generated file is sent.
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
    ''' Builds a new dictionary on each read. Every ReportDataNeeded value is first set to False so
    ''' each key exists, and then only Aluno and Turma are switched to True.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict = New Dictionary(Of ReportDataNeeded, Boolean)()
            For Each op In [Enum].GetValues(GetType(ReportDataNeeded))
                dict.Item(op) = False
            Next
            dict.Item(ReportDataNeeded.Aluno) = True
            dict.Item(ReportDataNeeded.Turma) = True

            Return dict
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.EnsinoProfissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Only validates and opens the dialog. The report itself is built later, inside the OnSelect
    ''' callback.
    ''' </summary>
    Private Sub Print()
        ' Returns silently, with no dialog and no PDF, whenever E_GALMELIO() is true for the
        ' session user.
        If SessionHelper.GetFromSession.User.E_INOVAR() Then Return

        ' Ids come from the session's Report selection, not from parameters. Each missing id gets
        ' its own warning and an early return.
        Dim sessao = SessionHelper.GetFromSession
        _IDAluno = sessao.Report.FK_Aluno
        _IDTurma = sessao.Report.FK_Turma
        If _IDAluno = 0 Then
            MyMsg.W("Não existe nenhum aluno para imprimir.", "Impressões")
            Return
        End If

        If _IDTurma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If
        ' Nothing further happens here. Printing continues only when the dialog invokes OnSelect
        ' with a PrePrintDTO.
        Dim jEscolherDados = New JEscolherDadosP020()

        jEscolherDados.OnSelect = AddressOf GeraMapa
        jEscolherDados.ShowDialog()
    End Sub

    ''' <summary>
    ''' Stores the options before Imprime, because Imprime and SaveRGPD dereference _Opcoes.
    ''' </summary>
    Private Sub GeraMapa(ByVal data As PrePrintDTO)
        Me.Cursor = Cursors.WaitCursor
        _Opcoes = data
        Imprime()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Imprime()
        Me.Cursor = Cursors.WaitCursor

        Dim sessao = SessionHelper.GetFromSession
        Dim appHelper = ApplicationHelper.GetFromApplication()

        Dim Turma = sTurma.DaNomeDaTurmaComposto(_IDTurma)

        Dim ContatosEscola = ""

        ' Loads the student identity record by id. Every field below is read only when its
        ' HasValue flag is set.
        Dim Aluno = New IdentAluno(_IDAluno)

        ' Logs access for this single student before any sensitive field is read. The list of
        ' logged categories depends on _Opcoes.Ase.
        SaveRGPD(New List(Of Integer) From {_IDAluno})

        Dim Concelho As String = ""
        Dim freguesia = ""
        ' The parish code is looked up from the residence parish id, and its first four characters
        ' form the municipality code. For example, a code "123456" gives "1234", and both names
        ' are then loaded by id.
        If Aluno.Id_Freguesia_ResidenciaHasValue Then
            Dim codFregResid = ServicoUtil.DaCodFreguesia(Utils.VerificaCampoNuloVemDaBaseDados(Aluno.Id_Freguesia_Residencia, 0))
            Dim CodConcelhoResid = Mid(codFregResid, 1, 4)
            freguesia = New InovarDal.DALMISI.Freguesias_Misi(ServicoUtil.DaIDFreguesia(codFregResid)).Freguesia
            Concelho = New InovarDal.DALMISI.Concelhos_Misi(ServicoUtil.DaIDConcelho(CodConcelhoResid)).Concelho
        End If
        Dim BI As String = ""
        If Aluno.BiHasValue Then
            BI = Aluno.Bi
        End If
        Dim DataBI As String = ""
        If Aluno.Data_BiHasValue Then
            DataBI = Aluno.Data_Bi.ToShortDateString
        End If

        Dim Arquivo = ""
        If Aluno.Id_ArquivoHasValue Then
            Arquivo = New ArquivoIdentificacao(Aluno.Id_Arquivo).Descr
        End If

        Dim NIFiscal As String = ""
        If Aluno.NFiscalHasValue Then
            NIFiscal = Aluno.NFiscal
        End If

        ' Maps document-type ids 1 to 5 to their printed names. Any other id, or no id, leaves the
        ' text empty.
        Dim TipoIdentificacao = ""
        If Aluno.Id_TipoDocIdentHasValue Then
            Select Case Aluno.Id_TipoDocIdent
                Case 1 : TipoIdentificacao = "Bilhete de Identidade"
                Case 2 : TipoIdentificacao = "Cédula Pessoal"
                Case 3 : TipoIdentificacao = "Passaporte"
                Case 4 : TipoIdentificacao = "Autorização de Residência"
                Case 5 : TipoIdentificacao = "Cartão do Cidadão"
            End Select
        End If
        ' Builds the tail of the identification sentence. With a tax number and a non-blank
        ' subsidy number, entity 2 adds Social Security and entity 3 adds the Caixa Geral de
        ' Aposentações. A tax number of 0 drops the tax-number part, so only the subsidy number
        ' remains. For example, NFiscal 123 with entity 2 gives ", do Número de Identificação
        ' Fiscal 123 e do Número da Segurança Social …". Without a tax number, only entities 2 and
        ' 3 produce any text.
        Dim numerosIdentificativos = ""
        If Aluno.NFiscalHasValue Then
            If Trim(Aluno.SubsidioNumero) <> ""
                If Aluno.SubsidioEntidadeHasValue Then
                    Select Case Aluno.SubsidioEntidade
                        Case 2
                            If Aluno.NFiscal <> 0
                                numerosIdentificativos = ", do Número de Identificação Fiscal " & Aluno.NFiscal & " e do Número da Segurança Social " & Aluno.SubsidioNumero
                            Else
                                numerosIdentificativos = "e do Número da Segurança Social " & Aluno.SubsidioNumero
                            End If
                        Case 3
                            If Aluno.NFiscal <> 0
                                numerosIdentificativos = ", do Número de Identificação Fiscal " & Aluno.NFiscal & " e do Número da Caixa Geral de Aposentações " & Aluno.SubsidioNumero
                            Else
                                numerosIdentificativos = "e do Número da Caixa Geral de Aposentações " & Aluno.SubsidioNumero
                            End If
                        Case Else
                            If Aluno.NFiscal <> 0
                                numerosIdentificativos = "e do Número de Identificação Fiscal " & Aluno.NFiscal
                            End If
                    End Select
                Else
                    If Aluno.NFiscal <> 0
                        numerosIdentificativos = "e do Número de Identificação Fiscal " & Aluno.NFiscal
                    End If
                End If
            Else
                If Aluno.NFiscal <> 0
                    numerosIdentificativos = "e do Número de Identificação Fiscal " & Aluno.NFiscal
                End If
            End If
        Else
            If Trim(Aluno.SubsidioNumero) <> "" Then
                If Aluno.SubsidioEntidadeHasValue Then
                    Select Case Aluno.SubsidioEntidade
                        Case 2
                            numerosIdentificativos = "e do Número da Segurança Social " & Aluno.SubsidioNumero
                        Case 3
                            numerosIdentificativos = "e do Número da Caixa Geral de Aposentações " & Aluno.SubsidioNumero
                    End Select
                End If
            End If
        End If

        ' Phone is always the first line and email always the last line. The fax line is inserted
        ' only when the fax is non-empty.
        ContatosEscola = "Telefone: " & appHelper.Escola_Profissional.Telefone
        If appHelper.Escola_Profissional.Fax <> "" Then ContatosEscola += vbCrLf & "Fax: " & appHelper.Escola_Profissional.Fax
        ContatosEscola += vbCrLf & appHelper.Escola_Profissional.Email

        Dim CursoTurma = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)
        Dim EstadoMatricula = ""
        Dim IdMatricula = ServicoMatricula.DaIDMatriculaAluno(_IDAluno, _IDTurma, "")

        ' The situation string is split on "#". Element 0 is the numeric state code, converted
        ' with CInt, and element 1 is the date quoted in the ended-enrollment sentences.
        Dim situacao = Split(ServicoMatricula.DaDadosSituacaoAlunoPelaMatricula(IdMatricula, True), "#")
        Dim Escalao = ServicoMatricula.GetEscalaoAseDoAluno(IdMatricula)
        Dim TextoEscalao As String = ""
        ' The ASE bracket (escalão) is printed only when it is non-blank and the dialog's Ase
        ' option is selected. SaveRGPD uses the same option to log "Escalão ASE".
        If Trim(Escalao) <> "" And _Opcoes.Ase = True Then
            TextoEscalao = ", com o escalão " & Escalao & ","
        End If

        Dim naoMostraMat As Boolean = False
        ' Codes 2, 3 and 4 (annulled, transferred, excluded for absences) describe an enrollment
        ' that ended on situacao(1). Any other code describes a current enrollment in this class
        ' and course.
        Select Case CInt(situacao(0))
            Case 2
                EstadoMatricula = " - Esteve matriculado(a) até " & situacao(1) & " no Ensino Profissional tendo anulado a matricula após esta data "
            Case 3
                EstadoMatricula = " - Esteve matriculado(a) até " & situacao(1) & " no Ensino Profissional tendo sido transferido(a) após esta data "
            Case 4
                EstadoMatricula = " - Esteve matriculado(a) até " & situacao(1) & " no Ensino Profissional tendo sido excluído(a) por faltas após esta data "
            Case Else
                EstadoMatricula = " - Está matriculado(a) no corrente ano letivo de " & sessao.AnoLectivoProfissional.AnoLectivoTexto & " na turma " & Turma & TextoEscalao & " no curso " & CursoTurma & " do Ensino Profissional"
                'verificar se aluno já terminou em relação à data da emissão
                Dim habilitacaoAluno As New Habilitacao(Habilitacao.Columns.Fk_Matricula, IdMatricula)
                ' If a qualification record exists and its course-certificate date falls after the
                ' end of the third term, the text switches to past tense. naoMostraMat then stops
                ' the previous-year sentence from being added.
                If habilitacaoAluno.IsNew = False AndAlso habilitacaoAluno.DataCartaCursoHasValue() = True Then
                    If habilitacaoAluno.DataCartaCurso.Date > sessao.AnoLectivoProfissional.AnoLectivoFim3Periodo.Date Then
                        naoMostraMat = True
                        EstadoMatricula = " - Esteve matriculado(a), no ano letivo de " & sessao.AnoLectivoProfissional.AnoLectivoTexto & " na turma " & Turma & TextoEscalao & " no curso " & CursoTurma & " do Ensino Profissional"
                    End If
                End If
        End Select

        'verificar se tinha matrícula anterior
        Dim idMatAno = ServicoMatricula.DaIDMatriculaAlunoAnoLectivo(_IDAluno, sessao.AnoLectivoProfissional.AnoLectivoInteiro - 1, True)
        Dim idTurma = sTurma.DaIDTurmaPelaMatricula(idMatAno)
        Dim MatriculaAnterior = ""
        If idMatAno <> 0 And naoMostraMat = False Then
            Dim SituacaoAnterior = Split(ServicoMatricula.DaDadosSituacaoAlunoPelaMatricula(idMatAno, True), "#")
            Dim CursoTurmaAnterior = ServicoCurso.DaNomeCursoPelaTurma(idTurma)
            Dim TurmaAnterior = sTurma.DaNomeDaTurmaComposto(idTurma)

            Select Case CInt(SituacaoAnterior(0))
                Case 2
                    ' The year label joins the previous year with the last two digits of the
                    ' current one. For example, AnoLectivoInteiro 2031 prints "2030/31".
                    MatriculaAnterior = " - Esteve matriculado(a), no ano letivo " & sessao.AnoLectivoProfissional.AnoLectivoInteiro - 1 & "/" & Mid(sessao.AnoLectivoProfissional.AnoLectivoInteiro, 3, 2) & ", até " & SituacaoAnterior(1) & " no Ensino Profissional tendo anulado a matricula após esta data "
                Case 3
                    MatriculaAnterior = " - Esteve matriculado(a), no ano letivo de " & sessao.AnoLectivoProfissional.AnoLectivoInteiro - 1 & "/" & Mid(sessao.AnoLectivoProfissional.AnoLectivoInteiro, 3, 2) & " até " & SituacaoAnterior(1) & " no Ensino Profissional tendo sido transferido(a) após esta data "
                Case 4
                    MatriculaAnterior = " - Esteve matriculado(a), no ano letivo de " & sessao.AnoLectivoProfissional.AnoLectivoInteiro - 1 & "/" & Mid(sessao.AnoLectivoProfissional.AnoLectivoInteiro, 3, 2) & " até " & SituacaoAnterior(1) & " no Ensino Profissional tendo sido excluído(a) por faltas após esta data "
                Case Else
                    MatriculaAnterior = " - Esteve matriculado(a) no ano letivo de " & sessao.AnoLectivoProfissional.AnoLectivoInteiro - 1 & "/" & Mid(sessao.AnoLectivoProfissional.AnoLectivoInteiro, 3, 2) & " na turma " & TurmaAnterior & " no curso " & CursoTurmaAnterior & " do Ensino Profissional"
            End Select
        End If
        'definir a mensagem com base no último ano lectivo

        Dim construtor_p020 = New Relatorios.Profissional.P020.Construtor()
        ' Licensing display follows the application's vocational configuration.
        Dim config = New Relatorios.Profissional.P020.Configuracao() With {
            .MostraLicenciamento = appHelper.Config_profissional.MostraLicencaNosRelatorios
        }

        'popular dados
        With construtor_p020
            .Empresa = appHelper.Config_profissional.NomeEmpresaNosRelatorios
            .EscolaLicenciada = appHelper.Config_profissional.LicenciadoNosRelatorios
            .NomeEscola = appHelper.Escola_Profissional.NomeImpressao
            ' A trailing ", " is appended here, so the report can place text directly after the
            ' municipality.
            .ConcelhoEscola = appHelper.Escola_Profissional.EscolaConcelhoFreguesiaImprimir & ", "
            .ContatosEscola = ContatosEscola
            .CodigoEscola = appHelper.Escola_Profissional.CodigoMISI
            .NomeAluno = Aluno.Nome
            .NomeMae = Aluno.Mae
            .NomePai = Aluno.Pai
            .DataNascimento = Aluno.Nascimento
            ' The printed document number comes from OutroDocIdent, not from the Bi field.
            .NumBI = Aluno.OutroDocIdent
            .TipoID = TipoIdentificacao
            .NumerosIdentificativos = numerosIdentificativos
            .EstadoMatricula = EstadoMatricula
            .EstadoMatriculaAnterior = MatriculaAnterior
            .NumProcesso = Aluno.NumeroProcesso
            ' The certificate date is today's date written out in words by ConstroiDataExtenso.
            .DataCertidao = ConstroiDataExtenso(Date.Now.Date, False)
            .ChefeSAE = appHelper.Escola.NomeChefeServicos
            .CargosServicosAdministrativos = appHelper.Escola.TipoChefeServicosAdministrativos
            .NomeMod = "Mod. P020"
        End With

        Dim prot As Relatorios.Profissional.P020 = New Relatorios.Profissional.P020(construtor_p020, config)
        ' Output format, extension and the base file name "Certidao_Matricula" come from the
        ' dialog options. The returned bytes become the PDF property value.
        _pdf = PublishWithFileName(prot, _send, _Opcoes.Formato, _Opcoes.Extensao, "Certidao_Matricula")
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes a single log entry that covers all students in the list.
    ''' </summary>
    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))
        'Dados sensíveis enviados para o excel
        Dim LDadosType As New List(Of String) From {"Data Nascimento", "Número Identificação", "Nome Pai", "Nome Mãe", "NISS"}
        If _Opcoes.Ase = True Then LDadosType.Add("Escalão ASE")
        'guarda log
        Dim LRGPD_Log_Entidade As List(Of RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
        Dim LRGPD_Log = New List(Of RGPD_Log)
        ' Log type takes the form "<short name>-<long name>", built from the button text and
        ' tooltip.
        Dim typeLog = Me.NomeReduzidoRelatorio & "-" & Me.NomeExtensoRelatorio
        ' The entry records the caller IP, the log type, the student entities, the data categories
        ' and the session user's entity.
        LRGPD_Log.Add(RGPD_Helper.BuildLog(Extensions.GetCallerIP(Me), typeLog, LRGPD_Log_Entidade, LDadosType, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))
        If LRGPD_Log.Any() Then
            'Guardar Logs
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(LRGPD_Log)
        End If
    End Sub
End Class
