' Two report buttons for class grade-analysis maps. EB047 hands FillWH to an ASyncTask, and
' PreencheMapa047 is that task's next step. FillWH reads the school's data warehouse for the
' session's school year and stores a DataTable of grade percentages per class and period in
' _dados. PreencheMapa047 turns each row into a report formula object and publishes the PDF. EB049
' checks BadDataOn, then builds an EB002 report with the school's contact details and publishes
' it. Both store the published bytes in _pdf, which the PDF property exposes, and both pass the
' send flag given to Print(send) to the publisher.
Imports InovarServices
Imports InovarDestaques
Imports i9.Services.AtividadesExtra
Imports TaskBarEx
Imports DW
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions.Data

Public Class EB047
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed to PublishWithFileName. It stays True unless Print(send) overwrites it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Written by FillWH on the task and read by PreencheMapa047, so the two methods must run in
    ''' that order.
    ''' </summary>
    Private _dados As DataTable

    Public Sub New()
        ' NomeReduzidoRelatorio runs this same helper again, on this already converted text.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB047")
        Me.ButtonToolTip = "Mapa de Análise de Classificações - Por Turma"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Re-applies the certification helper to ButtonText, which the constructor already
            ' built with the same helper.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the flag before starting the print, so the publish step in PreencheMapa047 picks it
    ''' up.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Builds a new dictionary on each read and sets every ReportDataNeeded value to False.
    ''' </summary>
    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each i In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(i) = False
            Next

            Return dict
        End Get
    End Property

    Private Sub Print()

        ' FillWH runs with an ApplicationSession built from this control's session id, and
        ' PreencheMapa047 is the step the task runs next.
        Dim task As ASyncTask = New ASyncTask(300)
        task.Run(AddressOf FillWH, New ApplicationSession(Me.SessionId), AddressOf PreencheMapa047)

    End Sub

    Private Sub FillWH(ByVal d As ApplicationSession)

        Dim labledPeriods = SemestresHelper.GetLabledPeriods()

        _dados = GetDataTable(d.Session.AnoLectivo.Inteiro, d.App.Escola.Acores, d.App.Escola.NIF, labledPeriods)
    End Sub

    Public Shared Function GetCorrespondenciaNotasPriCiclo() As List(Of ClassesNotas)
        Dim lista = New List(Of ClassesNotas)

        Dim valor = 1
        ' The five labels get values 1 to 5 in order. Each value also feeds the third argument
        ' (valor > 1) and the success type taken from TipoSucessoFromNotaBasico.
        For Each i In {"I", "####", "S", "B", "MB"}
            Dim nota = i
            lista.Add(New ClassesNotas(nota, valor, valor > 1, {nota}.ToList, ClassesNotas.TipoSucessoFromNotaBasico(valor)))
            valor += 1
        Next

        Return lista
    End Function

    Private Function GetDataTable(anoLetivo As Integer, isAzores As Boolean, nifEscola As String, labledPeriods As Dictionary(Of DW.PeriodsEnum, String)) As DataTable

        Dim dataTable As New DataTable

        ' Each row is later added as a plain array, so values must follow this column order:
        ' period, five percentages, three totals, class label, five headers, three range headers,
        ' flag (19 in all).
        dataTable.Columns.Add("Periodo", GetType(String))
        dataTable.Columns.Add("PercentagemNota1", GetType(Double))
        dataTable.Columns.Add("PercentagemNota2", GetType(Double))
        dataTable.Columns.Add("PercentagemNota3", GetType(Double))
        dataTable.Columns.Add("PercentagemNota4", GetType(Double))
        dataTable.Columns.Add("PercentagemNota5", GetType(Double))

        dataTable.Columns.Add("NotasNegativas", GetType(Double))
        dataTable.Columns.Add("NotasPositivas", GetType(Double))
        dataTable.Columns.Add("NotasSucesso", GetType(Double))

        dataTable.Columns.Add("AnoTurma", GetType(String))
        dataTable.Columns.Add("Nota1", GetType(String))
        dataTable.Columns.Add("Nota2", GetType(String))
        dataTable.Columns.Add("Nota3", GetType(String))
        dataTable.Columns.Add("Nota4", GetType(String))
        dataTable.Columns.Add("Nota5", GetType(String))

        dataTable.Columns.Add("MenorOuIgual2", GetType(String))

        dataTable.Columns.Add("MenorOuIgual3", GetType(String))
        dataTable.Columns.Add("MaiorOuIgual3", GetType(String))

        dataTable.Columns.Add("PrimeiroCiclo", GetType(Boolean))

        dataTable.AcceptChanges()

        Dim wh = DataWareHouseMemoryCache.GetWH(anoLetivo, isAzores, nifEscola)

        ' Only warehouse levels that fall in the range from Y1 to CEF_4 are reported.
        Dim gamaColunaSuperior = DW.LevelEnum.GetLevelsBetween(DW.LevelEnum.Y1, DW.LevelEnum.CEF_4).ToArray

        Dim levels = wh.GetLevels().Intersect(gamaColunaSuperior).ToList()

        Dim lNotasSecundario = DataWareHouseLoader.GetCorrespondenciaNotas(False)
        Dim lNotaSecCurso = DataWareHouseLoader.GetCorrespondenciaNotas(True)
        Dim lNotaPrimCiclo = GetCorrespondenciaNotasPriCiclo()

        Dim lNotas As New List(Of ClassesNotas)


        Dim labledPeriodos = labledPeriods


        Dim secundarios = {DW.LevelEnum.Y1, DW.LevelEnum.Y2, DW.LevelEnum.Y3, DW.LevelEnum.Y4}

        Dim labelNegativos = "≤"
        Dim labelPositivos = "≥"

        ' Goes through levels from highest ID to lowest and skips pre-school levels, so the table
        ' follows that order.
        For Each level In levels.OrderByDescending(Function(x) x.ID)

            If DW.LevelEnum.AnosPre.Contains(level) Then Continue For

            Dim secundario = DW.LevelEnum.AnosSecundario.Contains(level)

            Dim secundarioDevolveNomeReduzidoost = secundarios.Contains(level)

            ' Levels in AnosSecundario use the secondary scale. Other Y1 to Y4 levels use the
            ' primary-cycle scale from GetCorrespondenciaNotasPriCiclo. All remaining levels use
            ' the scale for courses.
            If secundario Then
                lNotas = lNotasSecundario
            ElseIf secundarioDevolveNomeReduzidoost Then
                lNotas = lNotaPrimCiclo
            Else
                lNotas = lNotaSecCurso
            End If


            ' A student counts only with a grade found in one of the scale's ranges. Groups 0 and
            ' 1 make up the negatives and groups 2 to 4 the positives, so the scale must have at
            ' least five groups.
            Dim notasAceites = lNotas.SelectMany(Function(x) x.Gama).ToArray()
            Dim notasNegativas = lNotas(0).Gama.Concat(lNotas(1).Gama).ToArray()

            Dim notaPositivas = lNotas(2).Gama.Concat(lNotas(3).Gama).Concat(lNotas(4).Gama).ToArray()

            Dim notaSucesso = ClassesNotas.GetMeritoFlattened(lNotas).ToArray()

            For Each classe In wh.GetClasses(level)

                Dim turma = classe

                Dim alunos = wh.GetAlunosDaTurma(turma)

                ' Periods are handled in the order P1, P2, SM, P3. A period missing from
                ' labledPeriodos adds no row for that class.
                For Each periodo In {PeriodsEnum.P1, PeriodsEnum.P2, PeriodsEnum.SM, PeriodsEnum.P3}
                    If labledPeriodos.ContainsKey(periodo) Then

                        Dim ListaPeriodo As New List(Of String)

                        Dim label = level.NomeReduzido + " - " + classe.Nome + CType(periodo, String)
                        ListaPeriodo.Add(labledPeriodos(periodo))



                        ' Keeps students enrolled up to the end of the period who have an accepted
                        ' grade there, so every percentage is taken over this set. With 20 such
                        ' students and 5 of them in group 0, the first value is 25.00.
                        Dim lstAlunosFiltrados = alunos.InscritosAteFimPeriodo(periodo, wh).ComNotas(periodo, notasAceites)

                        ' Loop index i gives column PercentagemNotaN and scale group i - 1.
                        For i As Integer = 1 To 5
                            Dim x = lstAlunosFiltrados.PercentagemNotas(periodo, lNotas(i - 1).Gama.ToArray())
                            ' Values go in as text with two decimals. When the row is added, the
                            ' DataTable converts them to its Double columns.
                            ListaPeriodo.Add(x.ToString("0.00"))
                        Next

                        ListaPeriodo.Add(lstAlunosFiltrados.PercentagemNotas(periodo, notasNegativas).ToString("0.00"))
                        ListaPeriodo.Add(lstAlunosFiltrados.PercentagemNotas(periodo, notaPositivas).ToString("0.00"))
                        ListaPeriodo.Add(lstAlunosFiltrados.PercentagemNotas(periodo, notaSucesso).ToString("0.00"))

                        ListaPeriodo.Add(level.NomeReduzido + " - " + classe.Nome)

                        If secundario Then

                            ' Secondary headers use the scale's own names and ranges. The three
                            ' range headers span groups 0 to 1, 2 to 4 and 3 to 4. If group 0
                            ' started at "0" and group 1 ended at "9", the first would read "[0 -
                            ' 9]".
                            ListaPeriodo.AddRange(New String() {"% [" + lNotas(0).Nome + "]", "% [" + lNotas(1).Nome + "]", "% [" + lNotas(2).Nome + "]", "% [" + lNotas(3).Nome + "]", "% [" + lNotas(4).Nome + "]",
                                                                "[" + lNotas(0).Gama.First + " - " + lNotas(1).Gama.Last + "]",
                                                                "[" + lNotas(2).Gama.First + " - " + lNotas(4).Gama.Last + "]",
                                                                "[" + lNotas(3).Gama.First + " - " + lNotas(4).Gama.Last + "]"
                        })
                        Else

                            If secundarioDevolveNomeReduzidoost Then

                                ' The primary-cycle headers leave the second slot blank, unlike
                                ' the other two header sets.
                                ListaPeriodo.AddRange(New String() {"% I", "", "% S", "% B", "% MB", "% = I", "% " + labelPositivos + " S", "% " + labelPositivos + " B"})
                            Else

                                ListaPeriodo.AddRange(New String() {"% 1", "% 2", "% 3", "% 4", "% 5", "% " + labelNegativos + " 2", "% " + labelPositivos + " 3", "% " + labelPositivos + " 4"})
                            End If

                        End If

                        ' The Boolean is added to the string list and ends up in the PrimeiroCiclo
                        ' column, which the report reads to tell primary-cycle rows apart.
                        ListaPeriodo.Add(secundarioDevolveNomeReduzidoost)

                        dataTable.Rows.Add(ListaPeriodo.ToArray)

                    End If
                Next

            Next
        Next

        Return dataTable
    End Function

    Private Sub PreencheMapa047()

        Me.Cursor = Cursors.WaitCursor

        Dim _impressoesService = New InovarServices.EnsinoBasico.ImpressoesService()

        Dim dataTable = _dados

        ' If FillWH did not assign _dados, the user gets a warning and nothing is published.
        If dataTable Is Nothing Then
            MyMsg.W("Não existem dados para imprimir.")
            Return
        End If



        Dim Constr = New Relatorios.Alunos.EB047.Construtor With {
             .AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto,
             .IDRelatorio = Me.NomeReduzidoRelatorio
         }

        Dim rpt = New Relatorios.Alunos.EB047.Relatorio(Constr)

        Dim source = New List(Of Relatorios.Alunos.EB047.Formula)

        For Each row As DataRow In dataTable.Rows

            Dim i = New Relatorios.Alunos.EB047.Formula

            i.Periodo = row.Try("Periodo")

            i.AnoTurma = row.Try("AnoTurma")
            i.Nota1 = row.Try("Nota1")
            i.Nota2 = row.Try("Nota2")
            i.Nota3 = row.Try("Nota3")
            i.Nota4 = row.Try("Nota4")
            i.Nota5 = row.Try("Nota5")

            i.MenorOuIgual2 = row.Try("MenorOuIgual2")
            i.MenorOuIgual3 = row.Try("MenorOuIgual3")
            i.MaiorOuIgual3 = row.Try("MaiorOuIgual3")

            ' The Double columns are read with 0.0 as the second argument and PrimeiroCiclo with
            ' False.
            i.PercentagemNota1 = row.Try("PercentagemNota1", 0.0)
            i.PercentagemNota2 = row.Try("PercentagemNota2", 0.0)
            i.PercentagemNota3 = row.Try("PercentagemNota3", 0.0)
            i.PercentagemNota4 = row.Try("PercentagemNota4", 0.0)
            i.PercentagemNota5 = row.Try("PercentagemNota5", 0.0)

            i.NotasNegativas = row.Try("NotasNegativas", 0.0)
            i.NotasPositivas = row.Try("NotasPositivas", 0.0)
            i.NotasSucesso = row.Try("NotasSucesso", 0.0)

            i.PrimeiroCiclo = row.Try("PrimeiroCiclo", False)

            source.Add(i)

        Next


        rpt.SetToReport(source)


        ' The published bytes are kept in _pdf for the PDF property. _send decides how publishing
        ' treats the send flag.
        _pdf = PublishWithFileName(rpt, _send, InovarMais.Core.[Shared].DownloadContentType.Pdf, ".pdf", NomeReduzidoRelatorio)

        ' The table is disposed only after all rows have been copied into source and the report
        ' has been published.
        dataTable.Dispose()

        Me.Cursor = Cursors.Default


    End Sub

End Class

Public Class EB049
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB049")
        Me.ButtonToolTip = "Imprime Mapa de Análise de Classificações"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each i In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(i) = False
            Next

            Return dict
        End Get
    End Property

    Private Sub Print()

        ' Stops the print when BadDataOn reports an error.
        If BadDataOn() Then Exit Sub

        PreencheMapa049()

    End Sub

    ''' <summary>
    ''' Returns True, after showing msgErro as a warning, only when msgErro is not empty. Otherwise
    ''' it returns False with no message.
    ''' </summary>
    Private Function BadDataOn() As Boolean

        Dim msgErro As String = ""

        If msgErro = "" Then

            Return False

        End If

        MyMsg.W(msgErro)

        Return True


    End Function

    Private Sub PreencheMapa049()

        Me.Cursor = Cursors.WaitCursor

        Dim _impressoesService = New InovarServices.EnsinoBasico.ImpressoesService()

        Dim dataSet As New DataSet

        ' The EB002 report header gets the school year, the report's short name, and the school's
        ' address joined to its postal code, plus phone, fax and email.
        Dim constr = New Relatorios.Alunos.EB002.Construtor With {
             .AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto,
             .IDRelatorio = NomeReduzidoRelatorio,
             .MoradaEscola = ApplicationHelper.GetFromApplication.Escola.Morada & " - " & ApplicationHelper.GetFromApplication.Escola.CodigoPostal,
             .TelfEscola = ApplicationHelper.GetFromApplication.Escola.Telefone,
             .FaxEscola = ApplicationHelper.GetFromApplication.Escola.Fax,
             .EmailEscola = ApplicationHelper.GetFromApplication.Escola.Email
        }

        Dim rpt = New Relatorios.Alunos.EB002.Relatorio(constr)

        rpt.AddSource(dataSet)

        rpt.SetToReport()


        ' This overload takes no report object, and the last argument is False. The result goes to
        ' _pdf the same way as in EB047.
        _pdf = PublishWithFileName(_send, InovarMais.Core.[Shared].DownloadContentType.Pdf, ".pdf", NomeReduzidoRelatorio, False)

        ' The data set given to the report is disposed only after publishing.
        dataSet.Dispose()

        Me.Cursor = Cursors.Default


    End Sub

End Class
