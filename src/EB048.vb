' Builds a grade-distribution map per school year and per labelled period, then publishes it as a
' PDF report. Print starts FillWH on an ASyncTask with a new ApplicationSession. FillWH reads the
' warehouse and stores the resulting DataTable in _dados. PreencheMapa048 is passed as the task's
' follow-up action: it turns each row into a Formula object, builds the header labels for the
' basic, secondary and first-cycle scales, and publishes the report. Because _dados is the only
' link between the two steps, PreencheMapa048 depends on FillWH having run first.
Imports Telerik.Reporting.Processing
Imports EnsinoBasico.Relatorios.Alunos.Lancamentos
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Shared.Classes
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions.Math
Imports InovarServices.EnsinoBasico
Imports EnsinoBasico.Relatorios.Alunos
Imports InovarServices
Imports InovarServices.GLOBAL_
Imports DW

Public Class EB048
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Forwarded to PublishWithFileName as the publish mode; it keeps its last value, True by
    ''' default, when the button click calls the parameterless Print.
    ''' </summary>
    Dim _send As Boolean = True
    Dim _pdf As Byte() = Nothing
    ''' <summary>
    ''' Written by FillWH on the background task, then read and disposed by PreencheMapa048.
    ''' </summary>
    Dim _dados As DataTable

    Sub New()
        ' The button text comes from the certification helper, and a click is wired to the
        ' parameterless Print.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB048")
        Me.ButtonToolTip = "Mapa de Análise de Classificações - Por Ano"
        Me.SetActionToPrintClick(New Action(AddressOf Print))
    End Sub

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
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property


    ''' <summary>
    ''' The flag is stored before delegating so that the publish step uses the caller's choice.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub


    Public Sub Print()
        If BadDataOn() Then Return
        ' FillWH receives a fresh ApplicationSession built from this button's SessionId.
        ' PreencheMapa048 is given as the follow-up action, so the report reads _dados only after
        ' the query step.
        Call New ASyncTask(300, "", Nothing).Run(New Action(Of Object)(Sub(a0) FillWH(CType(a0, ApplicationSession))),
                  New ApplicationSession(Me.SessionId),
                  New Action(AddressOf PreencheMapa048))
    End Sub


    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() _
        Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array: this report declares no teaching levels.
            Return {}
        End Get
    End Property
    ''' <summary>
    ''' Maps every ReportDataNeeded value to False, so none of the optional data is requested.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) _
       Implements IAmReportButton.NeededData
        Get
            Dim Return1 As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each level As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                Return1(CType(level, ReportDataNeeded)) = False
            Next

            Return Return1
        End Get

    End Property

#Region "Métodos Auxiliares"
    Private Function BadDataOn() As Boolean
        Dim msg As String = ""

        If msg = "" Then Return False

        MyMsg.W(msg)
        Return True

    End Function

    ''' <summary>
    ''' The school year, the Azores flag and the school NIF come from the session and pick the
    ''' cached warehouse. Only periods present in the labelled dictionary produce rows.
    ''' </summary>
    Private Sub FillWH(d As ApplicationSession)
        Dim PeriodosActivos As Dictionary(Of DW.PeriodsEnum, String) =
            SemestresHelper.GetLabledPeriods

        _dados = GetDataTable(d.Session.AnoLectivo.Inteiro, d.App.Escola.Acores, d.App.Escola.NIF, PeriodosActivos)
    End Sub

    ''' <summary>
    ''' Returns one row for each pair of school year and labelled period. Values are added as
    ''' strings and converted by the DataTable into the column types, so the order of values in each
    ''' row must match the column order declared here.
    ''' </summary>
    Private Function GetDataTable(anoLetivo As Integer, isAzores As Boolean, nifEscola As String,
                                  labledPeriods As Dictionary(Of DW.PeriodsEnum, String)) As DataTable
        Dim wh As DW.WareHouse = DataWareHouseMemoryCache.GetWH(anoLetivo, isAzores, nifEscola)
        Dim gammaNotas = DataWareHouseLoader.GetCorrespondenciaNotas(False)
        Dim dt As New DataTable
        dt.Columns.Add("Periodo", GetType(String))
        dt.Columns.Add("%nota1", GetType(Double))
        dt.Columns.Add("%nota2", GetType(Double))
        dt.Columns.Add("%nota3", GetType(Double))
        dt.Columns.Add("%nota4", GetType(Double))
        dt.Columns.Add("%nota5", GetType(Double))
        dt.Columns.Add("NotasNegativas", GetType(Double))
        dt.Columns.Add("NotasPositivas", GetType(Double))
        dt.Columns.Add("NotasSucesso", GetType(Double))
        dt.Columns.Add("Ano", GetType(String))
        dt.Columns.Add("IsSecundario", GetType(Boolean))
        dt.Columns.Add("IsPrimeiroCiclo", GetType(Boolean))
        dt.AcceptChanges()

        ' Three scales are loaded; each school year uses the secondary, first-cycle or basic scale
        ' depending on its teaching level.
        Dim gammaNotasSecundario = DataWareHouseLoader.GetCorrespondenciaNotas(False)
        Dim gammaNotasBasico = DataWareHouseLoader.GetCorrespondenciaNotas(True)
        Dim gammaNotasPrimeiroCiclo = EB047.GetCorrespondenciaNotasPriCiclo()
        Dim ballsGame As New List(Of InovarServices.ClassesNotas)

        Dim labledPeriodsDic = labledPeriods

        ' The years are the distinct AnoID values of the classes whose level lies between Y1 and
        ' CEF_4.
        Dim selectedLevels =
                DW.LevelEnum.GetLevelsBetween(DW.LevelEnum.Y1, DW.LevelEnum.CEF_4).ToArray

        Dim yearsIds =
            wh.GetClasses(selectedLevels).Select(Function(x) x.AnoID).Distinct.ToList

        ' Descending order puts the higher years first in the table.
        For Each anoId In yearsIds.OrderByDescending(Function(x) x)
            Dim selectedLevel As DW.LevelEnum = DW.LevelEnum.GetLevelByID(anoId)
            If DW.LevelEnum.AnosPre.Contains(selectedLevel) Then
                Continue For 'não considera pré
            End If

            Dim nameOfGrade = selectedLevel.NomeReduzido

            'coloca Ano
            If Not DW.LevelEnum.AnosCEF.Contains(selectedLevel) _
                AndAlso Not DW.LevelEnum.AnosVocacional.Contains(selectedLevel) Then
                nameOfGrade &= " Ano"
            End If

            Dim isSecundario As Boolean = selectedLevel.NivelDeEnsino.Equals(DW.NivelDeEnsino.Secundario)
            Dim isPrimeiroCiclo As Boolean = selectedLevel.NivelDeEnsino.Equals(DW.NivelDeEnsino.PrimeiroCiclo)

            'determina o tipo de notas...
            If isSecundario Then
                ballsGame = gammaNotasSecundario
            Else
                If isPrimeiroCiclo Then
                    ballsGame = gammaNotasPrimeiroCiclo
                Else
                    ballsGame = gammaNotasBasico
                End If
            End If

            ' The union of every grade in the chosen scale, used to keep only students who have a
            ' grade on that scale in the period.
            Dim consideredBalls As String() =
                ballsGame.SelectMany(Function(x) x.Gama).ToArray

            'sucesso / merito
            Dim passNotes As String() = ballsGame(0).Gama.Concat(ballsGame(1).Gama).ToArray()
            Dim meritoNotes As String() =
                ballsGame(2).Gama.Concat(ballsGame(3).Gama).Concat(ballsGame(4).Gama).ToArray()
            Dim allNotes As String() =
                ClassesNotas.GetMeritoFlattened(ballsGame).ToArray()

            'todos inscritos que tem notas a considerar
            Dim inscritosComNotas = wh.GetAlunosDoAno(selectedLevel)

            ' Periods are always taken in the order P1, P2, EMR, P3, and a period without a label
            ' is skipped.
            For Each selectedPeriod In New DW.PeriodsEnum() {DW.PeriodsEnum.P1, DW.PeriodsEnum.P2, DW.PeriodsEnum.EMR,
                                                             DW.PeriodsEnum.P3}
                If Not labledPeriodsDic.ContainsKey(selectedPeriod) Then
                    Continue For
                End If


                ' Keeps students enrolled up to the end of the period who hold a grade from
                ' consideredBalls. This list is the base of every percentage in the row.
                Dim inscritosComNotasNoPeriodo =
                    inscritosComNotas _
                    .InscritosAteFimPeriodo(selectedPeriod, wh) _
                    .ComNotas(selectedPeriod, consideredBalls).ToList

                Dim dr As List(Of String) = New List(Of String)
                dr.Add(labledPeriodsDic(selectedPeriod))
                ' i runs from 1 to 5 and reads ballsGame(i - 1), so %nota1 holds the share of the
                ' first class, %nota2 the second, and so on.
                For i As Integer = 1 To 5
                    Dim val As Double = inscritosComNotasNoPeriodo.PercentagemNotas(selectedPeriod,
                                                                                      ballsGame(i - 1).Gama.ToArray)
                    dr.Add(val.ToString("0.00"))
                Next

                dr.Add(inscritosComNotasNoPeriodo.PercentagemNotas(selectedPeriod, passNotes).ToString("0.00"))
                dr.Add(inscritosComNotasNoPeriodo.PercentagemNotas(selectedPeriod, meritoNotes).ToString("0.00"))
                dr.Add(inscritosComNotasNoPeriodo.PercentagemNotas(selectedPeriod, allNotes).ToString("0.00"))
                dr.Add(nameOfGrade)
                dr.Add(isSecundario.ToString)
                dr.Add(isPrimeiroCiclo.ToString)

                dt.Rows.Add(dr.ToArray)
            Next
        Next

        Return dt
    End Function

#End Region

    ''' <summary>
    ''' Runs after FillWH. It shows a wait cursor, maps _dados into Formula objects, fills the
    ''' Cabecalho labels, publishes the report and restores the cursor.
    ''' </summary>
    Private Sub PreencheMapa048()
        Me.Cursor = Cursors.WaitCursor

        Dim ImpressoesService = New ImpressoesService()

        ' The secondary scale is keyed by Ordem, so the lookups below require keys 1 to 5 to
        ' exist.
        Dim notas = DataWareHouseMemoryCache.CorrespondenciaNotas("SECUNDARIO") _
                .ToDictionary(Function(x) x.Ordem, Function(y) y)

        Dim dt = _dados

        Dim construtor = New Relatorios.Alunos.EB048.Construtor With {
            .AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto,
            .IDRelatorio = NomeReduzidoRelatorio}

        Dim ListaMapa = New List(Of Relatorios.Alunos.EB048.Formula)
        For Each row As DataRow In dt.Rows
            Dim f = New Relatorios.Alunos.EB048.Formula
            ' row.Try falls back to 0.0 or False when a column value cannot be read.
            f.Periodo = row.Try("Periodo")
            f.Ano = row.Try("Ano")
            f.Nota1 = row.Try("%nota1", 0.0)
            f.Nota2 = row.Try("%nota2", 0.0)
            f.Nota3 = row.Try("%nota3", 0.0)
            f.Nota4 = row.Try("%nota4", 0.0)
            f.Nota5 = row.Try("%nota5", 0.0)
            f.NotasNegativas = row.Try("NotasNegativas", 0.0)
            f.NotasPositivas = row.Try("NotasPositivas", 0.0)
            f.NotasSucesso = row.Try("NotasSucesso", 0.0)
            f.IsPrimeiroCiclo = row.Try("IsPrimeiroCiclo", False)
            f.IsSecundario = row.Try("IsSecundario", False)
            ListaMapa.Add(f)
        Next

        Dim SecungarioLabelMenorIgual = "≤"
        Dim SecungarioLabelMaiorIgual = "≥"

        Dim c = New Relatorios.Alunos.EB048.Cabecalho
        ' Basic-scale group labels are fixed text: at most 2, at least 3, at least 4.
        c.Grupo1Bas = " " + SecungarioLabelMenorIgual + " 2"
        c.Grupo2Bas = " " + SecungarioLabelMaiorIgual + " 3"
        c.Grupo3Bas = " " + SecungarioLabelMaiorIgual + " 4"

        ' Each secondary label spans from the first grade of one class to the last grade of
        ' another: Ordem 1–2, 3–5 and 4–5.
        c.Grupo1Sec = " [" + notas(1).Gama.First() + " - " + notas(2).Gama.Last() + "]"
        c.Grupo2Sec = " [" + notas(3).Gama.First() + " - " + notas(5).Gama.Last() + "]"
        c.Grupo3Sec = " [" + notas(4).Gama.First() + " - " + notas(5).Gama.Last() + "]"

        ' Keys follow the pattern nota<k>Sec and nota<k>Bas. Secondary values wrap the class name
        ' in brackets, and basic values are just the digit k, for example " 3".
        Dim NotasBasDicii = New Dictionary(Of String, Object)
        Dim NotasSecDicii = New Dictionary(Of String, Object)
        For Each k In {1, 2, 3, 4, 5}

            NotasSecDicii.Add("nota" + k.ToString + "Sec", " [" + notas(k).Nome + "]")
            NotasBasDicii.Add("nota" + k.ToString + "Bas", " " + k.ToString)
        Next
        ' The first-cycle labels are set directly, and the second note label is deliberately
        ' blank.
        c.Grupo1PriCiclo = " = I"
        c.Grupo2PriCiclo = " " + SecungarioLabelMaiorIgual + " S"
        c.Grupo3PriCiclo = " " + SecungarioLabelMaiorIgual + " B"

        c.Nota1PriCiclo = " I"
        c.Nota2PriCiclo = ""
        c.Nota3PriCiclo = " S"
        c.Nota4PriCiclo = " B"
        c.Nota5PriCiclo = " MB"

        ' Both dictionaries are applied to the same Cabecalho instance c.
        With New InovarServices.GLOBAL_.UtilService
            .SetValuesOfDictionaryTo(NotasBasDicii, c)
            .SetValuesOfDictionaryTo(NotasSecDicii, c)
        End With

        Dim rpt = New Relatorios.Alunos.EB048(construtor, c)
        rpt.AddSource(ListaMapa)

        ' The published bytes are kept in _pdf, which the PDF property exposes.
        _pdf = PublishWithFileName(rpt, _send, DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio)

        ' Disposes the same table that _dados still references until the next FillWH.
        dt.Dispose()

        Me.Cursor = Cursors.Default
    End Sub
End Class
