' Builds a table of grade-distribution percentages and averages per discipline, school year and
' period from the cached data warehouse, then publishes it as a PDF report. A click calls
' Print(True), which stores the send flag and starts an ASyncTask with FillWH as the work and
' PreencheMapa050 as the follow-up. FillWH fills the DT property and PreencheMapa050 reads it, so
' the second must run after the first. The _send and DT members are the state the two steps share,
' and Print(send) sets _send before the task starts.
Imports System.ComponentModel
Imports DW
Imports InovarServices
Imports InovarMais.Core.[Shared]
Imports Gizmox.WebGUI.Forms

Public Class EB050
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed to PublishWithFileName; it starts as True and Print(send) overwrites it before every
    ''' run.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes from the last publish; it stays Nothing, or keeps an earlier result, when a
    ''' run finds no data.
    ''' </summary>
    Private _pdf As Byte()

    ''' <summary>
    ''' Enrolment situations that let a secondary student keep an extra row in UmaMatriculaPorAluno
    ''' after their number has already been taken.
    ''' </summary>
    Private Shared ReadOnly SituacoesRepetidasSecundario As RegistrationSituationEnum() = {RegistrationSituationEnum.Repeated,
                                                                                           RegistrationSituationEnum.TransferedInLoco
                                                                                           }

    ''' <summary>
    ''' Written by FillWH and read, then disposed, by PreencheMapa050; a disposed table stays here
    ''' until the next FillWH replaces it.
    ''' </summary>
    Public Property DT As DataTable

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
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
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property


    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Built again on each read with every ReportDataNeeded value set to False, because
            ' GetDataTable loads its own data from the warehouse.
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each elem In [Enum].GetValues(GetType(ReportDataNeeded))
                d(elem) = False
            Next
            Return d
        End Get
    End Property

    Public Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' Must be set before Print() starts the task, because PreencheMapa050 reads it when it
        ' publishes.
        Me._send = send
        Print()
    End Sub

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB050")
        ButtonToolTip = "Mapa de Análise de Classificações - Por Disciplina"
        ' The click path always publishes with send set to True.
        SetActionToPrintClick(Sub() Print(True))
    End Sub

    Private Overloads Sub Print()
        Dim asy As New ASyncTask(300, String.Empty)
        ' FillWH gets a new ApplicationSession for the current SessionId, and PreencheMapa050
        ' consumes the DT that FillWH produced.
        asy.Run(AddressOf FillWH, New ApplicationSession(SessionId), AddressOf PreencheMapa050)
    End Sub

    Private Sub FillWH(d As ApplicationSession)
        ' Only periods present in this dictionary get rows, and their labels become the Periodo
        ' text.
        Dim LabledPeriods As Dictionary(Of PeriodsEnum, String) = SemestresHelper.GetLabledPeriods()
        Me.DT = GetDataTable(d.Session.AnoLectivo.Inteiro, d.App.Escola.Acores, d.App.Escola.NIF, LabledPeriods)
    End Sub

    ''' <summary>
    ''' Produces one row per level, labelled period and discipline, with values added by position,
    ''' so the order of items must match the column order.
    ''' </summary>
    Private Function GetDataTable(anoLetivo As Integer,
                                  isAzores As Boolean,
                                  nifEscola As String,
                                  labledPeriods As Dictionary(Of PeriodsEnum, String)) As DataTable

        Dim warehouse = DataWareHouseMemoryCache.GetWH(anoLetivo, isAzores, nifEscola)

        ' Keeps only the levels the warehouse actually has, from Y1 through CEF_4.
        Dim levels = LevelEnum.GetLevelsBetween(LevelEnum.Y1, LevelEnum.CEF_4).ToArray

        Dim interseccao = warehouse.GetLevels.Intersect(levels).ToList
        ' These first-cycle years use the first-cycle grade classes and qualitative header labels.
        Dim clsPrimEnsino = {LevelEnum.Y1, LevelEnum.Y2, LevelEnum.Y3, LevelEnum.Y4}

        ' Symbols used in the header labels of the non-secondary basic years.
        Const fn As String = "≤"
        Const fx As String = "≥"

        Dim DT As New DataTable
        DT.Columns.Add("Periodo", GetType(String))
        DT.Columns.Add("AnoEscolar", GetType(String))
        DT.Columns.Add("Disciplina", GetType(String))
        DT.Columns.Add("PercentagemNota1", GetType(Double))
        DT.Columns.Add("PercentagemNota2", GetType(Double))
        DT.Columns.Add("PercentagemNota3", GetType(Double))
        DT.Columns.Add("PercentagemNota4", GetType(Double))
        DT.Columns.Add("PercentagemNota5", GetType(Double))
        DT.Columns.Add("NotasNegativas", GetType(Double))
        DT.Columns.Add("NotasPositivas", GetType(Double))
        DT.Columns.Add("NotasSucesso", GetType(Double))
        DT.Columns.Add("MediaPositivas", GetType(Double))
        DT.Columns.Add("MediaNegativas", GetType(Double))
        DT.Columns.Add("MediaGlobal", GetType(Double))
        DT.Columns.Add("Nota1")
        DT.Columns.Add("Nota2")
        DT.Columns.Add("Nota3")
        DT.Columns.Add("Nota4")
        DT.Columns.Add("Nota5")
        DT.Columns.Add("MenorOuIgual2")
        DT.Columns.Add("MaiorOuIgual3")
        DT.Columns.Add("MaiorOuIgual4")
        DT.Columns.Add("IsPrimeiroCiclo", GetType(Boolean))

        DT.AcceptChanges()

        ' These are three grade-class tables: secondary, basic 2nd/3rd cycle and first cycle. The
        ' code below reads indexes 0 to 4 of the chosen table, so it needs at least five classes.
        Dim correspondenciaSec = DataWareHouseLoader.GetCorrespondenciaNotas(False)
        Dim correspondenciaEB23 = DataWareHouseLoader.GetCorrespondenciaNotas(True)
        Dim correspondenciaEB1 = EB047.GetCorrespondenciaNotasPriCiclo
        Dim listaCorrespondencia As New List(Of ClassesNotas)
        Dim labeledPeriods = labledPeriods

        ' Levels run from highest ID down; the final sort by Periodo regroups the rows.
        For Each level In interseccao.OrderByDescending(Function(x) x.ID)
            ' Pre-school years produce no rows.
            If Not LevelEnum.AnosPre.Contains(level) Then

                Dim anoComNum = level.NomeReduzido
                ' CEF and vocational years keep NomeReduzido as it is; other years get " Ano"
                ' appended.
                If Not LevelEnum.AnosCEF.Contains(level) AndAlso Not LevelEnum.AnosVocacional.Contains(level) Then
                    anoComNum += " Ano"
                End If

                'Determina se é uma disciplina do ensino secundário.
                Dim eSecundario = LevelEnum.AnosSecundario.Contains(level)

                Dim eEBPrimEnsino = clsPrimEnsino.Contains(level)

                'Caso seja Sec vai buscar a sua correspondencia
                If eSecundario Then
                    listaCorrespondencia = correspondenciaSec
                ElseIf eEBPrimEnsino Then
                    listaCorrespondencia = correspondenciaEB1
                Else
                    listaCorrespondencia = correspondenciaEB23
                End If

                Dim allGamasFlattened = listaCorrespondencia.SelectMany(Function(x) x.Gama).ToArray
                ' Classes 0 and 1 count as negative, and classes 2 to 4 count as positive.
                Dim gamaNegativasFlattened = listaCorrespondencia(0).Gama.Concat(listaCorrespondencia(1).Gama).ToArray
                Dim gamaPositivasFlattened = listaCorrespondencia(2).Gama.Concat(listaCorrespondencia(3).Gama).Concat(listaCorrespondencia(4).Gama).ToArray
                Dim gamasMeritoFlatten = ClassesNotas.GetMeritoFlattened(listaCorrespondencia).ToArray

                ' Computed once per level and reused for every period.
                Dim matriculasDoAno As List(Of Entities.Student) = GetMatriculasDoAno(warehouse, level)
                ' Any of these periods missing from labeledPeriods is skipped.
                Dim arrayPeriodos = {PeriodsEnum.AnualBeforeExams, PeriodsEnum.GlobalSecondPeriod, PeriodsEnum.Period3, PeriodsEnum.GlobalThirdPeriod}
                For Each periodo In arrayPeriodos

                    If labeledPeriods.ContainsKey(periodo) Then
                        ' Only students enrolled up to the end of the period who have a grade in
                        ' any class range are counted.
                        Dim AllAlunosDoAnoNestePeriodo = matriculasDoAno.InscritosAteFimPeriodo(periodo, warehouse)
                        Dim AlunosComNota = AllAlunosDoAnoNestePeriodo.ComNotas(periodo, allGamasFlattened)

                        ' Duplicate enrolments are removed before the percentages are taken, so
                        ' each student weighs once, apart from the secondary exceptions.
                        Dim alunos = UmaMatriculaPorAluno(eSecundario, AlunosComNota)

                        For Each disc In warehouse.GetDisciplinesAnoString(level)

                            Dim items As New List(Of String)
                            'Periodo
                            items.Add(labeledPeriods(periodo))
                            'AnoEscolar
                            items.Add(anoComNum)
                            'Disciplina   
                            items.Add(disc)

                            For i = 1 To 5
                                ' Index i - 1 maps PercentagemNota1 to PercentagemNota5 onto
                                ' classes 0 to 4.
                                Dim p = alunos.PercentagemNotas(disc, periodo, listaCorrespondencia(i - 1).Gama.ToArray)
                                items.Add(p.ToString("0.00"))
                            Next

                            ' These are grouped shares: negative is classes 0 and 1, positive is
                            ' classes 2 to 4, and success is the merit ranges.
                            Dim notaNegativas = alunos.PercentagemNotas(disc, periodo, gamaNegativasFlattened)
                            Dim notaPositivas = alunos.PercentagemNotas(disc, periodo, gamaPositivasFlattened)
                            Dim notaSucesso = alunos.PercentagemNotas(disc, periodo, gamasMeritoFlatten)

                            items.Add(notaNegativas.ToString("0.00"))
                            items.Add(notaPositivas.ToString("0.00"))
                            items.Add(notaSucesso.ToString("0.00"))

                            ' The first cycle has no numeric averages, so all three are zero. Its
                            ' labels leave the Nota2 header blank.
                            If (eEBPrimEnsino) Then
                                'Médias EB1
                                items.AddRange({0, 0, 0})
                                ' These eight labels fill Nota1 to Nota5, MenorOuIgual2,
                                ' MaiorOuIgual3 and MaiorOuIgual4, which act as column headers in
                                ' the report.
                                items.AddRange({"% I", "", "% S", "% B", "% MB", "% = I", "% " & fx & " S", "% " & fx & " B"})
                            Else
                                'Médias EB23/SEC
                                'Média Positivas
                                items.Add(alunos.MediaNotasNumericas(disc, periodo, gamaPositivasFlattened))
                                'Média Negativas
                                items.Add(alunos.MediaNotasNumericas(disc, periodo, gamaNegativasFlattened))
                                'Media Global
                                items.Add(alunos.MediaNotasNumericas(disc, periodo, allGamasFlattened))

                                ' Secondary headers come from the class names and range bounds.
                                ' For example, if class 0 starts at 0 and class 1 ends at 9, the
                                ' negative header reads "%" then a line break then "[0-9]".
                                If eSecundario Then
                                    items.Add("% " & vbCrLf & "[" & listaCorrespondencia(0).Nome & "]")
                                    items.Add("% " & vbCrLf & "[" & listaCorrespondencia(1).Nome & "]")
                                    items.Add("% " & vbCrLf & "[" & listaCorrespondencia(2).Nome & "]")
                                    items.Add("% " & vbCrLf & "[" & listaCorrespondencia(3).Nome & "]")
                                    items.Add("% " & vbCrLf & "[" & listaCorrespondencia(4).Nome & "]")
                                    items.Add("%" & vbCrLf & "[" & listaCorrespondencia(0).Gama.First & "-" & listaCorrespondencia(1).Gama.Last & "]")
                                    items.Add("%" & vbCrLf & "[" & listaCorrespondencia(2).Gama.First & "-" & listaCorrespondencia(4).Gama.Last & "]")
                                    items.Add("%" & vbCrLf & "[" & listaCorrespondencia(3).Gama.First & "-" & listaCorrespondencia(4).Gama.Last & "]")
                                Else
                                    items.AddRange({"% 1", "% 2", "% 3", "% 4", "% 5"})
                                    items.AddRange({"% " & fn & " 2", "% " & fx & " 3", "% " & fx & " 4"})
                                End If
                            End If

                            items.Add(eEBPrimEnsino.ToString)
                            ' The row holds 3 text fields, 5 class percentages, 3 grouped
                            ' percentages, 3 averages, 8 labels and 1 flag, which is 23 values for
                            ' 23 columns.
                            DT.Rows.Add(items.ToArray)

                        Next
                    End If
                Next
            End If
        Next

        DT.OrderBy("Periodo", True)

        Return DT

    End Function

    ''' <summary>
    ''' Secondary enrolments are matched through the level's classes by class ID and teaching type.
    ''' Other levels are matched directly on LevelID.
    ''' </summary>
    Private Shared Function GetMatriculasDoAno(warehouse As WareHouse, level As LevelEnum) As List(Of Entities.Student)
        Dim matriculasDoAno As List(Of Entities.Student)
        If level.NivelDeEnsino.Equals(NivelDeEnsino.Secundario) Then
            Dim turmas = warehouse.Turmas _
                        .Where(Function(x) x.AnoID = level.ID) _
                        .ToList
            matriculasDoAno = warehouse.Students.
                    Where(Function(z) turmas.Any(Function(x) x.ID = z.Matricula.IDClasse AndAlso x.TipoEnsino = z.Matricula.Tipo)).
                    ToList

        Else
            matriculasDoAno = warehouse.Students.
                         Where(Function(z) z.Matricula.LevelID = level.ID).
                         ToList
        End If
        Return matriculasDoAno
    End Function

    ''' <summary>
    ''' Enrolments are sorted by Situation and the first one per student number is kept. HashSet.Add
    ''' runs on every item, so a later secondary duplicate is still kept when its situation is
    ''' Repeated or TransferedInLoco. For example, if number "12" has a Repeated enrolment and
    ''' another one, a secondary year keeps both rows, while a basic year keeps only the first in
    ''' sort order.
    ''' </summary>
    Private Shared Function UmaMatriculaPorAluno(eSecundario As Boolean, matriculas As IEnumerable(Of Entities.Student)) As List(Of Entities.Student)
        Dim lista As New List(Of Entities.Student)
        Dim numerosAdicionados As New HashSet(Of String)

        For Each m In matriculas.OrderBy(Function(x) x.Matricula.Situation)
            If numerosAdicionados.Add(m.Number) OrElse (eSecundario AndAlso SituacoesRepetidasSecundario.Contains(m.Matricula.Situation)) Then
                lista.Add(m)
            End If
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Runs after FillWH and turns DT into the PDF, or warns when there is nothing to print.
    ''' </summary>
    Private Sub PreencheMapa050()

        Me.Cursor = Cursors.WaitCursor

        Dim is050 As New InovarServices.EnsinoBasico.ImpressoesService()

        ' An empty or missing table only shows a warning and leaves _pdf unchanged.
        If Me.DT Is Nothing OrElse Me.DT.Rows.Count = 0 Then
            MyMsg.W("Não existem dados para imprimir.")
        Else
            ' The school year and the report identifier come from the session and
            ' NomeReduzidoRelatorio.
            Dim Constructor = New Relatorios.Alunos.EB050.Construtor() With {.AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto, .IDRelatorio = NomeReduzidoRelatorio}

            Dim MyMap050 As New Relatorios.Alunos.EB050(Constructor)

            MyMap050.AddSource(Me.DT)
            ' _send is passed through here, and the returned bytes become the PDF property.
            Me._pdf = PublishWithFileName(MyMap050, _send, DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio)
            ' Disposed once published, so DT must not be reused until FillWH builds it again.
            Me.DT.Dispose()
        End If

        ' Reached on both branches, so the wait cursor is always cleared.
        Me.Cursor = Cursors.Default

    End Sub

End Class
