' Three report buttons print the periodic assessment sheet for the class selected in the session,
' and all follow one path. Print(send) stores the send flag, and the parameterless Print checks
' the selection and opens the PrePrint dialog. The dialog calls Print(conf) back, which hands
' Generate and SendReport to an ASyncTask. Generate adds pages from the EB152 printing service,
' and SendReport stores the published bytes in _pdf. EB152 picks a CEF, professional or plain
' layout from two flags; EB152p reuses it with the professional flag set, and EB152a builds its
' own variant with a different absences-column setting.
Imports Relatorios.Alunos.EB152
Imports System.Web
Imports Telerik.Reporting
Imports Relatorios.Common
Imports Relatorios.Alunos
Imports Relatorios.Alunos.EB153

''' <summary>
''' Two public flags choose the layout Generate builds: IsProfissionalizante, which EB152p sets, and
''' IsCEF.
''' </summary>
Public Class EB152
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Property IsProfissionalizante As Boolean = False

    ''' <summary>
    ''' When True, Print() requires at least one entry in Turmas, the dialog's period option follows
    ''' the first entry, and Generate makes one ListarCEF call per entry instead of using FK_Turma.
    ''' </summary>
    Public Property IsCEF As Boolean = False

    ''' <summary>
    ''' Set on every Print() call and Nothing until the first one; GetPrePrintOptions reads it to
    ''' find the class being printed.
    ''' </summary>
    Private _mysession As SessionHelper
    ''' <summary>
    ''' Defaults to True, so a button click, which goes straight to the parameterless Print, passes
    ''' True to PublishWithFileName unless Print(send) changed it earlier.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Reset to Nothing whenever validation refuses to print, so reading PDF after a refused print
    ''' does not return an earlier report.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ' ButtonText is built from the type name and the short code; EB152p's constructor runs
        ' after this one and replaces both texts.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB152")
        ButtonToolTip = "Pauta de Avaliação Periódica"
        ' Clicks go to the parameterless Print, which keeps whatever _send currently holds.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Recomputed on every read from the current ButtonText, so it also reflects the text
            ' EB152p sets.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' Stored before Print() so that SendReport, which runs when generation finishes, passes
        ' this value to PublishWithFileName.
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Overridable so EB152p can add Ensino_Profissional to the single level listed here.
    ''' </summary>
    Public Overridable ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Cursos_EFA}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res = New Dictionary(Of ReportDataNeeded, Boolean)

            ' Every ReportDataNeeded member is first added as False, so the dictionary has a key
            ' for each member and looking any of them up does not throw KeyNotFoundException; only
            ' the entries below are switched on.
            For Each nd In [Enum].GetValues(GetType(ReportDataNeeded))
                res(nd) = False
            Next

            ' Both the single class and the class list are requested, because the CEF path reads
            ' Turmas while the other paths read FK_Turma.
            res(ReportDataNeeded.Turma) = True
            res(ReportDataNeeded.Turmas) = True

            Return res
        End Get
    End Property

    Private Sub Print()
        _mysession = SessionHelper.GetFromSession()

        Dim idTurma = _mysession.Report.FK_Turma

        ' Validation depends on the mode: CEF needs a non-empty Turmas list, the others a FK_Turma
        ' that is not Nothing; on failure the user is warned and no dialog opens.
        If IsCEF AndAlso _mysession.Report.Turmas.Count = 0 Then
            _pdf = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        ElseIf Not IsCEF AndAlso _mysession.Report.FK_Turma = Nothing Then
            _pdf = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' GetPrePrintOptions is evaluated here, after _mysession is set, and dispatches to the
        ' EB152p override when applicable; the dialog later calls Print(conf) with the user's
        ' choices.
        PrePrint.Open(AddressOf Print, GetPrePrintOptions)
    End Sub

    ''' <summary>
    ''' Needs _mysession from Print() and, for CEF, at least one entry in Turmas. The class printed
    ''' (FK_Turma; for CEF, the first class in Turmas) decides whether the dialog asks for an
    ''' assessment moment (semester classes) or a period/whole-year choice. It is overridable so
    ''' EB152p can offer a shorter list.
    ''' </summary>
    Public Overridable Function GetPrePrintOptions() As Tuple(Of PrePrint.Opcao, Object())()
        ' Each option is paired with an empty argument array because none of these options takes
        ' parameters.
        Return {
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC_Excel, {}),
            If(InovarServices.Semestres.MomentosAvaliacaoHelper.VerificaTurmaUsaSemestres(If(IsCEF, _mysession.Report.Turmas.First.Key, _mysession.Report.FK_Turma)),
              Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Momentos, {}),
              Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PeriodoOuGlobal, {})),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComAverbamento, {}),
             Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComModulosDeOutrosAnos, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.MostraFaltas, {})}
    End Function

    Private Sub Print(conf As PrePrintDTO)
        ' Only the dialog configuration is set here; Generate reads the class selection through
        ' data.MySession.
        Dim data As New DTOReport With {.PrePrintConfis = conf}

        Dim t As New ASyncTask
        ' Generate gets the DTOReport and SendReport gets conf, the same configuration object, as
        ' the task's follow-up.
        t.Run(Sub(a0) Generate(a0), data, Sub(a0) SendReport(a0), conf)
    End Sub

    Private Sub Generate(data As DTOReport)
        ' A single EB152 service instance serves whichever branch runs below.
        Dim relatorios As New InovarServices.EnsinoBasico.Impressao.EB152()

        ' Checked before IsCEF, so an instance with both flags set takes the professional path.
        If Me.IsProfissionalizante Then

            Dim parametros As New InovarServices.EnsinoBasico.Impressao.EB152.Input With {
            .Id = NomeReduzidoRelatorio,
            .Periodo = data.PrePrintConfis.Periodo,
            .TodoAno = data.PrePrintConfis.PeriodoGlobal,
            .DescricaoPeriodo = UiExtensions.ToStringPeriodo(data.PrePrintConfis.Periodo, False),
            .TurmaId = data.MySession.Report.FK_Turma,
            .ComAvaliacoesDeOutrosAnos = data.PrePrintConfis.ComAvaliacoesDeOutroAno,
            .ComAverbamento = data.PrePrintConfis.ComAverbamentos,
            .ComFaltasEm = InovarServices.EnsinoBasico.Impressao.EB152.ConfiguracaoColunas.Segundo,
            .ContentType = data.PrePrintConfis.Formato,
            .MostrarFaltas = data.PrePrintConfis.MostraFaltasPautas
        }

            Me.AddPage(relatorios.ListarProfissionalizante(parametros))
        Else
            If Me.IsCEF Then

                ' Computed once outside the loop because it depends only on the dialog's Momento
                ' and Periodo; unlike ToStringPeriodo in the other branches, it can describe a
                ' semester moment, matching the Momentos option offered for semester classes.
                Dim periodoDescricao = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(data.PrePrintConfis.Momento, data.PrePrintConfis.Periodo)

                ' Each selected class gets its own ListarCEF call and page; for example, three
                ' entries in Turmas add three pages with identical options that differ only in
                ' TurmaId.
                For Each x In data.MySession.Report.Turmas
                    Dim parametros As New InovarServices.EnsinoBasico.Impressao.EB152.InputCEF With {
                        .Id = NomeReduzidoRelatorio,
                        .Periodo = data.PrePrintConfis.Periodo,
                        .TodoAno = data.PrePrintConfis.PeriodoGlobal,
                        .DescricaoPeriodo = periodoDescricao,
                        .TurmaId = x.Key,
                        .ComAvaliacoesDeOutrosAnos = data.PrePrintConfis.ComAvaliacoesDeOutroAno,
                        .ComAverbamento = data.PrePrintConfis.ComAverbamentos,
                        .ComFaltasEm = InovarServices.EnsinoBasico.Impressao.EB152.ConfiguracaoColunas.Segundo,
                        .ContentType = data.PrePrintConfis.Formato,
                        .MostrarFaltas = data.PrePrintConfis.MostraFaltasPautas,
                        .Momento = data.PrePrintConfis.Momento
                    }

                    Me.AddPage(relatorios.ListarCEF(parametros))
                Next

            Else

                ' Plain single-class layout: the same fields as the professional input, sent to
                ' Listar instead of ListarProfissionalizante.
                Dim parametros As New InovarServices.EnsinoBasico.Impressao.EB152.Input With {
                    .Id = NomeReduzidoRelatorio,
                    .Periodo = data.PrePrintConfis.Periodo,
                    .TodoAno = data.PrePrintConfis.PeriodoGlobal,
                    .DescricaoPeriodo = UiExtensions.ToStringPeriodo(data.PrePrintConfis.Periodo, False),
                    .TurmaId = data.MySession.Report.FK_Turma,
                    .ComAvaliacoesDeOutrosAnos = data.PrePrintConfis.ComAvaliacoesDeOutroAno,
                    .ComAverbamento = data.PrePrintConfis.ComAverbamentos,
                    .ComFaltasEm = InovarServices.EnsinoBasico.Impressao.EB152.ConfiguracaoColunas.Segundo,
                    .ContentType = data.PrePrintConfis.Formato,
                    .MostrarFaltas = data.PrePrintConfis.MostraFaltasPautas
                }

                Me.AddPage(relatorios.Listar(parametros))

            End If
        End If
    End Sub

    Private Sub SendReport(conf As PrePrintDTO)
        ' Publishes the pages added by Generate under the short report name and keeps the bytes
        ' for the PDF property.
        _pdf = PublishWithFileName(_send, conf, NomeReduzidoRelatorio)
    End Sub

End Class

''' <summary>
''' Standalone variant for a single class that always prints through Listar; it keeps no session
''' field and lets the ComFJFI dialog option choose the absences column layout.
''' </summary>
Public Class EB152a
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB152a")
        ButtonToolTip = "Pauta de Avaliação Periódica (Faltas por módulo)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {
                InovarServices.EnsinoBasico.NivelEnsino.Cursos_EFA,
                InovarServices.EnsinoBasico.NivelEnsino.Ensino_Profissional
            }
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each nd In [Enum].GetValues(GetType(ReportDataNeeded))
                res(nd) = False
            Next

            ' Only the single class is requested, because this variant never reads Turmas.
            res(ReportDataNeeded.Turma) = True

            Return res
        End Get
    End Property

    Private Sub Print()
        Dim mysession As SessionHelper = SessionHelper.GetFromSession()

        Dim idTurma = mysession.Report.FK_Turma

        ' Same check as the non-CEF path of EB152: without a class the user is warned and _pdf is
        ' cleared.
        If mysession.Report.FK_Turma = Nothing Then
            _pdf = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        PrePrint.Open(AddressOf Print, New PrePrint.Opcao() {PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.Periodo, PrePrint.Opcao.ComAverbamento, PrePrint.Opcao.MostraFaltas, PrePrint.Opcao.ComFJFI, PrePrint.Opcao.ComModulosDeOutrosAnos})
    End Sub

    Private Sub Print(conf As PrePrintDTO)
        Dim data As New DTOReport With {.PrePrintConfis = conf}

        Dim t As New ASyncTask
        t.Run(Sub(a0) Generate(a0), data, Sub(a0) SendReport(a0), conf)
    End Sub

    Private Sub Generate(data As DTOReport)
        Dim relatorios As New InovarServices.EnsinoBasico.Impressao.EB152()

        Dim parametros As New InovarServices.EnsinoBasico.Impressao.EB152.Input With {
            .Id = NomeReduzidoRelatorio,
            .Periodo = data.PrePrintConfis.Periodo,
            .DescricaoPeriodo = UiExtensions.ToStringPeriodo(data.PrePrintConfis.Periodo, False),
            .TurmaId = data.MySession.Report.FK_Turma,
            .ComAvaliacoesDeOutrosAnos = data.PrePrintConfis.ComAvaliacoesDeOutroAno,
            .ComAverbamento = data.PrePrintConfis.ComAverbamentos,
            .ComFaltasEm = If(data.PrePrintConfis.ComFJFIEmVezFT, InovarServices.EnsinoBasico.Impressao.EB152.ConfiguracaoColunas.Primeiro, InovarServices.EnsinoBasico.Impressao.EB152.ConfiguracaoColunas.Nenhuma),
            .ContentType = data.PrePrintConfis.Formato,
            .MostrarFaltas = data.PrePrintConfis.MostraFaltasPautas
        }

        Me.AddPage(relatorios.Listar(parametros))
    End Sub

    Private Sub SendReport(conf As PrePrintDTO)
        _pdf = PublishWithFileName(_send, conf, NomeReduzidoRelatorio)
    End Sub

End Class
''' <summary>
''' Professional version of EB152: it inherits the whole print flow and changes only the texts, the
''' levels and the dialog options.
''' </summary>
Public Class EB152p
    Inherits EB152

    ''' <summary>
    ''' The base constructor has already run, hooking Print and setting EB152's text; these lines
    ''' replace the text and turn on the professional branch of Generate.
    ''' </summary>
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB152p")
        ButtonToolTip = "Pauta de Avaliação Periódica"
        IsProfissionalizante = True
    End Sub

    Public Overrides ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino()
        Get
            Return {
                InovarServices.EnsinoBasico.NivelEnsino.Cursos_EFA,
                InovarServices.EnsinoBasico.NivelEnsino.Ensino_Profissional
            }
        End Get
    End Property

    ''' <summary>
    ''' Offers only format, period-or-whole-year and absences, and skips the base function's
    ''' semester test on the session class, so the list is the same for every class.
    ''' </summary>
    Public Overrides Function GetPrePrintOptions() As Tuple(Of PrePrint.Opcao, Object())()
        Return {
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC_Excel, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PeriodoOuGlobal, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.MostraFaltas, {})
        }
    End Function

End Class
