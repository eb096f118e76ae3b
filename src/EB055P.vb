' Prints one professional-course support lesson summary report for the teacher and discipline
' selected in the session report context. A click or a Print(send) call runs the private Print,
' which validates that selection and opens a date-range dialog. The dialog then calls
' DatasEscolhidas, which reaches ImprimeMapa055. That method loads rows from the printing service,
' maps them to DTO_EB055, sorts them into the EB055 report, publishes it and keeps the bytes in
' _pdf, passing on the _send flag set before printing.
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions
Imports Gizmox.WebGUI.Forms

Partial Public Class EB055P
    Implements IAmReportButton

    Sub New() 
        MyBase.New
        ' The label comes from PrintHelper applied to ToString and the code "EB055P";
        ' NomeReduzidoRelatorio later passes this ButtonText through the same helper again.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB055P")
        Me.ButtonToolTip = "Sumários de Aulas de Apoio (Profissional)"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "PRIVATE Variables"
    Private _send As Boolean = True
    ''' <summary>
    ''' Set to Nothing when the chosen period returns no rows, so PDF does not keep returning an
    ''' earlier report.
    ''' </summary>
    Private _pdf As Byte()
#End Region

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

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

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property

    ''' <summary>
    ''' Starts with every ReportDataNeeded value False, then turns on only the teacher, discipline
    ''' and support group entries that DatasEscolhidas reads from the session.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim r = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each l As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                r(l) = False
            Next

            r(ReportDataNeeded.ProfessorProfissional) = True
            r(ReportDataNeeded.DisciplinaProfissional) = True
            r(ReportDataNeeded.GrupoApoio) = True


            Return r
        End Get
    End Property


    Private Sub Print()
        ' Checking here avoids asking for dates when no teacher or discipline is chosen.
        If BadDataOn() Then Return
        Dim frm As New JDataInicioDataTermo() With {._MostraCmb = False}
        frm.PopulateForm("Sumários de Aulas de Apoio (Profissional)", "Disciplina")
        frm.DatasEscolhidas = New Action(Of Date, Date, InovarMais.Core.Shared.DownloadContentType)(AddressOf DatasEscolhidas)
        frm.ShowDialog()
    End Sub

    Private Sub DatasEscolhidas(DataInicio As Date, DataTermo As Date, formato As InovarMais.Core.Shared.DownloadContentType)
        ' Checked again because the session selection is only read now, after the dialog closes.
        If BadDataOn() Then Return
        Dim sh = SessionHelper.GetFromSession
        ImprimeMapa055(sh.Report.FK_Professor, sh.Report.FK_Disciplina, sh.Report.Reporting_Nome_Grupo_Apoio,
                       sh.Report.Reporting_Nome_Disciplina, DataInicio, DataTermo, formato)
    End Sub

    Private Function BadDataOn() As Boolean
        Dim sh = SessionHelper.GetFromSession
        Dim sMensagem As String = ""
        If sh.Report.FK_Professor = 0 Then sMensagem &= "Não selecionou o Docente." & vbNewLine
        ' Both checks add to one message, so with neither chosen the user gets two lines in a
        ' single warning; a discipline counts as missing when its ID is 0 or its name is empty.
        If sh.Report.FK_Disciplina = 0 OrElse sh.Report.Reporting_Nome_Disciplina = "" Then sMensagem &= "Não selecionou a Disciplina."

        If sMensagem = "" Then Return False

        MyMsg.W(sMensagem) : Return True
    End Function

    Private Sub ImprimeMapa055(IDProfessor As Integer, IDDisc As Integer, Grupo As String, NomeDisciplina As String,
                               DataDe As Date, DataAte As Date, formato As InovarMais.Core.Shared.DownloadContentType)
        Me.Cursor = Cursors.WaitCursor

        Dim DL As New List(Of DTO_EB055)
        ' The Using block disposes the DataTable once its rows are copied into DL, so later steps
        ' read only the DTOs.
        Using Dados As DataTable = _
        New InovarServices.EnsinoBasico.ImpressoesServiceNovoLayout().ImprimirMapa055_Profissional(IDProfessor, IDDisc, Grupo,
                                                                                    NomeDisciplina, DataDe, DataAte)

            For Each dtr As DataRow In Dados.Rows
                DL.Add(New DTO_EB055(dtr))
            Next
        End Using

        If DL.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            _pdf = Nothing : Return
        End If

        Dim _Construtor = New Relatorios.Alunos.EB055.Construtor()
        _Construtor.AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto
        _Construtor.IDRelatorio = Me.NomeReduzidoRelatorio
        Dim Mapa055 As New Relatorios.Alunos.EB055(_Construtor)

        ' Rows print by day, then by summary number; for example day 3 summary 12 precedes day 3
        ' summary 14, and both follow day 2 summary 20.
        For Each m In DL.OrderBy(Function(x) x.Dia).ThenBy(Function(x) x.NumSumario)
            ' The group is appended only when the discipline has no parenthesis yet: "Matemática"
            ' with group "A" becomes "Matemática (A)", while "Matemática (B)" stays unchanged.
            Mapa055.AddSource(New Relatorios.Alunos.EB055.Formula() With {
                         .Data = m.Dia.To_ddmmyyyy_ZeroPadded,
                         .Docente = m.Docente,
                         .NumSumario = m.NumSumario,
                         .Tempo = m.Tempo,
                         .TextoSumario = m.TextoSumario,
                         .Disciplina = If(m.Disciplina.Contains("("), m.Disciplina, m.Disciplina & " (" & Grupo & ")"),
                         .FaltasAlunos = m.FaltasAlunos})
        Next

        Mapa055.SetToReport()
        ' The extension follows the format: PDF gives ".pdf" and any other format ".xls"; the
        ' published bytes become the PDF property's value.
        Me._pdf = Me.PublishWithFileName(Mapa055, _send, formato, If(formato = InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", ".xls"), Me.NomeReduzidoRelatorio)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Read-only snapshot of one service row, which lets the DataTable be disposed before the
    ''' report is built.
    ''' </summary>
    Private Class DTO_EB055
        Sub New(dtr As DataRow)
            _Disciplina = dtr("Disciplina")
            ' Dia is the Data column passed through To_yyyymmdd_ZeroPadded and stored as a Date;
            ' it is the primary sort key above.
            _Dia = CDate(dtr("Data")).To_yyyymmdd_ZeroPadded
            _Docente = CStr(dtr("Docente"))
            _NumSumario = CInt(dtr("NumSumario"))
            _Tempo = CStr(dtr("Tempo"))
            _TextoSumario = CStr(dtr("TextoSumario"))
            _FaltasAlunos = CStr(dtr("FaltasAlunos"))
        End Sub
        Public ReadOnly Property Disciplina As String
            Get
                Return _Disciplina
            End Get
        End Property
        Public ReadOnly Property Dia As Date
            Get
                Return _Dia
            End Get
        End Property
        Public ReadOnly Property Docente As String
            Get
                Return _Docente
            End Get
        End Property
        Public ReadOnly Property NumSumario As Integer
            Get
                Return _NumSumario
            End Get
        End Property
        Public ReadOnly Property Tempo As String
            Get
                Return _Tempo
            End Get
        End Property
        Public ReadOnly Property TextoSumario As String
            Get
                Return _TextoSumario
            End Get
        End Property
        Public ReadOnly Property FaltasAlunos As String
            Get
                Return _FaltasAlunos
            End Get
        End Property
        Dim _Disciplina As String
        Dim _Dia As Date
        Dim _Docente As String
        Dim _NumSumario As Integer
        Dim _Tempo As String
        Dim _TextoSumario As String
        Dim _FaltasAlunos As String
    End Class

End Class
