' Defines three buttons for exam call sheets that open a configuration dialog and print
' synchronously when it returns its selection. EB134 and EB134a share one flow: the click calls
' Print, which calls the overridable ConfigPrePrint. The dialog then calls back the
' eight-parameter Print with date, time, room, row table, subject, year, output type and file
' extension. EB134a only swaps the dialog and the names. EB134b keeps the same
' dialog-then-callback pattern, but it receives school and exam-phase details through an event and
' builds a richer header. Each Print builds a header DTO, maps the DataTable rows to formula
' objects and stores the published result in _pdf.
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data

Public Class EB134
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf() As Byte
    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

#Region " SetOptions "
    Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB134")
        Me.ButtonToolTip = "Pauta de Chamada (11º e 12º ano)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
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

    ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Secundario}
        End Get
    End Property

    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each t In [Enum].GetValues(GetType(ReportDataNeeded))
                dic.Item(CType(t, ReportDataNeeded)) = False
            Next
            ' Every entry stays False; all report data comes from the dialog rather than from
            ' session selections.
            Return dic
        End Get
    End Property

#End Region

#Region " Print "
    Private Sub Print()
        ConfigPrePrint()
    End Sub

    ''' <summary>
    ''' Overridable so that EB134a can show a different dialog while keeping the same callback.
    ''' </summary>
    Overridable Sub ConfigPrePrint()
        Dim frmConfig As New JEscolhe_Disciplina11e12ano_DataHoraSala_PDFouDOC
        ' The delegate binds to the eight-parameter Print overload whose signature matches
        ' SelecionouOpcoes, not to the parameterless one.
        frmConfig.SelecionouOpcoes = AddressOf Print
        frmConfig.ShowDialog()
    End Sub

    ''' <summary>
    ''' Runs as the dialog callback. The header mixes the dialog values with the school's management
    ''' and department-head data from the application helper, and the rows come straight from dt.
    ''' </summary>
    Sub Print(data As Date, hora As String, sala As String, dt As DataTable, disciplina As String, ano As Integer, tipo As InovarMais.Core.Shared.DownloadContentType, extensao As String)

        Dim itext As New DTOReport
        Dim ah = ApplicationHelper.GetFromApplication

        Dim dto As New Relatorios.Alunos.EB134.Construtor With
        {
            .Ano = ano,
            .Coordenador = ah.Escola.NomeChefeServicos,
            .Data = data.To_ddmmyyyy_ZeroPadded,
            .Disciplina = disciplina,
            .Hora = hora,
            .IDRelatorio = Me.NomeReduzidoRelatorio,
            .NomeOrgaoGestao = ah.Escola.NomeOrgaoGestao,
            .OrgaoGestao = ah.Escola.TipoOrgaoGestao,
            .Sala = sala
        }


        Dim rpt As New Relatorios.Alunos.EB134(dto)
        ' Columns of dt are mapped onto Formula by the typed-list extension from the imported data
        ' namespace.
        Dim formulas = dt.ToTypedList(Of Relatorios.Alunos.EB134.Formula)()

        rpt.SetToReport(formulas)

        ' Publishes synchronously with the type and extension chosen in the dialog, so _pdf is set
        ' before this callback returns.
        _pdf = PublishWithFileName(rpt, _send, tipo, extensao, NomeReduzidoRelatorio)

    End Sub

#End Region

End Class

Public Class EB134a
    Inherits EB134

    ''' <summary>
    ''' The base constructor has already run and wired the click to Print; only the text and tooltip
    ''' are overwritten here.
    ''' </summary>
    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB134a")
        ButtonToolTip = "Pauta de Chamada (Básico)"
    End Sub

    ''' <summary>
    ''' Reached through the inherited Print, so EB134a changes only which dialog collects the
    ''' options.
    ''' </summary>
    Public Overrides Sub ConfigPrePrint()
        Dim frmConfig As New JEscolhe_Ano_Disciplina_DataHoraSala_PDFouDOC
        frmConfig.SelecionouOpcoes = AddressOf Print
        frmConfig.ShowDialog()
    End Sub

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.ResumeLayout(False)
    End Sub
End Class

''' <summary>
''' Stands alone rather than inheriting EB134, because its dialog raises an event with a longer
''' parameter list.
''' </summary>
Public Class EB134b
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf() As Byte
    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

#Region " SetOptions "
    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB134b")
        ButtonToolTip = "Pauta de Chamada (Provas de equivalência à frequência)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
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
    ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Secundario}
        End Get
    End Property

    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each t In [Enum].GetValues(GetType(ReportDataNeeded))
                dic.Item(CType(t, ReportDataNeeded)) = False
            Next
            Return dic
        End Get
    End Property

#End Region

#Region " Print "
    Private Sub Print()
        ConfigPrePrint()
    End Sub

    Overridable Sub ConfigPrePrint()
        Dim frmConfig As New JEscolhe_NivelEnsino_Disciplina_DataHoraSala_PDFouDOC
        ' Subscribes through AddHandler, so Print runs whenever the dialog raises
        ' SelecionouOpcoes.
        AddHandler frmConfig.SelecionouOpcoes, AddressOf Print
        frmConfig.ShowDialog()
    End Sub

    Sub Print(data As Date, hora As String, sala As String, disciplina As String, codigoDisciplina As Integer, nivelEnsino As String, fase As Integer,
              escola As String, moradaEscola As String, cpEscola As String, codigoEscola As Integer,
               dt As DataTable, tipo As InovarMais.Core.Shared.DownloadContentType, extensao As String)

        Dim itext As New DTOReport
        Dim ah = ApplicationHelper.GetFromApplication
        Dim anoLectivo = SessionHelper.GetFromSession.AnoLectivo.Texto

        ' The level name is lower-cased into the description, followed by the session school year.
        Dim descNivel = $"Provas de equivalência à frequência do {nivelEnsino.ToLower} do ensino básico {anoLectivo} - Pauta de chamada"
        ' D2 pads the code to two digits; for example, code 7 with subject "X" gives "07 X".
        Dim disc = $"{codigoDisciplina:D2} {disciplina}"
        ' A phase of 2 gives "2ª".
        Dim fas = $"{fase}ª"
        ' The school name and code sit on the first line, and the address and postal code on the
        ' second.
        Dim esc = $"{escola} ({codigoEscola:D}){vbNewLine}{moradaEscola}, {cpEscola}"

        Dim dto As New Relatorios.Alunos.EB134b.Construtor With
        {
        .ChefeServicos = ah.Escola.TipoChefeServicosAdministrativos,
        .Data = data.To_ddmmyyyy_ZeroPadded,
        .DescricaoNivel = descNivel,
        .Disciplina = disc,
        .Escola = esc,
        .Fase = fas,
        .Hora = hora,
        .IDRelatorio = Me.NomeReduzidoRelatorio,
        .NomeChefeServicos = ah.Escola.NomeChefeServicos,
        .NomeOrgaoGestao = ah.Escola.NomeOrgaoGestao,
        .OrgaoGestao = ah.Escola.TipoOrgaoGestao,
        .Sala = sala
        }

        Dim formulas = dt.ToTypedList(Of Relatorios.Alunos.EB134b.Formula)()

        Dim rpt As New Relatorios.Alunos.EB134b(dto)

        rpt.SetToReport(formulas)

        ' As in EB134, the result is published immediately with the dialog's type and extension.
        _pdf = PublishWithFileName(rpt, _send, tipo, extensao, NomeReduzidoRelatorio)
    End Sub

#End Region

End Class
