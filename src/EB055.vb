' Report button that prints support-class summaries for the one teacher and one subject held in
' the session. A click checks that both are selected, then opens a date-range dialog. Its callback
' checks again and calls ImprimeMapa055. That method queries the service, turns the rows into
' DTO_EB055 records, builds a report sorted by day and summary number, and publishes it as PDF or
' Excel. An empty result warns the user and clears the stored PDF.
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Shared
Imports Relatorios.Alunos
Imports i9.endpoint.DTO
Imports InovarMais.Core.Extensions
Imports Gizmox.WebGUI.Forms

Public Class EB055
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' The backing field _pdf holds the last published result, or Nothing after a run that found no
    ''' rows.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF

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

    ''' <summary>
    ''' True for plain clicks; Print(send) changes it for this and all later runs.
    ''' </summary>
    Private _send As Boolean = True

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send

        Print()
    End Sub

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB055")
        ButtonToolTip = "Sumários de Aulas de Apoio"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Fresh map on each read: every value False except Professor, Disciplina and GrupoApoio, the
    ''' session selections this report reads.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim n As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each en In [Enum].GetValues(GetType(ReportDataNeeded))
                n(CType(en, ReportDataNeeded)) = False
            Next

            n(ReportDataNeeded.Professor) = True
            n(ReportDataNeeded.Disciplina) = True
            n(ReportDataNeeded.GrupoApoio) = True

            Return n
        End Get
    End Property

    ''' <summary>
    ''' Stops before the dialog when the session lacks a teacher or subject; otherwise the dialog's
    ''' DatasEscolhidas callback continues the flow.
    ''' </summary>
    Private Sub Print()
        If BadDataOn() Then Exit Sub

        Dim d As New JDataInicioDataTermo With {
            ._MostraCmb = False
        }

        d.PopulateForm("Sumários de Aulas de Apoio", "Disciplina")

        d.DatasEscolhidas = AddressOf DatasEscolhidas

        d.ShowDialog()
    End Sub

#Region ""

    ''' <summary>
    ''' Validates again because the selection is read from the session here, after the dialog. It
    ''' passes the session's teacher, subject key, group name and subject name with the chosen dates
    ''' and format.
    ''' </summary>
    Private Sub DatasEscolhidas(DataInicio As Date, DataTermo As Date, formato As DownloadContentType)
        If BadDataOn() Then Exit Sub

        Dim mySession = SessionHelper.GetFromSession

        ImprimeMapa055(mySession.Report.FK_Professor, mySession.Report.FK_Disciplina, mySession.Report.Reporting_Nome_Grupo_Apoio, mySession.Report.Reporting_Nome_Disciplina, DataInicio, DataTermo, formato)
    End Sub

    ''' <summary>
    ''' Returns True when something is missing, after one warning listing every problem: teacher 0
    ''' with a subject set gives only the teacher line, and both missing gives both lines. A subject
    ''' counts as missing if its key is 0 or its name is empty.
    ''' </summary>
    Private Function BadDataOn() As Boolean
        Dim mySession = SessionHelper.GetFromSession

        Dim myr = ""

        If mySession.Report.FK_Professor = 0 Then myr &= "Não selecionou o Docente." & vbNewLine
        If mySession.Report.FK_Disciplina = 0 OrElse mySession.Report.Reporting_Nome_Disciplina = "" Then myr &= "Não selecionou a Disciplina."

        If myr = "" Then
            Return False
        Else
            MyMsg.W(myr)
            Return True
        End If
    End Function

    Private Sub ImprimeMapa055(IDProfessor As Integer, IDDisc As Integer, Grupo As String, NomeDisciplina As String, DataDe As Date, DataAte As Date, formato As DownloadContentType)
        Dim svc As New ImpressoesServiceNovoLayout
        Dim t As DataTable = svc.ImprimirMapa055(IDProfessor, IDDisc, Grupo, NomeDisciplina, DataDe, DataAte, False)

        Me.Cursor = Cursors.WaitCursor

        Dim mapa055_unificado_DTO As New List(Of DTO_EB055)

        For Each dtr As DataRow In t.Rows
            mapa055_unificado_DTO.Add(New DTO_EB055(dtr))
        Next

        ' With no rows, the cursor is restored, a warning is shown, and _pdf is cleared so PDF
        ' does not return an earlier report.
        If mapa055_unificado_DTO.Count = 0 Then
            Me.Cursor = Cursors.Default

            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)

            _pdf = Nothing

            Exit Sub
        End If

        Dim construtor = New Relatorios.Alunos.EB055.Construtor()
        construtor.AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto
        ' The report carries the same name that is later used for the published file.
        construtor.IDRelatorio = NomeReduzidoRelatorio

        Dim report As New Relatorios.Alunos.EB055(construtor)

        For Each f In (From x In mapa055_unificado_DTO Order By x.Dia, x.NumSumario)
            ' A subject name already containing "(" is kept as it is; otherwise the group is
            ' appended, so with Grupo "A" the name "Inglês" becomes "Inglês (A)".
            report.AddSource(New Relatorios.Alunos.EB055.Formula With {.Data = f.Dia.To_ddmmyyyy_ZeroPadded(), .Docente = f.Docente, .NumSumario = f.NumSumario, .Tempo = f.Tempo, .TextoSumario = f.TextoSumario, .Disciplina = If(f.Disciplina.Contains("("), f.Disciplina, (f.Disciplina & " (" & Grupo & ")")), .FaltasAlunos = f.FaltasAlunos})
        Next

        report.SetToReport()

        ' The extension follows the format: ".pdf" for PDF, ".xls" for any other value.
        _pdf = PublishWithFileName(report, _send, formato, If(formato = DownloadContentType.PDF, ".pdf", ".xls"), NomeReduzidoRelatorio)

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Typed copy of one service row; every column is read in the constructor, and Dia is parsed
    ''' back from its zero-padded text before sorting.
    ''' </summary>
    Private Class DTO_EB055
        Public Sub New(dtr As DataRow)
            _Disciplina = CStr(dtr.Item("Disciplina"))
            _Dia = CDate(CDate(dtr.Item("Data")).To_yyyymmdd_ZeroPadded())
            _Docente = CStr(dtr.Item("Docente"))
            _NumSumario = CInt(dtr.Item("NumSumario"))
            _Tempo = CStr(dtr.Item("Tempo"))
            _TextoSumario = CStr(dtr.Item("TextoSumario"))
            _FaltasAlunos = CStr(dtr.Item("FaltasAlunos"))
        End Sub

        Private _Disciplina As String
        Public ReadOnly Property Disciplina As String
            Get
                Return _Disciplina
            End Get
        End Property

        Private _Dia As Date
        Public ReadOnly Property Dia As Date
            Get
                Return _Dia
            End Get
        End Property

        Private _Docente As String
        Public ReadOnly Property Docente As String
            Get
                Return _Docente
            End Get
        End Property

        Private _NumSumario As Integer
        Public ReadOnly Property NumSumario As Integer
            Get
                Return _NumSumario
            End Get
        End Property

        Private _Tempo As String
        Public ReadOnly Property Tempo As String
            Get
                Return _Tempo
            End Get
        End Property

        Private _TextoSumario As String
        Public ReadOnly Property TextoSumario As String
            Get
                Return _TextoSumario
            End Get
        End Property

        Private _FaltasAlunos As String
        Public ReadOnly Property FaltasAlunos As String
            Get
                Return _FaltasAlunos
            End Get
        End Property
    End Class

#End Region

End Class
