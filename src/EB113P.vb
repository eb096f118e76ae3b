' Produces a per-class behaviour record for the professional level. Print checks that at least one
' class is selected and opens the pre-print dialog, which passes the user's choice to
' GenerateReport. GenerateReport merges the selected classes and hands dates, grades and options
' to Imprime. Imprime packs them into an Input and runs StartPrint and then FinishPrint through an
' ASyncTask, with both sharing one DTOReport that carries the dialog settings. StartPrint adds a
' single page with or without behaviours, and FinishPrint publishes it into the bytes that PDF
' returns.
Imports InovarMais.Reporting
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico.Impressao.EB113
Public Class EB113P
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Carries every value that StartPrint needs, since StartPrint receives only this object.
    ''' </summary>
    Class Input
        Public Property pksturmas As IEnumerable(Of Integer)
        Public Property dataInicio As DateTime
        Public Property dataTermo As DateTime
        Public Property anoLetivo As Integer
        Public Property ComComportamentos As Boolean
        Public Property DTOReport As DTOReport
        Public Property NomeReduzidoRelatorio As String
        ''' <summary>
        ''' Starts as an empty list, but Imprime replaces it with the grades chosen in the dialog.
        ''' </summary>
        Public Property Graus As New List(Of Grau)
    End Class

#Region "CONSTRUTOR"

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB113P")
        Me.ButtonToolTip = "Registo de comportamentos dos alunos por turma (Profissional)"
        Me.SetActionToPrintClick(New Action(AddressOf Print))
    End Sub

#End Region

#Region "PROPRIEDADES"

    ''' <summary>
    ''' Set by Print(send); it stays True when the print starts from the button click.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

#End Region

#Region "PROPRIEDADES"
    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

#End Region

#Region "NIVEIS DE ENSINO COMPATIVEIS"

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Dim listaNiveis As New List(Of NivelEnsino)
            listaNiveis.Add(NivelEnsino.FormacaoProfissional)
            Return listaNiveis.ToArray()
        End Get
    End Property

#End Region

#Region "NECESSIDADE DE DADOS"

    Public ReadOnly Property NeededData() As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim valuesDict = New Generic.Dictionary(Of ReportDataNeeded, Boolean)

            For Each value In [Enum].GetValues(GetType(ReportDataNeeded))
                valuesDict(value) = False
            Next

            valuesDict(ReportDataNeeded.Turma) = True
            valuesDict(ReportDataNeeded.Turmas) = True

            Return valuesDict
        End Get
    End Property

#End Region

#Region "ACÇÂO DE IMPRESSÃO"

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private Sub Print()
        Dim _mysession = SessionHelper.GetFromSession

        ' Stops with a warning when neither a single class nor a class list is selected.
        If _mysession.Report.FK_Turma = 0 AndAlso
            _mysession.Report.Turmas.Count = 0 Then

            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If


        ' The dialog asks for a date range, behaviour grade options and PDF or Excel output, then
        ' runs GenerateReport with the choice.
        PrePrint.Open(
               AddressOf GenerateReport,
               PrePrint.Opcao.DataInicio_DataTermo,
               PrePrint.Opcao.MostraGrausComportamento,
               PrePrint.Opcao.GrausDeComportamentoProfissional,
               PrePrint.Opcao.PDF_Excel)
    End Sub

    Private Sub GenerateReport(conf As PrePrintDTO)
        Dim _mysess = SessionHelper.GetFromSession()
        ' Joins the selected class keys with the single class and drops duplicates. Example: keys
        ' 5 and 7 with FK_Turma 7 give 5 and 7, while key 5 with FK_Turma 0 gives 5 and 0.
        Dim pks = _mysess.Report.Turmas.Keys.Concat(New Integer() {_mysess.Report.FK_Turma})
        Me.Imprime(
            pks.Distinct(),
            conf.DataInicio,
            conf.DataTermo,
           _mysess.AnoLectivo.Inteiro,
            conf.ComGrausComportamento,
            conf,
            conf.GrausDeComportamento
        )
    End Sub

    Private Sub Imprime(pksturma As IEnumerable(Of Integer), dataInicio As Date, dataTermo As Date,
                        anoLetivo As Integer, ComComportamentos As Boolean, conf As PrePrintDTO, graus As List(Of Grau))

        ' The same DTOReport goes into Input and to FinishPrint, so both read the output format
        ' from its PrePrintConfis.
        Dim dto = New DTOReport

        dto.PrePrintConfis = conf

        Dim data = New Input
        data.anoLetivo = anoLetivo
        data.ComComportamentos = ComComportamentos
        data.dataInicio = dataInicio
        data.dataTermo = dataTermo
        data.pksturmas = pksturma
        data.NomeReduzidoRelatorio = Me.NomeReduzidoRelatorio
        data.DTOReport = dto
        data.Graus = graus


        Dim c As New InovarMais.Core.Web.ASyncTask(300, "", Nothing)
        ' StartPrint receives data and builds the page, and FinishPrint then receives dto and
        ' publishes.
        c.Run(AddressOf StartPrint, data, AddressOf FinishPrint, dto)
    End Sub

    Private Sub StartPrint(param As Input)
        ' When no classes are given, no page is added.
        If Not param.pksturmas Is Nothing AndAlso param.pksturmas.Any Then
            Dim factory = New Impressao.EB113()


            ' Both branches send the same input, so ComComportamentos only picks the factory
            ' method; the Return keeps the second page from being added.
            If param.ComComportamentos Then

                Me.AddPage(factory.PrintComComportamento(New Impressao.EB113.Input() With {
                    .Formato = param.DTOReport.PrePrintConfis.Formato,
                    .NomeReduzidoRelatorio = param.NomeReduzidoRelatorio,
                    .dataInicio = param.dataInicio,
                    .dataTermo = param.dataTermo,
                    .ComComportamentos = param.ComComportamentos,
                    .anoLetivo = param.anoLetivo,
                    .pksturmas = param.pksturmas,
                    .Graus = param.Graus
                   }, InovarMais.Core.Shared.AppItem.App))

                Return

            End If

            Me.AddPage(factory.PrintSemComportamento(New Impressao.EB113.Input() With {
                    .Formato = param.DTOReport.PrePrintConfis.Formato,
                    .NomeReduzidoRelatorio = param.NomeReduzidoRelatorio,
                    .dataInicio = param.dataInicio,
                    .dataTermo = param.dataTermo,
                    .ComComportamentos = param.ComComportamentos,
                    .anoLetivo = param.anoLetivo,
                    .pksturmas = param.pksturmas,
                    .Graus = param.Graus
            }, InovarMais.Core.Shared.AppItem.App))

        End If
    End Sub

    Private Sub FinishPrint(param As DTOReport)
        ' Publishes with the format and extension chosen in the dialog, and the result is what PDF
        ' returns.
        _pdf = Me.PublishWithFileName(_send, param.PrePrintConfis.Formato, param.PrePrintConfis.Extensao, Me.NomeReduzidoRelatorio, False)

    End Sub

#End Region
End Class
