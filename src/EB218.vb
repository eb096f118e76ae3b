' Builds a monthly Excel sheet of the daily hours attended by each student in the chosen classes.
' Print opens PrePrint to ask for a month and classes, and Imprime is its callback. Imprime works
' out the calendar year and lists the weekdays of that month as up to 23 day columns. For each
' class it loads one row per student from the basic or the professional service and maps those
' rows to EB085 Formula objects. It writes name, number, year, class, daily values, total and days
' to receive into one PrettyXLSX sheet, which is published on the bus.
Imports i9.ExcelManager
Imports i9.ExcelManager.PrettyXLSX
Imports InovarMais.Core.Extensions.Data
Imports Relatorios.Alunos.EB085
Public Class EB218
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region "Properties"
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Professional-course print service, used by Imprime to load the daily hours table for
    ''' professional classes.
    ''' </summary>
    Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
#End Region

#Region "Constructor"
    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB218")
        Me.ButtonToolTip = "Relação geral de horas diárias frequentadas pelos alunos (exportação para Excel)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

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

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get

    End Property
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each value As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(value) = False
            Next

            Return ret
        End Get
    End Property

#Region "Print Action"

    Private Sub Print()
        Dim _Session = SessionHelper.GetFromSession
        ' PrePrint must supply both the month and the list of classes, since Imprime reads
        ' conf.MesNumero, conf.MesDesignacao and conf.TurmasEscolhidas.
        Dim Opcoes = {Tuple.Create(PrePrint.Opcao.Mes, New Object() {}), Tuple.Create(PrePrint.Opcao.EscolheTurmas, New Object() {})}.ToList()
        PrePrint.Open(AddressOf Imprime, Opcoes.ToArray())
    End Sub

    Private Sub Imprime(conf As PrePrintDTO)
        ' The wait cursor is restored to default only at the end of the method, after the sheet is
        ' published.
        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        Dim _Session = SessionHelper.GetFromSession
        Dim _App = ApplicationHelper.GetFromApplication()
        'o ano letivo é o ano para o qual se gerou as escalas
        Dim AnoLetivo = _Session.AnoLectivo.Inteiro
        Dim MesSel = conf.MesNumero

        Dim fileReturn As New List(Of Cell())

        Dim tamanhoLetraCabecalhos As Short = 64
        Dim AlinhamentoCabecalhoCentro = HorizontalAlignment.Center
        Dim textoAlinhamentoEsquerda = HorizontalAlignment.Left
        Dim NumeroAlinhamentoDireita = HorizontalAlignment.Right
        Dim TamanhoLinhas = 10
        Dim formatoNumeros As String = "0.00"

        'titulo
        Dim header As New List(Of Cell)
        header.Add(New Cell("Relação geral de horas diárias frequentadas pelos alunos", 6, tamanhoLetraCabecalhos, textoAlinhamentoEsquerda))
        fileReturn.Add(header.ToArray)

        ' The school year starts in September, so months before September fall in the following
        ' calendar year: with school year 2020, month 3 gives 2021 and month 10 stays 2020.
        If MesSel < 9 Then AnoLetivo = AnoLetivo + 1
        'os meses dos calendarios deverao estar sempre por ordem
        Dim tituloMeses As New List(Of Cell)
        tituloMeses.Add(New Cell(conf.MesDesignacao & " " & AnoLetivo, 6, tamanhoLetraCabecalhos, textoAlinhamentoEsquerda))
        fileReturn.Add(tituloMeses.ToArray)

        'Adiciona uma linha em branco
        Dim linhaEmBranco As New List(Of Cell)
        linhaEmBranco.Add(New Cell("", 6, tamanhoLetraCabecalhos, textoAlinhamentoEsquerda))
        fileReturn.Add(linhaEmBranco.ToArray)

        'cabecalhos
        Dim datasTitulo As New List(Of Cell)
        datasTitulo.Add(New Cell("ALUNO", 4, tamanhoLetraCabecalhos, AlinhamentoCabecalhoCentro))
        datasTitulo.Add(New Cell("N.º PROCESSO", 1, tamanhoLetraCabecalhos, AlinhamentoCabecalhoCentro))
        datasTitulo.Add(New Cell("ANO", 1, tamanhoLetraCabecalhos, AlinhamentoCabecalhoCentro))
        datasTitulo.Add(New Cell("TURMA", 1, tamanhoLetraCabecalhos, AlinhamentoCabecalhoCentro))

        Dim diasTodosListagem As New List(Of DateTime)
        Dim FCTSnew As New InovarProfissionalDAL.DAL.FCTService

        ' Only Monday to Friday are kept, in date order; a 31-day month starting on a Monday
        ' yields 23 days, the most any month can have.
        For num_dia As Integer = 1 To DateTime.DaysInMonth(AnoLetivo, MesSel)
            Dim dia As New DateTime(AnoLetivo, MesSel, num_dia)
            If Not (dia.DayOfWeek).IsIn(DayOfWeek.Saturday, DayOfWeek.Sunday) Then
                diasTodosListagem.Add(dia)
            End If
        Next

        Dim UtilServices = New InovarServices.GLOBAL_.UtilService
        Dim UtilService_ = New InovarServices.EnsinoBasico.UtilService
        Dim TurmasService_ = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout


        ' These settings choose the row order of professional classes below: alphabetical wins
        ' over process number, which wins over class order number.
        Dim numPauta As Boolean = _App.Config.NumPautaTurmaProcesso 'N Turmas deve imprimir o Num de Processo em vez do num de ordem
        Dim ordenarAlfabeticamente As Boolean = _App.Config.OrdenarPautaAlfabeticamente
        Dim anoCurricular123 = _App.Config_profissional.AnoCurricular123
        Dim ListagemNomeAlunoOUNumProcesso As Boolean = False

        'Adicionar células com os dias da semana
        Dim DiasSemanaMapa As New Dictionary(Of String, Object)
        ' Builds fixed slots Dia1 to Dia23 holding the day-of-month number of the n-th weekday, or
        ' an empty string when the month has fewer weekdays; with 21 weekdays, Dia22 and Dia23
        ' stay empty.
        For i As Integer = 1 To 23
            Dim DiaText As String = ""
            If (diasTodosListagem.Count >= i) Then
                Dim Dia = diasTodosListagem(i - 1)
                DiaText = Dia.Day
            End If
            DiasSemanaMapa("Dia" & i) = DiaText
        Next
        For Each a In DiasSemanaMapa
            ' Empty slots get no header column, and the data rows skip the same slots, so the day
            ' columns line up with the header.
            If Not String.IsNullOrWhiteSpace(a.Value) Then
                datasTitulo.Add(New Cell(a.Value, 1, tamanhoLetraCabecalhos, AlinhamentoCabecalhoCentro))
            End If
        Next
        datasTitulo.Add(New Cell("TOTAL", 1, tamanhoLetraCabecalhos, AlinhamentoCabecalhoCentro))
        datasTitulo.Add(New Cell("Nº Dias a Receber", 2, tamanhoLetraCabecalhos, AlinhamentoCabecalhoCentro))

        fileReturn.Add(datasTitulo.ToArray)

        'Adicionar as linhas com os alunos

        For Each Turma In conf.TurmasEscolhidas

            Dim EstaTurmaEPossivelComprovanteFormacaoPOPH As Boolean = TurmasService_.CheckTurmaFinanciadaPOPH(Turma.PK_Turma)


            Dim anoLectivaAmostrar As String = ""
            Dim designaçãoTurma As String = ""

            Dim datasFormulas As New List(Of Relatorios.Alunos.EB085.Formula)

            ' Basic classes get their rows from the 085/088 map service, fed with the weekday list
            ' built above.
            If (Turma.AppItem_ = InovarMais.Core.[Shared].AppItem.Basico) Then
                Dim dataTable085 = (New InovarServices.EnsinoBasico.ImpressoesService).ImprimirMapa085e088(Turma.PK_Turma, diasTodosListagem, numPauta, ordenarAlfabeticamente, True, True, False, False)

                anoLectivaAmostrar = Turma.NomeAnoEscolarFinal
                designaçãoTurma = Turma.NomeTurma

                'horaMinimo - mapa_085
                Dim qtdDiasEntradaParaFormula = UtilService_.DaNumeroHorasMinimoDia()
                datasFormulas = dataTable085.ToTypedList(Of Formula)

            ElseIf (Turma.AppItem_ = InovarMais.Core.[Shared].AppItem.Profissional) Then

                ' The count passed to the professional service depends on the professional school
                ' year: 3 from 2011 on, 2 before.
                Dim qtdDiasEntradaParaFormula As Double = If(_Session.AnoLectivoProfissional.AnoLectivoInteiro >= 2011, 3, 2)

                Dim valorFormulaMinutosAula As Double = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo()
                Dim DiasSemanaMapaColuna As New List(Of String)


                ' The range runs from the first to the last day of the chosen month in the
                ' calendar year worked out above.
                Dim DataOriginal = New DateTime(AnoLetivo, MesSel, 1)
                Dim dataInicio = DataOriginal.Date
                DataOriginal = (New DateTime(AnoLetivo, MesSel, DateTime.DaysInMonth(AnoLetivo, MesSel)))
                Dim dataTermo = DataOriginal.Date

                Dim fcts = FCTSnew.GetDiasFCT(Turma.PK_Turma, dataInicio, dataTermo)

                ' Walks the month day by day from its first day and stops at dataTermo, so the 31
                ' iterations never go past the month's end.
                For i As Integer = 1 To 31
                    Dim col_date As DateTime
                    If i = 1 Then
                        col_date = dataInicio
                    Else
                        DataOriginal = (DateAdd(DateInterval.Day, i - 1, dataInicio))
                        col_date = DataOriginal.Date
                    End If

                    ' FCT days are always listed, even at weekends; Saturdays need the listing
                    ' flag to be true, and other weekdays are always added. Contains checks stop a
                    ' date string from being listed twice.
                    If fcts.Contains(col_date) Then
                        If Not DiasSemanaMapaColuna.Contains(col_date.ToShortDateString) Then _
                            DiasSemanaMapaColuna.Add(col_date.ToShortDateString)

                    ElseIf col_date.DayOfWeek = DayOfWeek.Saturday AndAlso ListagemNomeAlunoOUNumProcesso <> False Then
                        If Not DiasSemanaMapaColuna.Contains(col_date.ToShortDateString) Then _
                            DiasSemanaMapaColuna.Add(col_date.ToShortDateString)

                    ElseIf col_date.DayOfWeek <> DayOfWeek.Saturday AndAlso col_date.DayOfWeek <> DayOfWeek.Sunday Then
                        If Not DiasSemanaMapaColuna.Contains(col_date.ToShortDateString) Then _
                            DiasSemanaMapaColuna.Add(col_date.ToShortDateString)
                    End If

                    If col_date = dataTermo.Date Then _
                        Exit For
                Next

                'Preencher a restantes colunas vazias até ao total de 23 dias
                For num_dia As Integer = DiasSemanaMapaColuna.Count To 22
                    DiasSemanaMapaColuna.Add("0")
                Next

                Dim dataTableHorasAlunosDiario = ServicoImpressoes.ImprimirHorasAlunosDiario(Turma.PK_Turma, 0, 0, DiasSemanaMapaColuna, qtdDiasEntradaParaFormula, valorFormulaMinutosAula, False, 0, True, False, _App.Config_profissional.SumariosPorHoraInicioFim, True, New List(Of Integer))

                anoLectivaAmostrar = Turma.NomeAnoEscolarFinal
                designaçãoTurma = Turma.NomeTurma

                Dim dtFinal As New DataTable
                ' Row order follows the same precedence as the settings: alphabetical first, then
                ' process number, then class order number.
                If ordenarAlfabeticamente Then
                    dtFinal = dataTableHorasAlunosDiario.Sort("NomeAluno", True).ToTable
                ElseIf numPauta Then
                    dtFinal = dataTableHorasAlunosDiario.Sort("NumeroProcesso", True).ToTable
                Else
                    dtFinal = dataTableHorasAlunosDiario.Sort("NumeroOrdem", True).ToTable
                End If

                ' Both branches end in Formula objects, so the row-writing loop below is shared; a
                ' class of any other application type leaves the list empty and adds no rows.
                datasFormulas = dtFinal.ToTypedList(Of Formula)

            End If

            For Each diasFormula In datasFormulas
                ' Professional rows show the numeric NumeroProcesso as text, while basic rows use
                ' the Processo field.
                Dim numero = (If(Turma.AppItem_ = InovarMais.Core.[Shared].AppItem.Profissional, diasFormula.NumeroProcesso.ToString, diasFormula.Processo))

                Dim dataLine As New List(Of Cell)
                dataLine.Add(New Cell(diasFormula.NomeAluno, 4, tamanhoLetraCabecalhos, textoAlinhamentoEsquerda))
                dataLine.Add(New Cell(numero, 1, tamanhoLetraCabecalhos, textoAlinhamentoEsquerda))
                dataLine.Add(New Cell(anoLectivaAmostrar, 1, tamanhoLetraCabecalhos, AlinhamentoCabecalhoCentro))
                dataLine.Add(New Cell(designaçãoTurma, 1, tamanhoLetraCabecalhos, AlinhamentoCabecalhoCentro))

                ' Only the slots that got a header column are written, so the day values line up
                ' with the headers.
                For i As Integer = 1 To 23
                    If Not String.IsNullOrWhiteSpace(DiasSemanaMapa("Dia" & i)) Then
                        dataLine.Add(New Cell(GetCellValue(i, diasFormula), 1, tamanhoLetraCabecalhos, AlinhamentoCabecalhoCentro, formatoNumeros))
                    End If
                Next

                ' Total is formatted with two decimals, as are the daily values from GetCellValue.
                dataLine.Add(New Cell(diasFormula.Total.ToString("0.00"), 1, tamanhoLetraCabecalhos, NumeroAlinhamentoDireita, formatoNumeros))
                dataLine.Add(New Cell(diasFormula.DisAReceber, 2, tamanhoLetraCabecalhos, AlinhamentoCabecalhoCentro))

                fileReturn.Add(dataLine.ToArray)
            Next
        Next

        ' The sheet title and the published file name are the month designation and calendar year
        ' joined by an underscore.
        Dim tituloFolha = conf.MesDesignacao & "_" & AnoLetivo

        ' The workbook is turned into bytes and published inside the Using block, before pXLSX is
        ' disposed.
        Using pXLSX = New PrettyXLSX
            pXLSX.AddShet(fileReturn, tituloFolha, TamanhoLinhas, 0)
            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, pXLSX.AsByteArray, tituloFolha, ".xlsx", InovarMais.Core.[Shared].DownloadContentType.Pdf))
        End Using

        Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Maps slot number 1 to 23 onto the matching Formula day field and returns it with two
    ''' decimals. Any other number leaves valor at 0, giving "0.00".
    ''' </summary>
    Private Function GetCellValue(dia As Integer, i As Relatorios.Alunos.EB085.Formula) As String
        Dim valor As Double
        Select Case dia
            Case 1
                valor = i.PrimeiroDia
            Case 2
                valor = i.SegundoDia
            Case 3
                valor = i.TerceiroDia
            Case 4
                valor = i.QuartoDia
            Case 5
                valor = i.QuintoDia
            Case 6
                valor = i.SextoDia
            Case 7
                valor = i.SetimoDia
            Case 8
                valor = i.OitavoDia
            Case 9
                valor = i.NonoDia
            Case 10
                valor = i.DecimoDia
            Case 11
                valor = i.DecimoPrimeiroDia
            Case 12
                valor = i.DecimoSegundoDia
            Case 13
                valor = i.DecimoTerceiroDia
            Case 14
                valor = i.DecimoQuartoDia
            Case 15
                valor = i.DecimoQuintoDia
            Case 16
                valor = i.DecimoSextoDia
            Case 17
                valor = i.DecimoSetimoDia
            Case 18
                valor = i.DecimoOitavoDia
            Case 19
                valor = i.DecimoNonoDia
            Case 20
                valor = i.VigesimoDia
            Case 21
                valor = i.VigesimoPrimeiroDia
            Case 22
                valor = i.VigesimoSegundoDia
            Case 23
                valor = i.VigesimoTerceiroDia
        End Select

        Return valor.ToString("0.00")
    End Function
    ''' <summary>
    ''' Pads a number's text to two decimals: 5 becomes "5,00", and a single fractional digit gets a
    ''' trailing 0, so "2.5" becomes "2.50". Text with two or more fractional digits is returned as
    ''' it is.
    ''' </summary>
    Private Function GetFormatted(valor As Double) As String
        Dim res As String

        Dim valor2 = valor.ToString
        ' The check accepts either "." or "," because Double.ToString follows the current
        ' culture's decimal separator.
        If Not (valor2.Contains(".") OrElse valor2.Contains(",")) Then
            res = String.Format("{0},00", valor2)
        Else

            Dim sparator1() As String = valor2.Split({"."c})
            Dim sparator2() As String = valor2.Split({","c})

            If (sparator1.Length < 2 AndAlso sparator2.Length < 2) Then
                res = String.Format("{0},00", valor2)
            ElseIf (sparator1.Length > 1 AndAlso sparator1(1).Length < 2) Then
                res = String.Format("{0}0", valor2)
            ElseIf (sparator2.Length > 1 AndAlso sparator2(1).Length < 2) Then
                res = String.Format("{0}0", valor2)
            Else
                res = valor2
            End If
        End If
        Return res
    End Function
#End Region

End Class
