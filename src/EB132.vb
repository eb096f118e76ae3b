' Builds a PDF of summaries that were not written for non-teaching activities, with one page set
' per position, for one teacher or for each teacher in the session list. A click runs Print, which
' opens the pre-print dialog for date range, position and time. The dialog's callback,
' StartPrinting, packs the session teacher data and the options into MyData and runs
' StartPrintTask in the background. StartPrintTask calls GenerateReport once per teacher, and
' GenerateReport hands each position's rows to CargoUnico, which adds pages. The task's completion
' callback publishes the accumulated pages into _pdf.
Imports InovarMais.Core.Extensions.Collections

Public Class EB132
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed to Publish when the background task completes; stays True for plain button clicks and
    ''' is changed only through the interface overload of Print.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Set only in the task's completion callback, so PDF stays Nothing until generation has
    ''' finished.
    ''' </summary>
    Private _pdf() As Byte
    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

#Region " SetOptions "
    Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB132")
        Me.ButtonToolTip = "Relação de sumários não elaborados por professor, por cargo (entre datas)"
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
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Every enumeration value is first set to False so callers can index any key, and then only
    ''' Professor is requested.
    ''' </summary>
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each t In [Enum].GetValues(GetType(ReportDataNeeded))
                dic.Item(CType(t, ReportDataNeeded)) = False
            Next
            dic(ReportDataNeeded.Professor) = True
            Return dic
        End Get
    End Property

#End Region

#Region " MyData "
    Private Class MyData
        Inherits DTOReport

        ''' <summary>
        ''' Mutable because StartPrintTask reuses one instance and overwrites this key for each
        ''' teacher in the list.
        ''' </summary>
        Property PK_Professor As Integer
        ReadOnly Property Professores As Dictionary(Of Integer, String)

        ReadOnly Property Opcoes As PrePrintDTO

        Public Sub New(pkProfessor As Integer,
                       professores As Dictionary(Of Integer, String),
                       opcoes As PrePrintDTO)
            Me.PK_Professor = pkProfessor
            Me.Professores = professores
            Me.Opcoes = opcoes
        End Sub

    End Class
#End Region

#Region " Print "
    Private Sub Print()
        Dim sh = SessionHelper.GetFromSession
        ' When a teacher list is present, the single session teacher is zeroed; the list loop in
        ' StartPrintTask supplies each key instead.
        If sh.Report.Professores.Count > 0 Then
            sh.Report.FK_Professor = 0
        End If
        PrePrint.Open(AddressOf StartPrinting, PrePrint.Opcao.DataInicio_DataTermo, PrePrint.Opcao.Cargo, PrePrint.Opcao.Tempo_Horas)
    End Sub

    Private Sub StartPrinting(opcoes As PrePrintDTO)
        Dim sh = SessionHelper.GetFromSession
        Dim param As New MyData(sh.Report.FK_Professor, sh.Report.Professores, opcoes)
        Dim task As New ASyncTask(300, "", Nothing)
        ' The completion lambda runs after StartPrintTask, so Publish sees every page that
        ' CargoUnico added.
        task.Run(AddressOf StartPrintTask, param, Sub() _pdf = Publish(_send))
    End Sub
#End Region

#Region " StartPrintTask "
    ''' <summary>
    ''' An empty list means a single run with the session's FK_Professor as captured in
    ''' StartPrinting.
    ''' </summary>
    Private Sub StartPrintTask(param As MyData)
        If param.Professores.Count = 0 Then
            GenerateReport(param)
        Else
            For Each x In param.Professores
                param.PK_Professor = x.Key
                GenerateReport(param)
            Next
        End If
    End Sub

    Private Sub GenerateReport(param As MyData)
        ' The service call runs once, when the query is built; the ordering by position, then
        ' date, then time is applied again each time dados is enumerated.
        Dim dados = From x As InovarServices.FaltaSumarios.DTOSumarioAtividNletivasNelaborados In
                                   (New InovarServices.FaltaSumarios).SumariosNaoElaboradosAtividadesNaoLetivas(param.Opcoes.DataInicio, param.Opcoes.DataTermo, param.PK_Professor, param.Opcoes.HoraInicioHoraTermo)
                    Order By x.Cargo,
                        Utils.CData(x.DataSumario), x.Tempo

        ' A PK_Cargo of 0 means no position was chosen, so each distinct position in the data gets
        ' its own call to CargoUnico. Otherwise only rows of the chosen position are printed, and
        ' nothing is printed when there are none.
        If param.Opcoes.PK_Cargo = 0 Then
            'Sem Cargo defenido

            For Each pkCargo In dados.Distinct(Function(x) x.pkCargo).ToList

                Dim dadosCargo = (From x As InovarServices.FaltaSumarios.DTOSumarioAtividNletivasNelaborados In dados
                                  Where x.pkCargo = pkCargo).ToList

                If dadosCargo.Count = 0 Then
                    Continue For
                End If

                CargoUnico(dadosCargo, param)

            Next

        Else
            Dim dadosCargo = (From x As InovarServices.FaltaSumarios.DTOSumarioAtividNletivasNelaborados In dados
                            Where x.pkCargo = param.Opcoes.PK_Cargo).ToList

            If dadosCargo.Count = 0 Then
                Exit Sub
            End If

            CargoUnico(dadosCargo, param)

        End If
    End Sub

    ''' <summary>
    ''' The caller guarantees that dados is non-empty and holds one position, so the header takes
    ''' the position from the first row. For example, dates 01-09 and 30-09 give "01-09 - 30-09" for
    ''' DataXaY.
    ''' </summary>
    Private Sub CargoUnico(dados As List(Of InovarServices.FaltaSumarios.DTOSumarioAtividNletivasNelaborados), param As MyData)

        Dim formulas As New List(Of Relatorios.Alunos.EB132.Formula)

        Dim dto As New Relatorios.Alunos.EB132.Construtor With {
                .Cargo = dados(0).Cargo,
                .DataXaY = param.Opcoes.DataInicio & " - " & param.Opcoes.DataTermo,
                .IDRelatorio = Me.NomeReduzidoRelatorio
            }

        Dim rpt As New Relatorios.Alunos.EB132(dto)

        For Each datasSumarios In dados

            ' A non-Nothing result replaces the day text and wraps the time in a red HTML span. A
            ' Nothing result keeps the row's own date and time.
            Dim linhaPontilhada = datasSumarios.ValidaParaEB132

            formulas.Add(New Relatorios.Alunos.EB132.Formula With {
                                     .Dia = If(Not IsNothing(linhaPontilhada), linhaPontilhada, datasSumarios.DataSumario),
                                     .Tempo = If(Not IsNothing(linhaPontilhada), "<span style=""color:red"">" & datasSumarios.Tempo & "</span>", datasSumarios.Tempo),
                                     .Professor = datasSumarios.Professor
        })
        Next

        rpt.SetToReport(formulas)
        ' Each call adds pages to the button's shared page list in the chosen format. Nothing is
        ' published here.
        AddPage(rpt, param.Opcoes.Formato, False)

    End Sub

#End Region

End Class
