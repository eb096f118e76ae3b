' Builds the meetings-calendar report as a button that opens a pre-print dialog, then turns the
' chosen meeting moment into PDF or document output. The dialog calls back the overload of Print
' that takes the configuration. That overload loads the calendar entries and has Convert turn them
' into Helper rows with names, rooms, years and schools filled in. It sorts the rows by date and
' time and passes them to one of six Generate functions, picked by the school grouping and the
' meeting members chosen. The result is published, and the returned bytes are kept in _pdf for the
' PDF property.
Imports Gizmox.WebGUI.Forms
Imports Telerik.Reporting
Imports Relatorios.Alunos
Imports System.Data.SqlClient
Imports InovarDestaques.classesLigeiras
Imports Gizmox.WebGUI.Common
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarServices

Public Class EB176
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Holds the send flag passed to the publish step. It starts True and is overwritten only by
    ''' Print(send), so a later print reuses the last value given.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds Nothing until a print has finished publishing. After that it holds what
    ''' PublishWithFileName returned.
    ''' </summary>
    Private _pdf As Byte()

    Public Sub New()
        ' The label is built from the type name and the fixed code, while NomeReduzidoRelatorio
        ' rebuilds it from the label itself.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB176")
        ButtonToolTip = "Calendário de Reuniões (por data)"
        ' Registers Print as the click action, so a click goes through the dialog below rather
        ' than printing straight away.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property
    ''' <summary>
    ''' Only valid after a run through Print(conf). It keeps the last run's output until the next
    ''' run replaces it.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Stores the flag before opening the dialog, because the callback reads _send only when the
    ''' user confirms.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Returns an empty array rather than Nothing.
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property
    ''' <summary>
    ''' Builds a fresh dictionary on each read, with every ReportDataNeeded value present and set to
    ''' False.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each k As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(k) = False
            Next

            Return ret
        End Get
    End Property

    ''' <summary>
    ''' The dialog is offered the meeting-moment picker, seeded with
    ''' ReportingHelper.PK_MomentoReuniao, plus the school-grouping, meeting-members and
    ''' output-format options. On confirm it calls Print(conf) with the choices.
    ''' </summary>
    Private Sub Print()
        PrePrint.Open(
             AddressOf Print,
             Tuple.Create(PrePrint.Opcao.MomentosReunioes, New Object() {ReportingHelper.PK_MomentoReuniao}),
            Tuple.Create(PrePrint.Opcao.AgrupaPorEscola, New Object() {}),
            Tuple.Create(PrePrint.Opcao.ElementosReunioes, New Object() {}),
            Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {})
         )
    End Sub
    Private Sub Print(conf As PrePrintDTO)
        ' Fetches the calendar for the chosen moment. The professional-courses setting is read
        ' from the application config on each print.
        Dim l = (New InovarServices.EnsinoBasico.CalendarioReunioesService(ApplicationHelper.GetFromApplication().Config.TemProfissional)).GetListTurmasComCalendario(conf.IDMomento)
        Dim gggh As List(Of Helper) = Convert(l)
        ' Dia holds both the date and the start time (see Convert), so meetings on the same day
        ' come out ordered by hour. OrderBy is stable, so equal times keep the order Convert
        ' produced.
        Dim ggg As List(Of Helper) = gggh.OrderBy(Function(x) x.Dia).ToList()


        ' The two settings select one of six layouts. For example, AgrupaPorEscola True with
        ' Elementos Presidente uses GeneratePorEscolaComPresidente. Any Elementos value other than
        ' Nenhum or Presidente falls through to the president-and-secretary layout.
        If conf.AgrupaPorEscola Then
            If conf.Elementos = PreImpressao_ElementosReuniao.ElementosReuniao.Nenhum Then
                AddPage(GeneratePorEscolaSemNada(ggg), conf.Formato, False)
            ElseIf conf.Elementos = PreImpressao_ElementosReuniao.ElementosReuniao.Presidente Then
                AddPage(GeneratePorEscolaComPresidente(ggg), conf.Formato, False)
            Else
                AddPage(GeneratePorEscolaComPresidenteSecretario(ggg), conf.Formato, False)
            End If
        Else
            If conf.Elementos = PreImpressao_ElementosReuniao.ElementosReuniao.Nenhum Then
                AddPage(GeneratePorAgrupamentoSemNada(ggg), conf.Formato, False)
            ElseIf conf.Elementos = PreImpressao_ElementosReuniao.ElementosReuniao.Presidente Then
                AddPage(GeneratePorAgrupamentoComPresidente(ggg), conf.Formato, False)
            Else
                AddPage(GeneratePorAgrupamentoComPresidenteSecretario(ggg), conf.Formato, False)
            End If
        End If
        ' Runs after exactly one page was added. The report's short name becomes the file name.
        _pdf = PublishWithFileName(_send, conf, NomeReduzidoRelatorio)
    End Sub
    ''' <summary>
    ''' Each Generate function has the same shape: it creates the report class with IDRelatorio set
    ''' to the short name, then maps each Helper row to that report's Formula, in list order. This
    ''' one skips Presidente and Secretario.
    ''' </summary>
    Private Function GeneratePorEscolaSemNada(l As List(Of Helper)) As Telerik.Reporting.Report
        Dim formulas As List(Of EB176_Escola.Formula)
        Dim r As New EB176_Escola.Construtor
        r.IDRelatorio = NomeReduzidoRelatorio
        Dim os = New Relatorios.Alunos.EB176_Escola(r)

        formulas = New List(Of EB176_Escola.Formula)
        l.ForEach(Sub(x) formulas.Add(New Relatorios.Alunos.EB176_Escola.Formula() With {
                    .Ano = x.Ano,
                    .Dia = x.Dia.To_ddmmyyyy_ZeroPadded(),
                    .Escola = x.Escola,
                    .Hora = x.Hora,
                    .Sala = x.Sala,
                    .Turma = x.Turma
                }))
        os.AddSource(formulas)

        Return os
    End Function
    ''' <summary>
    ''' Same mapping as GeneratePorEscolaSemNada, but it also copies Presidente into a
    ''' president-only school layout.
    ''' </summary>
    Private Function GeneratePorEscolaComPresidente(l As List(Of Helper)) As Telerik.Reporting.Report
        Dim formulas As List(Of EB176_SoPresidenteEscola.Formula)
        Dim r As New EB176_SoPresidenteEscola.Construtor
        r.IDRelatorio = NomeReduzidoRelatorio
        Dim os = New EB176_SoPresidenteEscola(r)

        formulas = New List(Of EB176_SoPresidenteEscola.Formula)
        l.ForEach(Sub(x) formulas.Add(New EB176_SoPresidenteEscola.Formula() With {
                    .Ano = x.Ano,
                    .Presidente = x.Presidente,
                    .Dia = x.Dia.To_ddmmyyyy_ZeroPadded(),
                    .Escola = x.Escola,
                    .Hora = x.Hora,
                    .Sala = x.Sala,
                    .Turma = x.Turma
                }))
        os.AddSource(formulas)

        Return os
    End Function
    ''' <summary>
    ''' Copies both Presidente and Secretario into the school layout that shows both members.
    ''' </summary>
    Private Function GeneratePorEscolaComPresidenteSecretario(l As List(Of Helper)) As Telerik.Reporting.Report
        Dim formulas As List(Of EB176_ComPresidenteSecretarioEscola.Formula)
        Dim r As New EB176_ComPresidenteSecretarioEscola.Construtor
        r.IDRelatorio = NomeReduzidoRelatorio
        Dim os = New EB176_ComPresidenteSecretarioEscola(r)

        formulas = New List(Of EB176_ComPresidenteSecretarioEscola.Formula)
        l.ForEach(Sub(x) formulas.Add(New EB176_ComPresidenteSecretarioEscola.Formula() With {
                    .Ano = x.Ano,
                    .Presidente = x.Presidente,
                    .Secretario = x.Secretario,
                    .Dia = x.Dia.To_ddmmyyyy_ZeroPadded(),
                    .Escola = x.Escola,
                    .Hora = x.Hora,
                    .Sala = x.Sala,
                    .Turma = x.Turma
                }))
        os.AddSource(formulas)

        Return os
    End Function
    ''' <summary>
    ''' Same fields as GeneratePorEscolaSemNada, but fed to the layout not grouped by school. Escola
    ''' is still filled in on every row.
    ''' </summary>
    Private Function GeneratePorAgrupamentoSemNada(l As List(Of Helper)) As Telerik.Reporting.Report
        Dim formulas As List(Of EB176_Agrupamento.Formula)
        Dim r As New EB176_Agrupamento.Construtor
        r.IDRelatorio = NomeReduzidoRelatorio
        Dim os = New EB176_Agrupamento(r)

        formulas = New List(Of EB176_Agrupamento.Formula)
        l.ForEach(Sub(x) formulas.Add(New EB176_Agrupamento.Formula() With {
                    .Ano = x.Ano,
                    .Dia = x.Dia.To_ddmmyyyy_ZeroPadded(),
                    .Escola = x.Escola,
                    .Hora = x.Hora,
                    .Sala = x.Sala,
                    .Turma = x.Turma
                }))
        os.AddSource(formulas)

        Return os
    End Function
    ''' <summary>
    ''' Ungrouped layout that adds only the president.
    ''' </summary>
    Private Function GeneratePorAgrupamentoComPresidente(l As List(Of Helper)) As Telerik.Reporting.Report
        Dim formulas As List(Of EB176_ComPresidenteAgrupamento.Formula)
        Dim r As New EB176_ComPresidenteAgrupamento.Construtor
        r.IDRelatorio = NomeReduzidoRelatorio
        Dim os = New EB176_ComPresidenteAgrupamento(r)

        formulas = New List(Of EB176_ComPresidenteAgrupamento.Formula)
        l.ForEach(Sub(x) formulas.Add(New EB176_ComPresidenteAgrupamento.Formula() With {
                    .Ano = x.Ano,
                    .Presidente = x.Presidente,
                    .Dia = x.Dia.To_ddmmyyyy_ZeroPadded(),
                    .Escola = x.Escola,
                    .Hora = x.Hora,
                    .Sala = x.Sala,
                    .Turma = x.Turma
                }))
        os.AddSource(formulas)

        Return os
    End Function
    ''' <summary>
    ''' Ungrouped layout that shows both president and secretary.
    ''' </summary>
    Private Function GeneratePorAgrupamentoComPresidenteSecretario(l As List(Of Helper)) As Telerik.Reporting.Report
        Dim formulas As List(Of EB176_ComPresidenteSecretarioAgrupamento.Formula)
        Dim r As New EB176_ComPresidenteSecretarioAgrupamento.Construtor
        r.IDRelatorio = NomeReduzidoRelatorio
        Dim os = New EB176_ComPresidenteSecretarioAgrupamento(r)

        formulas = New List(Of EB176_ComPresidenteSecretarioAgrupamento.Formula)
        l.ForEach(Sub(x) formulas.Add(New EB176_ComPresidenteSecretarioAgrupamento.Formula() With {
                    .Ano = x.Ano,
                    .Presidente = x.Presidente,
                    .Secretario = x.Secretario,
                    .Dia = x.Dia.To_ddmmyyyy_ZeroPadded(),
                    .Escola = x.Escola,
                    .Hora = x.Hora,
                    .Sala = x.Sala,
                    .Turma = x.Turma
                }))
        os.AddSource(formulas)

        Return os
    End Function


    ''' <summary>
    ''' One printable row per meeting, filled only by Convert. The text fields are already resolved
    ''' names, or "--" or "" where a lookup missed.
    ''' </summary>
    Private Class Helper
        Public Property Dia As Date
        Public Property Hora As String
        Public Property Ano As String
        Public Property Turma As String
        Public Property Presidente As String
        Public Property Secretario As String
        Public Property Escola As String
        Public Property Sala As String
    End Class

    Private Function Convert(l As List(Of InovarServices.DALDTOs.DTOCalendarioDeReunioes)) As List(Of Helper)
        ' The session's school year selects the class dictionaries below and the aggregated-class
        ' lookup.
        Dim idano As Integer = SessionHelper.GetFromSession().AnoLectivo.Inteiro


        Dim CTS As InovarServices.EnsinoBasico.EscalonarReunioesService
        CTS = New InovarServices.EnsinoBasico.EscalonarReunioesService()
        Dim crs = New InovarServices.EnsinoBasico.CalendarioReunioesService(ApplicationHelper.GetFromApplication().Config.TemProfissional)

        ' Teacher names come from two separate dictionaries, and each entry's Regular flag decides
        ' which one is searched.
        Dim hashR As Dictionary(Of Integer, String) = crs.GetDicIDProfessorNomeRegular()
        Dim hashP As Dictionary(Of Integer, String) = crs.GetDicIDProfessorNomeProfissional()
        Dim hashSalas_ As Dictionary(Of Integer, String) = InovarServices.GLOBAL_.SalasService.HashSalasSimples()
        Dim hashTurmaEscola As Dictionary(Of String, String) = CTS.GetDicIDTurmaSiglaEscola(idano)
        Dim hashTurmaNome As Dictionary(Of String, String) = CTS.GetDicIDTurmaNome(idano)
        Dim hashAno As Dictionary(Of String, Integer) = CTS.GetDicAnoTurmas(idano)
        ' hashOrdem maps the numeric year id to its display label, for example 5 to "1.º".
        Dim hashOrdem As Dictionary(Of Integer, String) = Me.GetDictonaryNome()
        Dim l4 = New List(Of Helper)

        For Each e As InovarServices.DALDTOs.DTOCalendarioDeReunioes In l
            ' An entry is dropped unless its TurmaAplicacao has a name, a year and a school. The
            ' report therefore never shows classes the current year's dictionaries don't know.
            If hashTurmaNome.ContainsKey(e.TurmaAplicacao) AndAlso hashAno.ContainsKey(e.TurmaAplicacao) AndAlso hashTurmaEscola.ContainsKey(e.TurmaAplicacao) Then
                Dim idAnoTurma As Integer = hashAno(e.TurmaAplicacao)
                Dim ano As String = ""
                Dim presidente As String = ""
                Dim secretario As String = ""
                ' An unknown room prints as "--" instead of failing the lookup.
                Dim sala As String = If(hashSalas_.ContainsKey(e.IDSala), hashSalas_(e.IDSala), "--")
                ' Stays the regular group unless the entry is non-regular. It is then passed on to
                ' select which aggregated classes are fetched.
                Dim IDGrupoProjetoOuCurso As InovarMais.Core.Shared.AppItem = InovarMais.Core.Shared.AppItem.GrupoDocenciaRegular

                If e.Regular Then
                    ' Missing president or secretary ids print as "--". A year id missing from
                    ' hashOrdem leaves Ano empty.
                    presidente = If(hashR.ContainsKey(e.IDProfessorPresidente), hashR(e.IDProfessorPresidente), "--")
                    secretario = If(hashR.ContainsKey(e.IDProfessorSecretario), hashR(e.IDProfessorSecretario), "--")
                    ano = If(hashOrdem.ContainsKey(idAnoTurma), hashOrdem(idAnoTurma), "")
                Else
                    presidente = If(hashP.ContainsKey(e.IDProfessorPresidente), hashP(e.IDProfessorPresidente), "--")
                    secretario = If(hashP.ContainsKey(e.IDProfessorSecretario), hashP(e.IDProfessorSecretario), "--")
                    ' Non-regular entries ignore hashOrdem. Only year ids 14, 15 and 16 get a
                    ' label, from "P 10.º" to "P 12.º"; any other id leaves Ano empty.
                    If idAnoTurma = 14 Then
                        ano = "P 10.º"
                    ElseIf idAnoTurma = 15 Then
                        ano = "P 11.º"
                    ElseIf idAnoTurma = 16 Then
                        ano = "P 12.º"
                    End If
                    IDGrupoProjetoOuCurso = InovarMais.Core.Shared.AppItem.GrupoOutros
                End If

                Dim turma As String = hashTurmaNome(e.TurmaAplicacao)
                ' Aggregation is looked up by IDTurma, although the name above came from
                ' TurmaAplicacao.
                Dim agregadas = InovarServices.EnsinoBasico.RestricoesTurmasAgrupadasService.GetAgregadasAMim(e.IDTurma, IDGrupoProjetoOuCurso, idano)
                ' Classes grouped with this one are stacked in one cell, one per line. For
                ' example, "5A" plus an aggregated "5B ano" gives "5A", a line break, then "5B".
                ' Only the aggregated names have " ano" removed.
                If agregadas IsNot Nothing AndAlso agregadas.Any() Then
                    Dim l2 = {turma}.ToList()
                    l2.AddRange(agregadas.Select(Function(x) x.Turma.Replace(" ano", "")).ToList)
                    turma = String.Join(Environment.NewLine, l2)
                End If


                Dim tmp = New Helper With {
                    .Ano = ano,
                    .Dia = CDate(e.Data).AddTime(e.HoraInicio),
                    .Escola = InovarMais.Core.Extensions.Collections.Dictionaries.[Try](hashTurmaEscola, e.TurmaAplicacao, ""),
                    .Hora = e.HoraInicio,
                    .Presidente = presidente,
                    .Sala = sala,
                    .Secretario = secretario,
                    .Turma = turma
                }


                l4.Add(tmp)

            End If
        Next

        Return l4
    End Function
    ''' <summary>
    ''' Maps year labels to sort ranks. Indexer assignment overwrites, so a label written more than
    ''' once keeps its last rank. The "P 10.º" to "P 12.º" labels get 990 to 992, which places them
    ''' after every other label.
    ''' </summary>
    Private Function GetDictonaryOrdem() As Dictionary(Of String, Integer)
        Dim ret = New Dictionary(Of String, Integer)
        ret("P3") = 0
        ret("P4") = 1
        ret("P5") = 2
        ret("P6") = 3
        ret("1.º") = 4
        ret("2.º") = 5
        ret("3.º") = 6
        ret("4.º") = 7
        ret("5.º") = 8
        ret("6.º") = 9
        ret("7.º") = 10
        ret("8.º") = 11
        ret("9.º") = 12
        ret("10.º") = 13
        ret("11.º") = 14
        ret("12.º") = 15
        ret("1.º CEF 1A") = 16
        ret("2.º CEF 1A") = 17
        ret("1.º CEF 1B") = 18
        ret("1.º CEF 2") = 19
        ret("2.º CEF 2") = 20
        ret("1.º CEF 3") = 21
        ret("1.º CEF 5") = 22
        ret("2.º CEF 5") = 23
        ret("1.º CEF 6") = 24
        ret("1.º CEF 4") = 25
        ret("CFC") = 26
        ret("Voc 2") = 27
        ret("Voc 3") = 28
        ret("Voc 2 - 1") = 29
        ret("Voc 2 - 2") = 30
        ret("Voc 3 - 1") = 31
        ret("Voc 3 - 2") = 32
        ret("Voc 3 - 1") = 33
        ret("Voc 3 - 2") = 34
        ret("Voc 3 - 3") = 35
        ret("Voc Sec - 1") = 36
        ret("Voc Sec - 1") = 37
        ret("Voc Sec - 2") = 38
        ret("Voc Sec - 1") = 39
        ret("Voc Sec - 2") = 40
        ret("Voc Sec - 3") = 41
        ret("PROFIJ N 1") = 42
        ret("PROFIJ N 2 T 2") = 43
        ret("PROFIJ N 2 T 2") = 44
        ret("PROFIJ N 2 T 3") = 45
        ret("PROFIJ N 3") = 46
        ret("PROFIJ N 3") = 47
        ret("PROFIJ N 3") = 48
        ret("P 10.º") = 990
        ret("P 11.º") = 991
        ret("P 12.º") = 992
        Return ret
    End Function
    ''' <summary>
    ''' Builds a new dictionary on each call. The keys are unique integers, though some labels
    ''' repeat, for example 36, 37 and 38 all map to "PROFIJ N 3". Ids such as 17, 39 to 41 and 46
    ''' have no entry, so Convert gives them an empty Ano.
    ''' </summary>
    Private Function GetDictonaryNome() As Dictionary(Of Integer, String)
        Return New Dictionary(Of Integer, String) From {
            {1, "P3"},
            {2, "P4"},
            {3, "P5"},
            {4, "P6"},
            {5, "1.º"},
            {6, "2.º"},
            {7, "3.º"},
            {8, "4.º"},
            {9, "5.º"},
            {10, "6.º"},
            {11, "7.º"},
            {12, "8.º"},
            {13, "9.º"},
            {14, "10.º"},
            {15, "11.º"},
            {16, "12.º"},
            {18, "1.º CEF 1A"},
            {19, "2.º CEF 1A"},
            {20, "1.º CEF 1B"},
            {21, "1.º CEF 2"},
            {22, "2.º CEF 2"},
            {23, "1.º CEF 3"},
            {24, "OP-I"},
            {25, "OP-II"},
            {26, "OP-III"},
            {27, "P-CIDSE"},
            {28, "P-CIDDOV"},
            {29, "P-CIDPP"},
            {30, "P-CIDOCUP"},
            {31, "OP-PROF"},
            {32, "PROFIJ N 1"},
            {33, "PROFIJ N 2 T 2"},
            {34, "PROFIJ N 2 T 2"},
            {35, "PROFIJ N 2 T 3"},
            {36, "PROFIJ N 3"},
            {37, "PROFIJ N 3"},
            {38, "PROFIJ N 3"},
            {42, "1.º CEF 5"},
            {43, "2.º CEF 5"},
            {44, "1.º CEF 6"},
            {45, "CFC"},
            {47, "1.º CEF 4"},
            {48, "Voc 2"},
            {49, "Voc 3"},
            {50, "Voc 2 - 1"},
            {51, "Voc 2 - 2"},
            {52, "Voc 3 - 1"},
            {53, "Voc 3 - 2"},
            {54, "Voc 3 - 1"},
            {55, "Voc 3 - 2"},
            {56, "Voc 3 - 3"},
            {57, "Voc Sec - 1"},
            {58, "Voc Sec - 1"},
            {59, "Voc Sec - 2"},
            {60, "Voc Sec - 1"},
            {61, "Voc Sec - 2"},
            {62, "Voc Sec - 3"}
        }
    End Function
End Class
