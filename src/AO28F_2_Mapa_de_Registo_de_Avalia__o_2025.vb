' Produces the per-student assessment record for basic-education classes as a report button. It
' comes in a term version and a final version, which differ only by the _IsFinal flag that the
' derived class sets in its constructor. Print either goes straight to Imprime on the
' email-communications path, or opens the PrePrint options dialog with Imprime as its callback.
' Imprime resolves the term, which is always 3 for the final version. It then prints either every
' student of the session's class in a background task, adding one page per student to a single
' document, or only the session's selected student, and the published result is kept in PDF.
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports Relatorios.Alunos
Imports Relatorios.Alunos.ParametroAvaliacao
Imports InovarServices
Imports InovarServices.Common
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports Relatorios.Alunos.AN28_2025
Imports Relatorios.Common
Imports System.ComponentModel
Imports System.Data
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarDal
Imports System.Collections.Generic
Imports i9.Services

''' <summary>
''' Final variant. The base constructor runs first, so the tooltip becomes the base text followed by
''' " final", and _IsFinal is switched from False to True. That makes Imprime force term 3 and build
''' pages with ImprimeMapaAO28F_2025.
''' </summary>
Public Class AO_28F_2025
    Inherits AO_28_2025

#Region "SubClasses"


#End Region

 
#Region "Constructor"

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "AO28F")
        Me.ButtonToolTip = Me.ButtonToolTip & " final"
        _IsFinal = True
    End Sub
#End Region

End Class

''' <summary>
''' Report button for the term assessment record. Derived classes change its behaviour only through
''' _IsFinal, which they set after this constructor has run.
''' </summary>
Public Class AO_28_2025
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region "Constructor"

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "AO28")
        Me.ButtonToolTip = "Registo de avaliação"
        _IsFinal = False
       
        ' A click runs the parameterless Print, which opens the options dialog unless the call
        ' comes from the email-communications path.
        SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region
    ''' <summary>
    ''' True selects the final behaviour: the term is fixed at 3, the dialog has no term,
    ''' global-evaluation or domain-grade options, and ImprimeMapaAO28F_2025 builds the pages.
    ''' </summary>
    Protected _IsFinal As Boolean

    ''' <summary>
    ''' Passed to Publish. Print(send) overwrites it before each run, and button clicks reuse the
    ''' last value, which starts as True.
    ''' </summary>
    Private _send As Boolean = True

#Region "Properties"
    ''' <summary>
    ''' Holds the output of the last Publish call. It keeps its old value on the email path when no
    ''' student is selected, because nothing is printed then.
    ''' </summary>
    Private _PDF As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._PDF
        End Get
    End Property
    ''' <summary>
    ''' Set in Imprime from the resolved term and read by both page builders. It is True for every
    ''' final print because that term is forced to 3.
    ''' </summary>
    Private _is3Trimestre As Boolean = False

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    Private _comParametros As Boolean = True
    ''' <summary>
    ''' Only the term version reads this. When False, the dialog omits the global-evaluation and
    ''' domain-grade options, and the parameters flag given to Listar2021 becomes False.
    ''' </summary>
    <Browsable(False)>
    Public WriteOnly Property ComParametros As Boolean
        Set(value As Boolean)
            _comParametros = value
        End Set
    End Property

    ''' <summary>
    ''' Only basic education is listed as a supported level.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.EnsinoBasico}
        End Get
    End Property

    ''' <summary>
    ''' Builds a new map on every read. Every ReportDataNeeded value starts as False, and only
    ''' class, student and school year are then marked as required.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(item) = False
            Next

            result(ReportDataNeeded.Turma) = True
            result(ReportDataNeeded.Aluno) = True
            result(ReportDataNeeded.AnoLectivo) = True

            Return result
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Preset options for the email-communications path. When none were set there, Print fills in
    ''' defaults with domains, domain grades and all-class subjects turned off.
    ''' </summary>
    Private options As PrePrintDTO
    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

    ''' <summary>
    ''' opções:
    ''' turma / aluno
    ''' período
    ''' com ou sem avaliações globais
    ''' com ou sem domínios com notas
    ''' </summary>
    ''' <remarks></remarks>
    Private _showWarning As Boolean
    ''' <summary>
    ''' _showWarning is reset on every call and cleared only on the email path. Imprime then skips
    ''' the missing-student warning there and hides warning messages after printing.
    ''' </summary>
    Private Sub Print()
        _showWarning = True

        Dim session = SessionHelper.GetFromSession

        If ReportingHelper.From_Comunicacoes_Email Then
            _showWarning = False

            If options Is Nothing Then
                SetPreConfigs(New PrePrintDTO() With {.MostraDominio = False, .MostraNotaDoDominio = False, .TodasDisciplinasDaTurma = False})
            End If

            Imprime(options)
        Else
            ' A class must be selected before the dialog opens; the email path does not check
            ' this.
            If session.Report.FK_Turma = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
                Return
            End If

            Dim list = New List(Of PrePrint.Opcao) From {PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.TodasDisciplinas, PrePrint.Opcao.ImpressaoContinua, PrePrint.Opcao.Alinea}

            ' The final version always prints term 3, so the term choice and the parameter-related
            ' options are offered only for the term version.
            If Not _IsFinal Then
                list.Add(PrePrint.Opcao.Periodo)
                If _comParametros Then
                    list.Add(PrePrint.Opcao.ComAvaliacoesGlobais)
                    list.Add(PrePrint.Opcao.DominiosNotas)
                End If
            End If

            PrePrint.Open(AddressOf Imprime, list.ToArray)
        End If
    End Sub

    Private Sub Imprime(options As PrePrintDTO)
        Dim session = SessionHelper.GetFromSession

        ' Example: the term version with options.Periodo = 2 prints term 2 and _is3Trimestre
        ' becomes False. The final version ignores options.Periodo and prints term 3.
        Dim periodo = If(_IsFinal, 3, options.Periodo)
        _is3Trimestre = periodo = 3


        If options.TodosAlunos Then
            'RESPONSE
            Dim dto = New DTOReport

            ' All students share this one DTOReport and one document. SendReport is passed as the
            ' second delegate so that it publishes the pages PrintMassiveData has added.
            Dim asyncTask = New ASyncTask(300, "", Nothing)

            asyncTask.Run(Sub() PrintMassiveData(session.Report.FK_Turma, options, dto), Sub() SendReport(options))
        Else
            ' A zero student or enrolment id means no student is selected. On the email path no
            ' warning is shown, and nothing is printed or published.
            If UiExtensions.IsIn(0, session.Report.FK_Aluno, session.Report.FK_Matricula) Then
                If _showWarning Then
                    MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                    Return
                End If
            Else
                If _IsFinal Then
                    ImprimeMapaAO28F_2025(session.Report.FK_Aluno, session.Report.FK_Matricula, session.Report.FK_Turma, options.Formato, periodo, options.MostraNotaDoDominio, options.MostraDominio, options.TodasDisciplinasDaTurma, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.Alineas, New DTOReport)
                Else
                    ImprimeMapaAO28_2025(session.Report.FK_Aluno, session.Report.FK_Matricula, session.Report.FK_Turma, options.Formato, periodo, options.MostraNotaDoDominio, options.MostraDominio, options.TodasDisciplinasDaTurma, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.Alineas, New DTOReport)
                End If

                If Not _showWarning Then HideWarningMessage()

                ' A single student is published right away, not through the background task used
                ' for the whole class.
                Me._PDF = Me.Publish(_send, options)
            End If
        End If
    End Sub

    Private Sub PrintMassiveData(idTurma As Integer, options As PrePrintDTO, dto As DTOReport)
        Dim periodo = If(_IsFinal, 3, options.Periodo)

        Dim turmaService As New TurmaServiceNovoLayout
        ' Students of the class are taken in name order, and each adds one page to the same
        ' document through AddPage. The ids come from the list item, not from the session.
        For Each item In turmaService.DaListaAlunosTurma(idTurma, False).OrderBy(Function(x) x.NomeAluno)
            If _IsFinal Then
                ImprimeMapaAO28F_2025(item.PK_Aluno, item.FK_Matricula, idTurma, options.Formato, periodo, options.MostraNotaDoDominio, options.MostraDominio, options.TodasDisciplinasDaTurma, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.Alineas, dto)
            Else
                ImprimeMapaAO28_2025(item.PK_Aluno, item.FK_Matricula, idTurma, options.Formato, periodo, options.MostraNotaDoDominio, options.MostraDominio, options.TodasDisciplinasDaTurma, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.Alineas, dto)
            End If
        Next
    End Sub

    Private Sub SendReport(options As PrePrintDTO)
        Me._PDF = Me.Publish(_send, options)
    End Sub

    Private Sub ImprimeMapaAO28_2025(pkAluno As Integer, pkMatricula As Integer, pkTurma As Integer, tipo As DownloadContentType, periodo As Integer, dominiosComNotas As Boolean, mostraDominio As Boolean, mostraTodasDisciplinas As Boolean, mostraAvaliacoesGlobais As Boolean, impressaoContinua As Boolean, comAlineas As Boolean, dtoReport As DTOReport)
        Dim turmaService As New TurmaServiceNovoLayout
        Dim cicloEnsino = turmaService.DaNivelEnsinoTurma(pkTurma)

        Dim utilSrv = New GLOBAL_.UtilService
        Dim turmasvc = New TurmaService
        ' Starting mention from the enrolment service. It can be replaced by the year-specific
        ' record or by the Angola calculation below.
        Dim mencao = New MatriculasNovoLayoutService().ListarMencaoByIdMatricula(pkMatricula, pkTurma)

        Dim isAngola = Culture.GetCountry = Culture.Country.Angola

        Dim turma = New DALENSINOBASICO.Turma(pkTurma)

        ' For school years 14, 15 and 16, the mention comes from the linked AvaliacaoMatricula
        ' record when a row exists for this enrolment and class and its link is non-zero.
        ' Otherwise the enrolment-service value stays.
        If UiExtensions.IsIn(turma.Fk_Ano, 14, 15, 16) Then
            Dim avaliacaoMatriculaTurma = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema).Where(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula). _
                     And(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of DALENSINOBASICO.AvaliacaoMatriculaTurma)

            If avaliacaoMatriculaTurma IsNot Nothing Then
                If avaliacaoMatriculaTurma.Fk_AvaliacaoMatricula <> 0 Then
                    Dim dadosAvaliacao = New DALENSINOBASICO.AvaliacaoMatricula(avaliacaoMatriculaTurma.Fk_AvaliacaoMatricula)
                    mencao = dadosAvaliacao.Avaliacao
                End If
            End If
        End If


        ' In Angola, the averbamento description replaces any mention chosen above, because this
        ' runs last.
        If isAngola Then mencao = New Angola.CalculoDeAverbamentosAngola().GetAverbamento(pkMatricula, pkTurma, periodo, Angola.AverbAngola.Português).GetDescription

        'Are y sure??
        Dim calculaAulasPelosSumarios = dtoReport.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(pkTurma)

        ' Years 74, 77 and 80 use the synthesis-value layout. It changes the data query, the
        ' report and the legend, which then drops PT and MF and adds MFD.
        Dim isSinteseValor = UiExtensions.IsIn(turma.Fk_Ano, 74, 77, 80)

        Dim professorSrv = New ProfessorService()
        ' Supplies the support measures and the overall appraisal shown for this enrolment and
        ' term.
        Dim sintese = professorSrv.DaEquipaPedagogicaSinteses(pkMatricula, periodo)

        ' This method runs only for the term version, so the parameters flag here equals
        ' _comParametros.
        Dim sourceNotas = New AO28().Listar2021(pkMatricula, periodo, pkTurma, calculaAulasPelosSumarios, Not _IsFinal AndAlso _comParametros, mostraTodasDisciplinas, isAngola, _is3Trimestre, comAlineas, isSinteseValor)
        Dim aluno = New DALIDENT.IdentAluno(pkAluno)


        Dim alineas = ""

        ' The alíneas text is read from the first row only; with no rows it stays empty.
        If sourceNotas.Rows.Count > 0 Then
            alineas = DataRows.Try(sourceNotas.Rows(0), "Alinea")
        End If

        Dim legenda = "MAC – Média da Avaliação Continua; PT - Prova Trimestral; MT – Média do Trimestre; MF - Média Final;"
        If isSinteseValor Then legenda = "MAC – Média da Avaliação Continua; MT – Média do Trimestre; MFD - Média Final da Disciplina;"

        ' The transition mention is shown only for term 3. Continuous printing turns off keeping
        ' each subject on one page.
        Dim rpt = New AN28_2025(New AN28_2025.Construtor() With {.IDRelatorio = NomeReduzidoRelatorio, .CicloEnsino = cicloEnsino, .AnoLetivo = dtoReport.MySession.AnoLectivo.Texto, .Periodo = periodo.ToStringPeriodo(False), .NomeAluno = utilSrv.ReduzNomeEColocaPriLetraMaiuscula(aluno.Nome), .Ano = turmasvc.DaNomeAnoTurma(pkTurma), .Turma = turmasvc.DaDesignacaoTurma(pkTurma), .Alineas = alineas, .MedidasApoio = sintese.MedidasApoio, .ApreciacaoGlobal = sintese.ApreciacaoGlobal, .TituloDocente = UtilService.GetDirectorDesignation(turma.Fk_Ano), .Transita = mencao, .Legenda = legenda}, New AN28_2025.Configuracao() With {.MostraTransita = periodo = 3, .MostraNotaDominio = dominiosComNotas, .MostraDominio = mostraDominio, .MostraAvaliacaoGlobal = mostraAvaliacoesGlobais, .DisciplinaNaMesmaPagina = Not impressaoContinua}, _is3Trimestre, isSinteseValor)
        rpt.AddSource(sourceNotas)

        If mostraAvaliacoesGlobais Then
            rpt.AddSourceToAvaliacaoGlobal(dtoReport.GetAvaliacaoGlobal(pkMatricula, periodo, False))
        End If

        AddPage(rpt, tipo, False)

        ' Disposed only after AddPage has added the page built from it.
        sourceNotas.Dispose()
    End Sub

  
    ''' <summary>
    ''' Final layout. It uses the same mention rules as ImprimeMapaAO28_2025, but the grades come
    ''' from ListarF2021, the legend adds the exam codes, and support measures and overall appraisal
    ''' are left empty.
    ''' </summary>
    Private Sub ImprimeMapaAO28F_2025(pkAluno As Integer, pkMatricula As Integer, pkTurma As Integer, tipo As DownloadContentType, periodo As Integer, dominiosComNotas As Boolean, mostraDominio As Boolean, mostraTodasDisciplinas As Boolean, mostraAvaliacoesGlobais As Boolean, impressaoContinua As Boolean, comAlineas As Boolean, dtoReport As DTOReport)
        Dim turmaService As New TurmaServiceNovoLayout
        Dim cicloEnsino = turmaService.DaNivelEnsinoTurma(pkTurma)


        Dim utilSrv = New GLOBAL_.UtilService
        Dim turmasvc = New TurmaService
        Dim mencao = New MatriculasNovoLayoutService().ListarMencaoByIdMatricula(pkMatricula, pkTurma)

        Dim isAngola = Culture.GetCountry = Culture.Country.Angola

        Dim turma = New DALENSINOBASICO.Turma(pkTurma) 

        If UiExtensions.IsIn(turma.Fk_Ano, 14, 15, 16) Then
            Dim avaliacaoMatriculaTurma = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema).Where(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula). _
                     And(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of DALENSINOBASICO.AvaliacaoMatriculaTurma)

            If avaliacaoMatriculaTurma IsNot Nothing Then
                If avaliacaoMatriculaTurma.Fk_AvaliacaoMatricula <> 0 Then
                    Dim dadosAvaliacao = New DALENSINOBASICO.AvaliacaoMatricula(avaliacaoMatriculaTurma.Fk_AvaliacaoMatricula)
                    mencao = dadosAvaliacao.Avaliacao
                End If
            End If
        End If

        If isAngola Then mencao = New Angola.CalculoDeAverbamentosAngola().GetAverbamento(pkMatricula, pkTurma, periodo, Angola.AverbAngola.Português).GetDescription

        'Are y sure??
        Dim calculaAulasPelosSumarios = dtoReport.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(pkTurma)

        Dim professorSrv = New ProfessorService()
        Dim sintese = professorSrv.DaEquipaPedagogicaSinteses(pkMatricula, periodo)

        ' Called only when _IsFinal is True, so the parameters flag is always False here. The
        ' third-term argument passed to ListarF2021 is fixed at False.
        Dim sourceNotas = New AO28().ListarF2021(pkMatricula, periodo, pkTurma, calculaAulasPelosSumarios, Not _IsFinal AndAlso _comParametros, mostraTodasDisciplinas, isAngola, False, comAlineas)
        Dim aluno = New DALIDENT.IdentAluno(pkAluno)

        Dim alineas = ""

        If sourceNotas.Rows.Count > 0 Then
            alineas = DataRows.Try(sourceNotas.Rows(0), "Alinea")
        End If

        Dim legenda = "MAC – Média da Avaliação Continua; MT – Média do Trimestre; MFD - Média Final da Disciplina; EXA - Classificação do Exame; EXAR - Classificação do Exame de Recurso; MF - Média Final;"

        Dim medidasApoio = ""
        Dim apreciacaoGlobal = ""

        ' MostraTransita uses _is3Trimestre, which is True here because the term is forced to 3.
        Dim rpt = New AN28f_2025(New AN28f_2025.Construtor() With {.IDRelatorio = NomeReduzidoRelatorio, .CicloEnsino = cicloEnsino, .AnoLetivo = dtoReport.MySession.AnoLectivo.Texto, .Periodo = periodo.ToStringPeriodo(False), .NomeAluno = utilSrv.ReduzNomeEColocaPriLetraMaiuscula(aluno.Nome), .Ano = turmasvc.DaNomeAnoTurma(pkTurma), .Turma = turmasvc.DaDesignacaoTurma(pkTurma), .Alineas = alineas, .MedidasApoio = medidasApoio, .ApreciacaoGlobal = apreciacaoGlobal, .TituloDocente = UtilService.GetDirectorDesignation(turma.Fk_Ano), .Transita = mencao, .Legenda = legenda}, New AN28f_2025.Configuracao() With {.MostraTransita = _is3Trimestre, .MostraNotaDominio = dominiosComNotas, .MostraDominio = mostraDominio, .MostraAvaliacaoGlobal = mostraAvaliacoesGlobais, .DisciplinaNaMesmaPagina = Not impressaoContinua})
        rpt.AddSource(sourceNotas)

        If mostraAvaliacoesGlobais Then
            rpt.AddSourceToAvaliacaoGlobal(dtoReport.GetAvaliacaoGlobal(pkMatricula, periodo, False))
        End If

        AddPage(rpt, tipo, False)

        sourceNotas.Dispose()
    End Sub
#End Region

End Class
