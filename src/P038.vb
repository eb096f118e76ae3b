' Builds a three-year absence map for a vocational-course class as a Crystal Reports PDF. A report
' button calls Print, which asks whether to print only the current class's students; either answer
' leads to ImprimeMapa. ImprimeMapa loads absences across the course's three class years, pads the
' discipline list, and optionally filters rows to the current roster. It then fills one of two
' report layouts and exports the result. The _send flag, set by the public Print(send) overload,
' decides whether the PDF is downloaded or published on the bus; _pdf keeps the last export for
' the PDF property.
#Region " Imports gerados por 'Importador' "


Imports Gizmox.WebGUI.Forms
Imports i9.Services.Controllers
Imports InovarDestaques
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports ServiceStack
Imports System.Data
Imports System.Linq

#End Region

#Region " BEGIN Imports - Gerado por Programador, não usar Importador "


Imports InovarServices.CrystalReportsExtensions

#End Region


Public Class P038
    Inherits ButtonReport_Profissional
    Implements IAmReportButton


    ''' <summary>
    ''' Defaults to True so a plain button click downloads the file; only Print(send) changes it,
    ''' and only for the length of that call.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService

#Region " BEGIN Construtor - Gerado por Programador, não usar Importador para alterar! "
    Private ServicoCurso As New CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService


    Sub New(ByVal nomeMenu As String)
        Me.NomeOriginalBotao = "P038"
        ' The visible caption comes from the school service using the menu name, with the button
        ' code as fallback arguments.
        Me.ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)
        Me.ButtonToolTip = "Mapa de Faltas Trianual - Alunos"

        MyBase.SetActionToPrintClick(AddressOf Print)
    End Sub


#End Region

#Region " BEGIN ClickImprimir - Gerado por Programador, não usar Importador para alterar! "


    ''' <summary>
    ''' Restores _send to True after the run, so a later plain click still downloads instead of
    ''' publishing.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
        _send = True
    End Sub


#End Region

#Region " Código do Botão Vai para aqui, não no evento ClickImprimir "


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
    ''' Every ReportDataNeeded value maps to False, because the report gathers its own data from the
    ''' session and application helpers.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(value) = False
            Next
            Return d
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get

            Return New NivelEnsino() {NivelEnsino.Ensino_Profissional}

        End Get
    End Property

    ''' <summary>
    ''' Stays Nothing until a successful export; early exits on empty data leave the previous value
    ''' in place.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


    Private Sub Print()

        ' Yes runs the current-class-only print and No runs the all-students print.
        MyMsg.YN("Imprimir apenas Alunos da Turma do Corrente Ano Letivo?", "Impressões", True, AddressOf ImprimeMapaSoAlunosTurmaActual, AddressOf ImprimeMapaTodosAlunos)

    End Sub

    Private Sub ImprimeMapaTodosAlunos()
        ImprimeMapa(True)
    End Sub

    Private Sub ImprimeMapaSoAlunosTurmaActual()
        ImprimeMapa(False)
    End Sub

    Private Sub ImprimeMapa(ByVal TodosAlunos As Boolean)
        Cursor = Cursors.WaitCursor
        Dim sh = SessionHelper.GetFromSession
        Dim ah = ApplicationHelper.GetFromApplication
        Dim dt As New DataTable

        Dim NumeroTurma = sh.Report.FK_Turma
        Dim NameTurma = sh.Report.Nome_Turma
        Dim SumariosPorHora = ah.Config_profissional.SumariosPorHoraInicioFim
        ' The returned class IDs cover the course's three years and drive both the discipline list
        ' and the absence query.
        Dim ListaTurmasIDs = ServicoTurma.DaLista3TurmasCurso(NumeroTurma, ah.Escola.ID)
        Dim ListaDisciplinas = ServicoTurma.DaListaDisciplinasTurma3Anos(ListaTurmasIDs, False)
        'por ser sempre o max de disciplinas comuns dos 3 anos, passa a sempre encher o array para o report nao dar erro
        While ListaDisciplinas.Count <= 20
            ' With 5 real disciplines the loop adds 16 placeholders, reaching 21 entries. The
            ' placeholder has a second '#'-separated field, so the Split at the discipline-label
            ' step still finds index 1.
            ListaDisciplinas.Add("0##0#")
        End While

        dt = ServicoImpressoes.ImprimirMapaFaltasTriAnual(ListaDisciplinas, NumeroTurma, ListaTurmasIDs, SumariosPorHora)
        ' The empty check runs before the class filter and again after it, so a filter that
        ' leaves no rows exports nothing.
        If dt.Rows.Count = 0 Then
            Cursor = Cursors.Default
            MyMsg.W("Não existem faltas para Imprimir", "Impressões")
            Exit Sub
        End If

        If Not TodosAlunos Then
            ' Process numbers are deduplicated because a student can appear more than once in the
            ' class list.
            Dim listaNumProc = ServicoTurma.DaListaAlunosTurma(NumeroTurma).Select(Function(x) x.Processo).Distinct.ToList
            ' Rows are collected first and removed afterwards, since removing from dt.Rows while
            ' enumerating it would break the For Each.
            Dim listaRem As New List(Of DataRow)
            For Each r As DataRow In dt.Rows
                If Not listaNumProc.Contains(r("NumProcesso")) Then
                    listaRem.Add(r)
                End If
            Next
            For i = 0 To listaRem.Count - 1
                Call dt.Rows.Remove(listaRem(i))
            Next
            ' Commits the removals so the row count checked next reflects only the remaining rows.
            dt.AcceptChanges()
            If dt.Rows.Count = 0 Then
                Cursor = Cursors.Default
                MyMsg.W("Não existem faltas para Imprimir", "Impressões")
                Exit Sub
            End If
        End If

        Dim curso As String = ServicoCurso.DaNomeCursoPelaTurma(NumeroTurma)
        Dim report As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
        ' The flag for summaries by start and end hour selects the layout; when it is set, the
        ' variant without time columns is used.
        If Not SumariosPorHora Then
            report = New P38_Mapa_Faltas_Trianual
        Else
            report = New P38_MapaFaltasTrianualSemTempo
        End If
        ' Disposes the report engine object once the export is done, including on exceptions.
        Using report
            With report
                .PrintOptions.PaperSize = CrystalDecisions.Shared.PaperSize.PaperA3
                .PrintOptions.PaperOrientation = CrystalDecisions.Shared.PaperOrientation.Landscape
                .Database.Tables(0).SetDataSource(dt)
                ' Both subreports read the same logo table, one for the header and one for the
                ' footer.
                .Subreports(0).Database.Tables(0).SetDataSource(ah.Escola_Profissional.LogotiposRelatoriosDataTable)
                .Subreports(1).Database.Tables(0).SetDataSource(ah.Escola_Profissional.LogotiposRelatoriosDataTable)
                Dim AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(NumeroTurma)
                ' Formula fields take Crystal expressions, so text values are wrapped in single
                ' quotes to become string literals.
                .Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(ah.Escola_Profissional.NomeImpressao) & "'"
                .Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(curso) & "'"
                .Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & AnoInicioFim & "'"
                .DataDefinition.FormulaFields("NomeTurma").Text = "'" & sh.ReportProfissional.NomeAnoDoProfissional & " " & UtilsProfissional.FazTexto(NameTurma) & "'"
                .DataDefinition.FormulaFields("AnoLectivo").Text = "'" & AnoInicioFim & "'"
                ' Only the first 16 entries become labels Disc1 to Disc16; for example, i = 0
                ' fills "Disc1" from the second field of ListaDisciplinas(0).
                For i = 0 To 15
                    Dim disc = Split(ListaDisciplinas(i), "#")
                    .DataDefinition.FormulaFields("Disc" & i + 1).Text = "'" & UtilsProfissional.FazTexto(disc(1)) & "'"
                Next
                .Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P038'"
                .Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ah.Config_profissional.LicenciadoNosRelatorios) & "'"
                .Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(ah.Config_profissional.NomeEmpresaNosRelatorios) & "'"
                ' The Boolean setting is concatenated as text, so the formula receives a bare True
                ' or False rather than a quoted string.
                .Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & ah.Config_profissional.MostraLicencaNosRelatorios & ""
                _pdf = .ExportToStream(DownloadContentType.PDF.ToCrystalFormat).ToByteArray
                ' Sends the PDF as a browser download, or publishes it with the session ID as an
                ' ImprimeRelatorio message when Print(False) was used.
                If _send Then Me.SendFile(_pdf, "Mapa_Faltas_Trianual.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Mapa_Faltas_Trianual", ".pdf", DownloadContentType.PDF))
            End With
        End Using
        Cursor = Cursors.Default
    End Sub

#End Region

End Class
