' Builds the interim assessment sheet (AO13) for one class or a set of selected classes, with one
' report page per curricular offer. A click runs Print, which checks the session's class selection
' and opens the period dialog. The dialog calls ImprimeMapa with the chosen period. ImprimeMapa
' loads each offer's shift ids and gets every student's domains and parameters for that period,
' then fills one row per student with parameter headings and descriptive grades. After every offer
' has its page, the combined output is published once and kept in PDF.
Imports Combos
Imports InovarDal.DALENSINOBASICO
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports InovarDal
Imports InovarServices.DTODominiosEParametros
Imports InovarServices
Imports InovarMais.Extensions
Imports InovarMais.Enums
Imports EnsinoBasico.Msg
Imports System.Linq
Imports Relatorios.Alunos.AN13
Imports InovarMais.Core.Extensions
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarDal.DALIDENT
Imports Gizmox.WebGUI.Forms
Imports CollectionExtensions
Imports Telerik.Reporting

Public Class AO_13
    Inherits ButtonTelerik

    Implements IAmReportButton

    ''' <summary>
    ''' Passed to Publish; the Print(send) overload sets it for a single call and then puts back the
    ''' default True.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Holds whatever the last Publish call returned, and is Nothing until ImprimeMapa has run
    ''' once.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private _Tipo As DownloadContentType = DownloadContentType.PDF
    Private _Extensao As String = ".pdf"
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), ButtonText)
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.SecundarioRegime}
        End Get
    End Property

    ''' <summary>
    ''' Follows the same path as a click but with an explicit send flag, then sets _send back to
    ''' True.
    ''' </summary>
    Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every enum value starts as Nothing, which for a Boolean means False, so only the
            ' class and class-list entries are marked as needed.
            Dim L As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each n As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                L(n) = Nothing
            Next
            L(ReportDataNeeded.Turma) = True
            L(ReportDataNeeded.Turmas) = True
            Return L
        End Get
    End Property

#Region "Pre Preview"
    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "AO13")
        ButtonToolTip = "Pauta de avaliação intercalar"
        SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region

#Region "Print"
    Private Sub Print()
        Bus.Publish(New ClicouNumaImpressao(Me.SessionId))
        Dim mySession As SessionHelper = SessionHelper.GetFromSession()
        ' Either a single class or at least one entry in Turmas is required; the warning stops the
        ' flow before the period dialog opens.
        If mySession.Report.FK_Turma = 0 AndAlso mySession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        Else
            ' Only the period option is offered, and ImprimeMapa receives the chosen period in its
            ' PrePrintDTO.
            PrePrint.Open(AddressOf ImprimeMapa, Tuple.Create(PrePrint.Opcao.Periodo, New Object() {}))
        End If
    End Sub

    Private Sub ImprimeMapa(ByVal dto As PrePrintDTO)
        Dim GlobalServiceE As New EscolaService
        Dim EnsinoBasicoServiceTU As New InovarServices.EnsinoBasico.TurmaService
        Dim EnsinoBasicoServiceNS As New TurmaServiceNovoLayout
        Dim EnsinoBasicoServicePE As New DominiosEParametrosIntercalares
        Dim GlobalService As New InovarServices.GLOBAL_.UtilService
        Dim mySession As SessionHelper = SessionHelper.GetFromSession
        ' Each curricular offer of the class, or of each selected class when no single class is
        ' chosen, becomes its own page, so the loop below runs once per subject.
        Dim Ofertas As OfertaCurricularCollection = (New OfertaCurricularCollection).Where(OfertaCurricular.Columns.Fk_Turma, SubSonic.Comparison.In, If(mySession.Report.FK_Turma <> 0, {mySession.Report.FK_Turma}, mySession.Report.Turmas.Keys.ToArray)).Load()

        'Ciclo por cada disciplina da turma
        For Each O As OfertaCurricular In Ofertas
            'Incializar Relatório
            Dim Mapa As New Relatorios.Alunos.AN13("AO13", "Avaliação Intercalar")

            'Inicializa Formula
            Dim DadosMapa As New Relatorios.Alunos.AN13.Formula
            With DadosMapa
                .Ano = EnsinoBasicoServiceTU.DaNomeAnoTurma(O.Fk_Turma)
                .AnoLetivo = mySession.AnoLectivo.Texto
                .Escola = GlobalServiceE.DaNomeEscolaPelaTurma(O.Fk_Turma)
                .Notas = New List(Of Relatorios.Alunos.AN13.Formula.Nota)
                ' For period 2 this gives "2.º Trimestre".
                .Periodo = dto.Periodo.ToString & ".º Trimestre"
                .Turma = EnsinoBasicoServiceTU.DaNomeAnoTurma(O.Fk_Turma)
                .Disciplina = EnsinoBasicoServiceTU.DaNomeDisciplinaPelaOfertaCurricular(O.Pk_OfertaCurricular).NomeExtenso
            End With

            'LISTAR OS ALUNOS E DAR LOOP
            Dim turmaOferta As New Turma(O.Fk_Turma)

            ' The distinct ids of these shift-level offers are what the parameters and domains are
            ' loaded for.
            Dim ofertaTurnoIds = (New OfertaTurnoCollection).Where(OfertaTurno.Columns.Fk_OfertaCurricular, O.Pk_OfertaCurricular).Load()
            Dim ofertaTurnos = ofertaTurnoIds.GetList()
            Dim ofertasIds = ofertaTurnos.Select(Function(x) x.Pk_OfertaTurno).Distinct.ToList()

            Dim pauta = EnsinoBasicoServicePE.LoadParametrosEDominios(ofertasIds, dto.Periodo, mySession.AnoLectivo.Inteiro, "", turmaOferta.Fk_Ano)

            ' Sets the order in which the loop below visits the students, and so the row order on
            ' the page.
            pauta.SetStudentsSorted(Function(x) x.Aluno.NomeAluno, Function(x) x.Aluno.Ordem, Function(x) x.Aluno.Processo)
            ' A parameter gets a column only if at least one student has a non-blank grade for it;
            ' parameters that are blank for everyone are left out of every row.
            Dim parametros = pauta.SelectMany(Function(x) x.Dominios).SelectMany(Function(x) x.Parametros).Where(Function(x) x.Nota.Trim <> "")
            ' This is a deferred query, so each Contains call below evaluates it again over
            ' parametros.
            Dim cabecalhos = From s In parametros Select s.IDParametro Distinct

            'ListaDeNotas
            For Each aluno In pauta
                Dim Nota As New Relatorios.Alunos.AN13.Formula.Nota
                Nota.Nome = aluno.Aluno.NomeAluno
                Nota.Numero = aluno.Aluno.Ordem

                Dim ParametroText As New Dictionary(Of String, Object)
                Dim DescriptivoText As New Dictionary(Of String, Object)
                Dim offset As Integer = 0
                For Each d In aluno.Dominios
                    Dim numParan = d.Parametros.Count
                    ' Keys use the parameter's 1-based position across the student's domains, so the
                    ' third parameter fills Cabecalho3 and Nota3.
                    For i As Integer = 1 To numParan
                        Dim item = d.Parametros(i - 1)
                        If cabecalhos.Contains(item.IDParametro) Then
                            ParametroText("Cabecalho{0}".FormatWith(offset + i)) = d.Parametros(i - 1).Parametro
                            DescriptivoText("Nota{0}".FormatWith(offset + i)) = d.Parametros(i - 1).NotaDescritiva
                        End If
                    Next
                    ' The offset advances by the full count, including parameters filtered out
                    ' above, so an excluded parameter leaves its position unfilled instead of
                    ' shifting later ones down.
                    offset += numParan
                Next

                ' The Cabecalho and Nota keys built above are applied to this row through the
                ' shared helper, so their names have to match what that helper writes on Nota.
                GlobalService.SetValuesOfDictionaryTo(ParametroText, Nota)
                GlobalService.SetValuesOfDictionaryTo(DescriptivoText, Nota)

                'Adicionar nota a lista de notas
                DadosMapa.Notas.Add(Nota)
            Next
            'Adicionar Relatorio
            Mapa.SetToReport(DadosMapa)
            AddPage(Mapa)
        Next
        ' Publishing happens once, after every offer's page has been added; if no offers were
        ' loaded, it publishes with no pages added.
        _pdf = Publish(_send)
    End Sub
#End Region

End Class
