' Prints a list of activities and positions per teacher, in the format chosen in PrePrint.
' Administrators choose the teachers in a JImprimeCargosPorDocente dialog, which is pre-filled
' with the session's report teacher. Other users print only for that teacher and get a warning
' when none is selected. Both paths go through AbrePrePrint, which stores the teacher keys and
' opens the format chooser. Its callback packs the school year, teachers, format and two
' configuration flags into a Dados input. It then builds the pages on an ASyncTask and publishes
' them when the task completes.
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports i9.ExcelManager

Public Class EB196
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region " Classes "

    ''' <summary>
    ''' Dados is an empty subclass of the service input. It gives this button its own type for the
    ''' object passed to Impressao.EB196.Imprime.
    ''' </summary>
    Private Class Dados
        Inherits InovarServices.EnsinoBasico.Impressao.EB196.Input


    End Class

#End Region

#Region " Private "

    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    Private _tipo As DownloadContentType
    Private _extensao As String = ""
    Private _usaProfissional As Boolean
    Private _ano123 As Boolean
    Private anoLetivo As Integer

    ''' <summary>
    ''' Reset to an empty list at each click and replaced by the list passed to AbrePrePrint, so it
    ''' always holds the latest selection.
    ''' </summary>
    Private _fksProfessores As List(Of Integer)

#End Region

#Region " Constructors "

    Public Sub New()

        'Printing button properties
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB196")
        ButtonToolTip = "Lista de atividades/cargos por docente"
        Me.SetActionToPrintClick(AddressOf Print)

    End Sub

#End Region

#Region " Propriedades "

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, Me.ButtonText)
        End Get
    End Property

#End Region

#Region " Methods "

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim needs As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each x As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                needs(x) = False
            Next
            Return needs
        End Get
    End Property

#End Region

    Private Sub Print()

        Dim session As SessionHelper = SessionHelper.GetFromSession

        Me._fksProfessores = New List(Of Integer)
        Dim fkProfessor As Integer

        If session.User.E_Administrador() Then

            Dim impressao As New JImprimeCargosPorDocente

            ' The dialog gets AbrePrePrint as its callback and the session's current teacher as
            ' its initial selection. The format chooser opens only if the dialog invokes that
            ' callback.
            impressao.PopulateForm(AddressOf AbrePrePrint, {session.Report.FK_Professor})

            impressao.ShowDialog()

        Else

            ' A zero FK_Professor means no teacher is selected in the session, so the method stops
            ' before any chooser opens.
            If session.Report.FK_Professor = 0 Then
                Me.Cursor = Cursors.Default
                MyMsg.W("Selecione um docente")
                Return
            Else
                fkProfessor = session.Report.FK_Professor
            End If

            ' The single key is wrapped in a one-element list so that both branches hand
            ' AbrePrePrint the same type.
            AbrePrePrint({fkProfessor}.ToList)

        End If

    End Sub

    Private Sub AbrePrePrint(fksProfessores As List(Of Integer))
        Me._fksProfessores = fksProfessores
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC_Excel)
    End Sub

    Private Sub Print(ByVal data As PrePrintDTO)

        Dim session As SessionHelper = SessionHelper.GetFromSession
        Dim appl As ApplicationHelper = ApplicationHelper.GetFromApplication()

        Me._tipo = data.Formato
        Me._extensao = data.Extensao
        ' The configuration flags and the school year are read when the format is confirmed, not
        ' at click time.
        Me._usaProfissional = appl.Config.TemProfissional()
        Me._ano123 = appl.Config_profissional.AnoCurricular123()

        Me.anoLetivo = session.AnoLectivo.Inteiro

        Dim dadosImpressao As New Dados With {
            .AnoLetivo = Me.anoLetivo,
            .FK_Professores = Me._fksProfessores,
            .Formato = Me._tipo,
            .UsaProfissional = Me._usaProfissional,
            .AnoLectivo123 = Me._ano123
        }

        ' Both lambdas capture the same dadosImpressao, so DoFinalWork publishes in the same
        ' Formato that GenerateReport used.
        Call New ASyncTask(300).Run(Sub() GenerateReport(dadosImpressao), Sub() DoFinalWork(dadosImpressao))

    End Sub

    Private Sub GenerateReport(_dados As Dados)

        ' The cursor shows a wait state while the service builds the document and is restored once
        ' the page has been added.
        Me.Cursor = Cursors.WaitCursor
        Dim rel As New Impressao.EB196
        AddPage(rel.Imprime(_dados))
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub DoFinalWork(_dados As Dados)
        ' The format comes from the shared input and the extension from the field set in
        ' Print(data). The published bytes become PDF.
        Me._pdf = PublishWithFileName(Me._send, _dados.Formato, Me._extensao, Me.NomeReduzidoRelatorio)
    End Sub

End Class
