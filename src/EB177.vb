' Builds the "Calendário de Reuniões (por turma)" report as a toolbar button that plugs into the
' reporting framework through IAmReportButton. A click or a call to Print(send) opens the
' pre-print dialog, whose callback receives the chosen meeting moment, grouping, meeting members
' and format. Convert turns the calendar entries for that moment into Helper rows, resolving
' class, school, room and teacher names through lookup dictionaries. The rows are sorted by a
' fixed year rank and handed to one of six Telerik layouts. The published bytes end up in _pdf,
' and the shared _send flag decides whether PublishWithFileName sends them.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Reporting
Imports InovarServices.EnsinoBasico
Imports Relatorios.Alunos

Public Class EB177
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Defaults to True for plain button clicks; Print(send) overwrites it, and it is read only
    ''' when Print(conf) publishes.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the output of the last publish and stays Nothing until a report has been generated.
    ''' </summary>
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ' NomeReduzidoRelatorio later passes this ButtonText back through the same helper, so both
        ' names derive from the "EB177" code.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB177")
        ButtonToolTip = "Calendário de Reuniões (por turma)"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub


    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Sets the flag before the dialog opens, so the caller's choice still holds when the dialog's
    ''' callback publishes.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array, so this report declares no teaching levels.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every member of ReportDataNeeded maps to False, and members added to the enum are
            ' picked up automatically.
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result.Item(value) = False
            Next

            Return result
        End Get
    End Property

    Private Sub Print()
        ' Offers a meeting moment (keyed by ReportingHelper.PK_MomentoReuniao), grouping by
        ' school, meeting members and PDF/DOC output; the choices come back in conf to
        ' Print(conf).
        PrePrint.Open(AddressOf Print, Tuple.Create(PrePrint.Opcao.MomentosReunioes, New Object() {ReportingHelper.PK_MomentoReuniao}), Tuple.Create(PrePrint.Opcao.AgrupaPorEscola, New Object() {}), Tuple.Create(PrePrint.Opcao.ElementosReunioes, New Object() {}), Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {}))
    End Sub

    Private Sub Print(conf As PrePrintDTO)

        ' The TemProfissional setting is passed to the service, and only the classes with a
        ' calendar for the chosen moment are fetched.
        Dim _service2 As New CalendarioReunioesService(ApplicationHelper.GetFromApplication().Config.TemProfissional)
        Dim tmp = _service2.GetListTurmasComCalendario(conf.IDMomento)


        Dim dic = GetDictonaryOrdem()

        Dim list = Convert(tmp)
        ' OrderBy is a stable sort, so the second OrderBy ranks rows by year label while keeping
        ' the alphabetical class order inside each rank. A label missing from the table falls back
        ' to 9999. For example, an empty Ano comes after "P 12.º", which ranks 992.
        Dim groupped = list.OrderBy(Function(x) x.Turma).OrderBy(Function(x) dic.Try(x.Ano, 9999)).ToList()

        ' Two settings choose one of six layouts. For example, AgrupaPorEscola False with
        ' Elementos Presidente uses GeneratePorAgrupamentoComPresidente.
        If conf.AgrupaPorEscola Then
            ' Any Elementos value other than Nenhum or Presidente falls through to the layout with
            ' both president and secretary.
            If conf.Elementos = PreImpressao_ElementosReuniao.ElementosReuniao.Nenhum Then
                AddPage(GeneratePorEscolaSemNada(groupped), conf.Formato, False)
            ElseIf conf.Elementos = PreImpressao_ElementosReuniao.ElementosReuniao.Presidente Then
                AddPage(GeneratePorEscolaComPresidente(groupped), conf.Formato, False)
            Else
                AddPage(GeneratePorEscolaComPresidenteSecretario(groupped), conf.Formato, False)
            End If
        Else
            If conf.Elementos = PreImpressao_ElementosReuniao.ElementosReuniao.Nenhum Then
                AddPage(GeneratePorAgrupamentoSemNada(groupped), conf.Formato, False)
            ElseIf conf.Elementos = PreImpressao_ElementosReuniao.ElementosReuniao.Presidente Then
                AddPage(GeneratePorAgrupamentoComPresidente(groupped), conf.Formato, False)
            Else
                AddPage(GeneratePorAgrupamentoComPresidenteSecretario(groupped), conf.Formato, False)
            End If
        End If

        ' Runs only after the page has been added, and stores the result for the PDF property.
        _pdf = PublishWithFileName(_send, conf, NomeReduzidoRelatorio)
    End Sub

#Region "Generates"
    ''' <summary>
    ''' Copies each Helper into the layout's Formula row in the sorted order, without the president
    ''' and secretary columns, and tags the report with NomeReduzidoRelatorio as its identifier.
    ''' </summary>
    Private Function GeneratePorEscolaSemNada(ByVal d As List(Of Helper)) As Telerik.Reporting.Report
        Dim Lista = New List(Of EB177_Escola.Formula)
        Dim x = New EB177_Escola(New EB177_Escola.Construtor() With {.IDRelatorio = NomeReduzidoRelatorio})
        d.ForEach(
            Sub(item)
                Lista.Add(New EB177_Escola.Formula With {
                                  .Ano = item.Ano,
                                  .Dia = item.Dia,
                                  .Escola = item.Escola,
                                  .Hora = item.Hora,
                                  .Sala = item.Sala,
                                  .Turma = item.Turma})
            End Sub)

        x.AddSource(Lista)

        Return x
    End Function

    ''' <summary>
    ''' Same copy as the school layout without members, adding the meeting president column.
    ''' </summary>
    Private Function GeneratePorEscolaComPresidente(ByVal d As List(Of Helper)) As Telerik.Reporting.Report
        Dim Lista = New List(Of EB177_SoPresidenteEscola.Formula)
        Dim x = New EB177_SoPresidenteEscola(New EB177_SoPresidenteEscola.Construtor() With {.IDRelatorio = NomeReduzidoRelatorio})
        d.ForEach(
            Sub(item)
                Lista.Add(New EB177_SoPresidenteEscola.Formula With {
                                .Ano = item.Ano,
                                .Presidente = item.Presidente,
                                .Dia = item.Dia,
                                .Escola = item.Escola,
                                .Hora = item.Hora,
                                .Sala = item.Sala,
                                .Turma = item.Turma})
            End Sub)

        x.AddSource(Lista)

        Return x
    End Function

    ''' <summary>
    ''' Adds both the president and secretary columns to the per-school layout.
    ''' </summary>
    Private Function GeneratePorEscolaComPresidenteSecretario(ByVal d As List(Of Helper)) As Telerik.Reporting.Report
        Dim Lista = New List(Of EB177_ComPresidenteSecretarioEscola.Formula)
        Dim x = New EB177_ComPresidenteSecretarioEscola(New EB177_ComPresidenteSecretarioEscola.Construtor() With {.IDRelatorio = NomeReduzidoRelatorio})
        d.ForEach(
            Sub(item)
                Lista.Add(New EB177_ComPresidenteSecretarioEscola.Formula With {
                                  .Ano = item.Ano,
                                  .Presidente = item.Presidente,
                                  .Secretario = item.Secretario,
                                  .Dia = item.Dia,
                                  .Escola = item.Escola,
                                  .Hora = item.Hora,
                                  .Sala = item.Sala,
                                  .Turma = item.Turma})
            End Sub)

        x.AddSource(Lista)

        Return x
    End Function
    ''' <summary>
    ''' Same fields as GeneratePorEscolaSemNada, but feeds the layout that is not split by school.
    ''' </summary>
    Private Function GeneratePorAgrupamentoSemNada(ByVal d As List(Of Helper)) As Telerik.Reporting.Report
        Dim Lista = New List(Of EB177_ComAgrupamento.Formula)
        Dim x = New EB177_ComAgrupamento(New EB177_ComAgrupamento.Construtor() With {.IDRelatorio = NomeReduzidoRelatorio})
        d.ForEach(
            Sub(item)
                Lista.Add(New EB177_ComAgrupamento.Formula With {
                                  .Ano = item.Ano,
                                  .Dia = item.Dia,
                                  .Escola = item.Escola,
                                  .Hora = item.Hora,
                                  .Sala = item.Sala,
                                  .Turma = item.Turma})
            End Sub)

        x.AddSource(Lista)

        Return x
    End Function

    ''' <summary>
    ''' Layout without school grouping, with the president column.
    ''' </summary>
    Private Function GeneratePorAgrupamentoComPresidente(ByVal d As List(Of Helper)) As Telerik.Reporting.Report
        Dim Lista = New List(Of EB177_ComPresidenteAgrupamento.Formula)
        Dim x = New EB177_ComPresidenteAgrupamento(New EB177_ComPresidenteAgrupamento.Construtor() With {.IDRelatorio = NomeReduzidoRelatorio})
        d.ForEach(
            Sub(item)
                Lista.Add(New EB177_ComPresidenteAgrupamento.Formula With {
                                .Ano = item.Ano,
                                .Presidente = item.Presidente,
                                .Dia = item.Dia,
                                .Escola = item.Escola,
                                .Hora = item.Hora,
                                .Sala = item.Sala,
                                .Turma = item.Turma})
            End Sub)

        x.AddSource(Lista)

        Return x
    End Function

    ''' <summary>
    ''' Layout without school grouping, with both the president and secretary columns.
    ''' </summary>
    Private Function GeneratePorAgrupamentoComPresidenteSecretario(ByVal d As List(Of Helper)) As Telerik.Reporting.Report
        Dim Lista = New List(Of EB177_ComPresidenteSecretarioAgrupamento.Formula)
        Dim x = New EB177_ComPresidenteSecretarioAgrupamento(New EB177_ComPresidenteSecretarioAgrupamento.Construtor() With {.IDRelatorio = NomeReduzidoRelatorio})
        d.ForEach(
            Sub(item)
                Lista.Add(New EB177_ComPresidenteSecretarioAgrupamento.Formula With {
                                  .Ano = item.Ano,
                                  .Presidente = item.Presidente,
                                  .Secretario = item.Secretario,
                                  .Dia = item.Dia,
                                  .Escola = item.Escola,
                                  .Hora = item.Hora,
                                  .Sala = item.Sala,
                                  .Turma = item.Turma})
            End Sub)

        x.AddSource(Lista)

        Return x
    End Function
#End Region
    ''' <summary>
    ''' A flat row for one class meeting. Every layout builds its Formula rows from these fields.
    ''' </summary>
    Public Class Helper
        Public Property Dia As Date
        Public Property Hora As String
        Public Property Ano As String
        Public Property Turma As String
        Public Property Presidente As String
        Public Property Secretario As String
        Public Property Escola As String
        Public Property Sala As String
    End Class

    ''' <summary>
    ''' Resolves the IDs in each calendar entry into display text for the current school year. An
    ''' entry is dropped entirely unless its class has a name, a level and a school. A missing room
    ''' or teacher shows "--" instead.
    ''' </summary>
    Private Function Convert(l As List(Of InovarServices.DALDTOs.DTOCalendarioDeReunioes)) As List(Of Helper)
        ' The class lookups below are scoped to the school year taken from the session.
        Dim anoActual As Integer = SessionHelper.GetFromSession.AnoLectivo.Inteiro
        Dim _service As New EscalonarReunioesService
        Dim _service2 As New CalendarioReunioesService(ApplicationHelper.GetFromApplication().Config.TemProfissional)
        ' Regular and professional teachers are looked up in separate tables, and item.Regular
        ' chooses which one applies to each entry.
        Dim _dicP As Dictionary(Of Integer, String) = _service2.GetDicIDProfessorNomeRegular()

        Dim _dicPP As Dictionary(Of Integer, String) = _service2.GetDicIDProfessorNomeProfissional()

        Dim _dicS As Dictionary(Of Integer, String) = InovarServices.GLOBAL_.SalasService.HashSalasSimples()
        Dim _dicE As Dictionary(Of String, String) = _service.GetDicIDTurmaSiglaEscola(anoActual)
        Dim _dicT As Dictionary(Of String, String) = _service.GetDicIDTurmaNome(anoActual)
        Dim _dicNi As Dictionary(Of String, Integer) = _service.GetDicAnoTurmas(anoActual)
        Dim Dic_name As Dictionary(Of Integer, String) = GetDictonaryNome()
        Dim result As New List(Of Helper)

        For Each item In l

            ' All three class tables must contain the class, which also keeps the _dicT.Item and
            ' _dicNi.Item reads below from failing on a missing key.
            If (_dicT.ContainsKey(item.TurmaAplicacao) AndAlso _dicNi.ContainsKey(item.TurmaAplicacao) AndAlso _dicE.ContainsKey(item.TurmaAplicacao)) Then
                Dim Pre As String
                Dim Sec As String
                Dim S As String
                Dim NIP As Integer = _dicNi.Item(item.TurmaAplicacao)
                Dim Ano As String = ""

                S = If(_dicS.ContainsKey(item.IDSala), _dicS.Item(item.IDSala), "--")

                ' Regular entries use the regular teacher table and get their year label from
                ' GetDictonaryNome by level number.
                If (item.Regular) Then
                    Pre = If(_dicP.ContainsKey(item.IDProfessorPresidente), _dicP.Item(item.IDProfessorPresidente), "--")
                    Sec = If(_dicP.ContainsKey(item.IDProfessorSecretario), _dicP.Item(item.IDProfessorSecretario), "--")
                    ' A class level number with no entry in the name table, for example 17 or
                    ' 24, prints as "--".
                    Ano = Dic_name.Try(NIP, "--")
                Else
                    ' Professional entries use the professional teacher table, and their year
                    ' label is built here instead of taken from the name table.
                    Pre = If(_dicPP.ContainsKey(item.IDProfessorPresidente), _dicPP.Item(item.IDProfessorPresidente), "--")
                    Sec = If(_dicPP.ContainsKey(item.IDProfessorSecretario), _dicPP.Item(item.IDProfessorSecretario), "--")

                    ' Only levels 14, 15 and 16 get a label. Any other level keeps Ano as "",
                    ' which ranks 9999 and sorts last.
                    If (NIP = 14) Then
                        Ano = "P 10.º"
                    ElseIf (NIP = 15) Then
                        Ano = "P 11.º"
                    ElseIf (NIP = 16) Then
                        Ano = "P 12.º"
                    End If
                End If

                ' Escola falls back to "" through Try, while Turma can index directly because the
                ' check above already proved the key is present.
                Dim H As New Helper With {
                    .Ano = Ano,
                    .Dia = item.Data,
                    .Escola = _dicE.Try(item.TurmaAplicacao, ""),
                    .Hora = item.HoraInicio,
                    .Presidente = Pre,
                    .Sala = S,
                    .Secretario = Sec,
                    .Turma = _dicT.Item(item.TurmaAplicacao)}
                result.Add(H)
            End If

        Next
        Return result
    End Function

    ''' <summary>
    ''' The sort rank for each year label. Its keys match the texts produced by GetDictonaryNome and
    ''' the "P" labels set in Convert, so the order here is the order of sections in the printed
    ''' report.
    ''' </summary>
    Private Function GetDictonaryOrdem() As Dictionary(Of String, Integer)
        Dim x As New Dictionary(Of String, Integer)
        x("P3") = 0
        x("P4") = 1
        x("P5") = 2
        x("P6") = 3
        x("1.º") = 4
        x("2.º") = 5
        x("3.º") = 6
        x("4.º") = 7
        x("5.º") = 8
        x("6.º") = 9
        x("7.º") = 10
        x("8.º") = 11
        x("9.º") = 12
        x("10.º") = 13
        x("11.º") = 14
        x("12.º") = 15
        x("1.º CEF 1A") = 16
        x("2.º CEF 1A") = 17
        x("1.º CEF 1B") = 18
        x("1.º CEF 2") = 19
        x("2.º CEF 2") = 20
        x("1.º CEF 3") = 21
        x("1.º CEF 5") = 22
        x("2.º CEF 5") = 23
        x("1.º CEF 6") = 24
        x("1.º CEF 4") = 25
        x("CFC") = 26
        x("Voc 2") = 27
        x("Voc 3") = 28
        x("Voc 2 - 1") = 29
        x("Voc 2 - 2") = 30
        x("Voc 3 - 1") = 31
        x("Voc 3 - 2") = 32
        x("Voc 3 - 1") = 33
        x("Voc 3 - 2") = 34
        x("Voc 3 - 3") = 35
        x("Voc Sec - 1") = 36
        x("Voc Sec - 1") = 37
        x("Voc Sec - 2") = 38
        x("Voc Sec - 1") = 39
        x("Voc Sec - 2") = 40
        x("Voc Sec - 3") = 41
        x("PROFIJ N 1") = 42
        x("PROFIJ N 2 T 2") = 43
        x("PROFIJ N 2 T 2") = 44
        x("PROFIJ N 2 T 3") = 45
        x("PROFIJ N 3") = 46
        x("PROFIJ N 3") = 47
        x("PROFIJ N 3") = 48
        ' The professional year labels rank in the 990s, which places them after every other
        ' listed label but before unlisted labels at 9999.
        x("P 10.º") = 990
        x("P 11.º") = 991
        x("P 12.º") = 992
        Return x
    End Function

    ''' <summary>
    ''' Maps a class level number to its printed year label. Numbers not listed here get "--"
    ''' through the Try call in Convert.
    ''' </summary>
    Private Function GetDictonaryNome() As Dictionary(Of Integer, String)
        Dim x As New Dictionary(Of Integer, String)
        x(1) = "P3"
        x(2) = "P4"
        x(3) = "P5"
        x(4) = "P6"
        x(5) = "1.º"
        x(6) = "2.º"
        x(7) = "3.º"
        x(8) = "4.º"
        x(9) = "5.º"
        x(10) = "6.º"
        x(11) = "7.º"
        x(12) = "8.º"
        x(13) = "9.º"
        x(14) = "10.º"
        x(15) = "11.º"
        x(16) = "12.º"
        x(18) = "1.º CEF 1A"
        x(19) = "2.º CEF 1A"
        x(20) = "1.º CEF 1B"
        x(21) = "1.º CEF 2"
        x(22) = "2.º CEF 2"
        x(23) = "1.º CEF 3"
        x(26) = "CFC"
        x(32) = "PROFIJ N 1"
        x(33) = "PROFIJ N 2 T 2"
        x(34) = "PROFIJ N 2 T 2"
        x(35) = "PROFIJ N 2 T 3"
        x(36) = "PROFIJ N 3"
        x(37) = "PROFIJ N 3"
        x(38) = "PROFIJ N 3"
        x(42) = "1.º CEF 5"
        x(43) = "2.º CEF 5"
        x(44) = "1.º CEF 6"
        x(47) = "1.º CEF 4"

        x(48) = "Voc 2"
        x(49) = "Voc 3"
        x(50) = "Voc 2 - 1"
        x(51) = "Voc 2 - 2"
        x(52) = "Voc 3 - 1"
        x(53) = "Voc 3 - 2"
        x(54) = "Voc 3 - 1"
        x(55) = "Voc 3 - 2"
        x(56) = "Voc 3 - 3"
        x(57) = "Voc Sec - 1"
        x(58) = "Voc Sec - 1"
        x(59) = "Voc Sec - 2"
        x(60) = "Voc Sec - 1"
        x(61) = "Voc Sec - 2"
        x(62) = "Voc Sec - 3"
        Return x
    End Function

End Class
