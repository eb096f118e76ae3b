''' <summary>
''' Builds a teaching timetable report for the teacher stored in the session report context. It
''' produces one page per week across a date range chosen in a dialog and delivers either one merged
''' PDF or a zip of Excel or Word files. Print opens JEscolherDadosP077c, whose PodeImprimir
''' callback VerificaMapa077c copies school, year, configuration and teacher values into fields and
''' starts an async task. In that task CriaMapa steps through the range a week at a time, calling
''' GeraMapa for each week and collecting the streams in _ListaPDF. MostraResultados then reports an
''' error or an empty result, or packages the streams and delivers them. Print(send) picks between
''' sending the file directly and publishing it on the bus.
''' </summary>
Public Class P077c
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Print(False) sets this to False for a single run. Only the delivery path at the end of
    ''' MostraResultados resets it, so a run that ends in an error or with no data leaves it as it
    ''' was set.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Final delivered bytes, exposed through PDF. CriaMapa and GeraMapa declare locals with the
    ''' same name that shadow this field, so only MostraResultados assigns it.
    ''' </summary>
    Dim _pdf As Byte()

    Dim _IDDaEscola As Integer = 0
    Dim _AnoLectivo As Integer = 0
    Dim _LogotiposRelatoriosDataTable As New DataTable
    Dim _EscolaNomeEscolaImpressao As String = ""
    Dim _AnoLectivoTexto As String = ""
    Dim _LicenciadoNosRelatorios As String = ""
    Dim _NomeEmpresaNosRelatorios As String = ""
    Dim _MostraLicencaNosRelatorios As Boolean = False

    ''' <summary>
    ''' Both dates are truncated to midnight in VerificaMapa077c, so the loop in CriaMapa compares
    ''' whole days.
    ''' </summary>
    Dim _DataInicio As Date = Nothing
    Dim _DataFim As Date = Nothing
    ''' <summary>
    ''' A non-blank value marks the run as failed, and MostraResultados shows it instead of
    ''' delivering.
    ''' </summary>
    Dim _ErroBarraProgresso As String = ""
    ''' <summary>
    ''' Holds one exported stream per week. It is cleared before each run, otherwise the weeks from
    ''' a previous run would be delivered again.
    ''' </summary>
    Dim _ListaPDF As New List(Of IO.Stream)
    ''' <summary>
    ''' Chooses both the export format of each week and how MostraResultados packages the results.
    ''' </summary>
    Dim _TipoR As InovarMais.Core.Shared.DownloadContentType = 0

    Dim _NomeDocente As String = ""
    Dim _IDDocente As Integer = 0
    Dim _ConfigAnoCurricular123 As Boolean = False
    Dim _SumariosPorHoraInicioFim As Boolean = False

    Dim sImpNew As New InovarProfissionalDAL.DAL.ImpressoesServiceNew
    Dim sUtil As New InovarProfissionalDAL.DAL.UtilService

    ''' <summary>
    ''' ButtonText is resolved by EscolaService from the menu name and the button text, and Print is
    ''' wired as the click action.
    ''' </summary>
    Sub New(ByVal nomeMenu As String, Optional ByVal bt_text As String = "P077c")
        MyBase.New()
        Me.NomeOriginalBotao = bt_text

        Dim sEscola As New InovarProfissionalDAL.DAL.EscolaService
        ButtonText = sEscola.DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, bt_text)
        ButtonToolTip = "Horário Letivo"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' The flag must be set before the dialog opens, because it is read only later, when
    ''' MostraResultados runs.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value maps to False, since the date range and format come from this
    ''' report's own dialog.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim needed = New Dictionary(Of ReportDataNeeded, Boolean)()
            For Each en As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                needed(en) = False
            Next
            Return needed
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {ENIVELENSINO.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Generation starts only when the form invokes the PodeImprimir delegate with the chosen dates
    ''' and format.
    ''' </summary>
    Private Sub Print()
        Dim frm As New JEscolherDadosP077c()
        frm.PopulateForm()
        frm.PodeImprimir = AddressOf VerificaMapa077c
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Copies everything the report needs into fields before the async task starts, so CriaMapa and
    ''' GeraMapa read only fields.
    ''' </summary>
    Private Sub VerificaMapa077c(ByVal DataDe As Date, ByVal DataAte As Date, ByVal Tipo As InovarMais.Core.Shared.DownloadContentType)

        Dim sessionHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim applicationHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()
        _IDDaEscola = applicationHelper.Escola.ID
        _LogotiposRelatoriosDataTable = applicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = FazTexto(applicationHelper.Escola_Profissional.NomeImpressao)
        _AnoLectivoTexto = sessionHelper.AnoLectivoProfissional.AnoLectivoTexto
        _AnoLectivo = sessionHelper.AnoLectivoProfissional.AnoLectivoInteiro
        _LicenciadoNosRelatorios = FazTexto(applicationHelper.Config_profissional.LicenciadoNosRelatorios)
        _NomeEmpresaNosRelatorios = applicationHelper.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = applicationHelper.Config_profissional.MostraLicencaNosRelatorios

        _DataInicio = DataDe.Date
        _DataFim = DataAte.Date
        _TipoR = Tipo

        _NomeDocente = FazTexto(sessionHelper.Report.Nome_Professor)
        _IDDocente = sessionHelper.Report.FK_Professor
        _ConfigAnoCurricular123 = applicationHelper.Config_profissional.AnoCurricular123
        _SumariosPorHoraInicioFim = applicationHelper.Config_profissional.SumariosPorHoraInicioFim

        _ListaPDF.Clear()
        ' CriaMapa runs as the task body, and MostraResultados is passed as the handler for when
        ' it finishes.
        Me.StartAsyncTask(AddressOf CriaMapa, AddressOf MostraResultados, 300, "", Nothing)
    End Sub

    Private Sub CriaMapa()
        ' Clears any earlier failure so it cannot block this run.
        _ErroBarraProgresso = ""

        Try
            Dim DataInicio As Date = _DataInicio
            ' Each pass handles the week that contains DataInicio. For example, 6 to 20 September
            ' visits 6, 13 and 20 (three weeks) and stops at 27. If the start is after the end,
            ' nothing is generated and the no-data message appears.
            Do Until DataInicio > _DataFim
                Dim _pdf As IO.Stream = GeraMapa(DataInicio)
                ' A Nothing result is skipped, so it does not count towards the empty check.
                If Not _pdf Is Nothing Then
                    _ListaPDF.Add(_pdf)
                End If

                DataInicio = DateAdd(DateInterval.Day, 7, DataInicio)
            Loop
        Catch ex As Exception
            ' Any exception stops the remaining weeks. The streams already collected are not
            ' delivered, because the error takes priority in MostraResultados.
            _ErroBarraProgresso = ex.ToString
        Finally
            ' Runs in Finally so the completion handler is reached even after a failure.
            Me.SetAsyncTaskAsFinished()
        End Try
    End Sub

    Private Function GeraMapa(ByVal umaDataDaSemana As Date) As IO.Stream
        Dim _pdf As IO.Stream = Nothing
        ' The header uses element 0 of this list as the first day and the second-to-last element
        ' as the last day.
        Dim listaDatasDaSemana As List(Of Date) = sUtil.DaDatasSemana(umaDataDaSemana, True)
        ' Rows for this teacher and week. The two Nothing arguments are passed through as they
        ' stand.
        Dim dt As DataTable = sImpNew.ImprimirMapa077c(_IDDaEscola, _AnoLectivo, _IDDocente, listaDatasDaSemana, Nothing, Nothing, _ConfigAnoCurricular123, _SumariosPorHoraInicioFim)

        Dim PrimeiroDiaDaSemana As Date = listaDatasDaSemana(0)
        Dim UltimoDiaDaSemana As Date = Nothing
        Dim Semana As String = ""
        UltimoDiaDaSemana = listaDatasDaSemana(listaDatasDaSemana.Count - 2)

        ' Within one month, only the first day's month and year are printed. Days below 10 are
        ' padded to two digits, so 6 becomes "06".
        If PrimeiroDiaDaSemana.Month = UltimoDiaDaSemana.Month Then
            'Semana de 06 a 10 de Setembro de 2021
            Semana = "Semana de " + If(PrimeiroDiaDaSemana.Day < 10, "0", "") + CStr(PrimeiroDiaDaSemana.Day)
            Semana += " a " + If(UltimoDiaDaSemana.Day < 10, "0", "") + CStr(UltimoDiaDaSemana.Day) + " de " + InovarProfissionalDAL.DAL.UtilService.DaNomeMes(listaDatasDaSemana(0).Month, False, True) + " de " + CStr(PrimeiroDiaDaSemana.Year)
        Else
            ' The months differ but the year is the same, so the year appears once, at the end.
            If PrimeiroDiaDaSemana.Year = UltimoDiaDaSemana.Year Then
                'Semana de 30 de Agosto a 03 de Setembro de 2021
                Semana = "Semana de " + If(PrimeiroDiaDaSemana.Day < 10, "0", "") + CStr(PrimeiroDiaDaSemana.Day) + " de " + InovarProfissionalDAL.DAL.UtilService.DaNomeMes(PrimeiroDiaDaSemana.Month, False, True)
                Semana += " a " + If(UltimoDiaDaSemana.Day < 10, "0", "") + CStr(UltimoDiaDaSemana.Day) + " de " + InovarProfissionalDAL.DAL.UtilService.DaNomeMes(UltimoDiaDaSemana.Month, False, True) + " de " + CStr(PrimeiroDiaDaSemana.Year)
            Else
                'Semana de 29 de Dezembro de 2021 a 03 de Janeiro de 2022
                Semana = "Semana de " + If(PrimeiroDiaDaSemana.Day < 10, "0", "") + CStr(PrimeiroDiaDaSemana.Day) + " de " + InovarProfissionalDAL.DAL.UtilService.DaNomeMes(PrimeiroDiaDaSemana.Month, False, True) + " de " + CStr(PrimeiroDiaDaSemana.Year)
                ' The week crosses a year boundary, so each date carries its own year.
                Semana += " a " + If(UltimoDiaDaSemana.Day < 10, "0", "") + CStr(UltimoDiaDaSemana.Day) + " de " + InovarProfissionalDAL.DAL.UtilService.DaNomeMes(UltimoDiaDaSemana.Month, False, True) + " de " + CStr(UltimoDiaDaSemana.Year)

            End If
        End If

        ' Using disposes the report after export. The exported stream is returned and outlives it.
        Using doc As New P077c_Horario_Docente

            ' The main table gets the week's rows, and both subreports get the same logo table.
            doc.Database.Tables(0).SetDataSource(dt)
            doc.Subreports.Item(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            doc.Subreports.Item(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

            'Nome da Escola nos Relatórios
            doc.Subreports.Item(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" + _EscolaNomeEscolaImpressao + "'"

            'Ano Lectivo nos Relatórios
            doc.DataDefinition.FormulaFields("AnoLectivo").Text = "'" + _AnoLectivoTexto + "'"
            ' The values are wrapped in single quotes so Crystal treats each formula as a string
            ' literal. The week text is appended to the teacher's name.
            doc.DataDefinition.FormulaFields("Docente").Text = "'" + _NomeDocente + " (" + Semana + ") '"
            ' Fixed column labels, Monday through Friday.
            doc.DataDefinition.FormulaFields("Segunda").Text = "'2ª FEIRA'"
            doc.DataDefinition.FormulaFields("Terca").Text = "'3ª FEIRA'"
            doc.DataDefinition.FormulaFields("Quarta").Text = "'4ª FEIRA'"
            doc.DataDefinition.FormulaFields("Quinta").Text = "'5ª FEIRA'"
            doc.DataDefinition.FormulaFields("Sexta").Text = "'6ª FEIRA'"

            'Nome do Modelo
            doc.Subreports.Item(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P077'"

            'Nome da letra onde é licenciado**
            doc.Subreports.Item(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" + _LicenciadoNosRelatorios + "'"

            'Nome da empresa**
            doc.Subreports.Item(1).DataDefinition.FormulaFields("Empresa").Text = "'" + _NomeEmpresaNosRelatorios + "'"

            'Mostra ou não o que está escrito onde é licenciado**
            doc.Subreports.Item(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios & ""

            ' ExcelBinary and WordForWindows export in their own formats. Any other type falls
            ' back to PDF.
            Select Case _TipoR
                Case InovarMais.Core.Shared.DownloadContentType.ExcelBinary
                    _pdf = doc.ExportToStream(CrystalDecisions.Shared.ExportFormatType.Excel)
                Case InovarMais.Core.Shared.DownloadContentType.WordForWindows
                    _pdf = doc.ExportToStream(CrystalDecisions.Shared.ExportFormatType.WordForWindows)
                Case Else
                    _pdf = doc.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
            End Select
        End Using

        Return _pdf
    End Function

    Private Sub MostraResultados()
        ' On error, the message is shown and nothing is sent or published.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If

        ' No collected weeks leads to a warning instead of an empty file.
        If _ListaPDF.Count = 0 Then
            Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        End If

        Select Case _TipoR
            Case InovarMais.Core.Shared.DownloadContentType.ExcelBinary
                ' Excel and Word weeks cannot be merged here, so each stream becomes a separate
                ' entry in a zip, using the given extension.
                _pdf = Zip.CompressStreamsToByteArray(_ListaPDF, ".xls")
                ' When _send is True the zip goes straight to the user with SendFile. Otherwise an
                ' ImprimeRelatorio message carrying the session id is published on the bus.
                If _send Then Me.SendFile(_pdf, "Horario_Docente.zip", InovarMais.Core.Shared.DownloadContentType.ExcelBinary) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Horario_Docente", ".zip", InovarMais.Core.Shared.DownloadContentType.ExcelBinary))
            Case InovarMais.Core.Shared.DownloadContentType.WordForWindows
                _pdf = Zip.CompressStreamsToByteArray(_ListaPDF, ".doc")
                If _send Then Me.SendFile(_pdf, "Horario_Docente.zip", InovarMais.Core.Shared.DownloadContentType.WordForWindows) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Horario_Docente", ".zip", InovarMais.Core.Shared.DownloadContentType.WordForWindows))
            Case Else
                ' PDF weeks are merged into a single document in list order, which is
                ' chronological.
                _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
                If _send Then Me.SendFile(_pdf, "Horario_Docente.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Horario_Docente", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
        End Select
        ' Restores the default so the next click sends directly, unless Print(False) is called
        ' again.
        _send = True

    End Sub

End Class
