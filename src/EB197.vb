' Prints a list of activities and positions per class, with the classes grouped by application
' item. The optional AppItem passed to the constructor, Cargos_Atividades by default, decides
' which key a non-administrator's single class is stored under. Administrators pick classes in a
' JImprimeCargoPorTurma dialog instead. Either way AbrePrePrint stores the dictionary and opens
' the format chooser. Its callback builds a Dados input from the year and flags captured at click
' time, the classes and the chosen format. It runs the generation on an ASyncTask and publishes
' when the task finishes.
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.EnsinoBasico.Impressao
Imports i9.ExcelManager

Public Class EB197
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region "Classes"

    Private Class Dados
        Inherits InovarServices.EnsinoBasico.Impressao.EB197.Input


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
    ''' Maps each application item to the class keys chosen under it. For example, a
    ''' non-administrator click with class 12 selected yields one entry, Cargos_Atividades mapped to
    ''' a list containing 12.
    ''' </summary>
    Private _fksTurmas As Dictionary(Of AppItem, List(Of Integer))
    Private _appItem As AppItem

#End Region

#Region " Constructors "

    Public Sub New(Optional AplicacaoPorDefeito As AppItem = AppItem.Cargos_Atividades)

        'Printing button properties
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB197")
        ButtonToolTip = "Lista de atividades/cargos por turma"
        Me.SetActionToPrintClick(AddressOf Print)
        ' Stored so that the non-administrator path knows which dictionary key to file the session
        ' class under.
        Me._appItem = AplicacaoPorDefeito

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
        Dim appl As ApplicationHelper = ApplicationHelper.GetFromApplication()

        ' A fresh dictionary is created on each click, so classes chosen in an earlier run do not
        ' carry over.
        Me._fksTurmas = New Dictionary(Of AppItem, List(Of Integer))

        ' The configuration flags and the school year are captured at click time. Print(data)
        ' later copies them into the report input without reading them again.
        Me._usaProfissional = appl.Config.TemProfissional
        Me._ano123 = appl.Config_profissional.AnoCurricular123

        Me.anoLetivo = session.AnoLectivo.Inteiro

        If session.User.E_Administrador() Then
            Dim impressao As New JImprimeCargoPorTurma
            ' Passes AbrePrePrint as the callback, the session class as the preselection and
            ' Nothing as the third argument. Whatever dictionary the dialog sends back replaces
            ' _fksTurmas.
            impressao.PopulateForm(AddressOf AbrePrePrint, {session.Report.FK_Turma}, Nothing)
            impressao.ShowDialog()
        Else
            ' A zero FK_Turma means no class is selected, so the user is warned and nothing is
            ' opened.
            If session.Report.FK_Turma = 0 Then
                Me.Cursor = Cursors.Default
                MyMsg.W("Selecione uma turma")
                Return
            Else
                ' Index assignment adds the entry for _appItem, or overwrites it if it already
                ' exists.
                Me._fksTurmas(Me._appItem) = {session.Report.FK_Turma}.ToList
            End If

            AbrePrePrint(Me._fksTurmas)

        End If

    End Sub

    Private Sub AbrePrePrint(fksTurmas As Dictionary(Of AppItem, List(Of Integer)))
        Me._fksTurmas = fksTurmas
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC_Excel)
    End Sub

    Private Sub Print(ByVal data As PrePrintDTO)

        ' The wait cursor is set here and again in GenerateReport. It is restored both at the end
        ' of GenerateReport and in DoFinalWork.
        Me.Cursor = Cursors.WaitCursor

        Me._tipo = data.Formato
        Me._extensao = data.Extensao

        Dim dadosImpressao As New Dados With {
            .AnoLetivo = Me.anoLetivo,
            .FK_Turmas = Me._fksTurmas,
            .Formato = Me._tipo,
            .UsaProfissional = Me._usaProfissional,
            .AnoCurricular123 = Me._ano123
        }

        ' The same dadosImpressao is captured by both lambdas. DoFinalWork publishes from _tipo
        ' and _extensao, which were set from the same PrePrint result just above.
        Call New ASyncTask(300).Run(Sub() GenerateReport(dadosImpressao), Sub() DoFinalWork(dadosImpressao))

    End Sub

    Private Sub GenerateReport(_dados As Dados)

        Dim rel As New Impressao.EB197
        Me.Cursor = Cursors.WaitCursor
        AddPage(rel.Imprime(_dados))
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub DoFinalWork(_dados As Dados)
        Me.Cursor = Cursors.Default
        ' The returned bytes become the PDF exposed through IAmReportButton.
        Me._pdf = PublishWithFileName(Me._send, Me._tipo, Me._extensao, Me.NomeReduzidoRelatorio)
    End Sub

End Class
