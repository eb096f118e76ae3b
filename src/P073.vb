' Builds the annual report of hours attended by the students of one class, in PDF form. Print
' opens a selection dialog whose callback, Imprimir, copies the class and the report settings from
' the session and application into fields. Imprimir then starts GeraMapa as an async task, with
' MostraResultados as the step that follows it. GeraMapa fills _DT, or stores the exception text
' in _ErroBarraProgresso. MostraResultados reads those fields, binds them to a Crystal report and
' exports the PDF, then sends it as a download or publishes it on the bus, depending on _send.
Imports InovarMais.Core.Shared
Imports System.IO
Imports Gizmox.WebGUI.Forms

Imports InovarServices.EnsinoBasico
Imports InovarMais.Core
Imports Gizmox.WebGUI.Common.Resources
Imports ServiceStack.Text
Imports InovarServices.EnsinoBasico.DTO
Imports InovarServices.EnsinoBasico.DAO

Imports InovarServices.CrystalReportsExtensions

Public Class P073
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

#Region "Relação de Horas Frequentadas pelos Alunos"

    ''' <summary>
    ''' The button text comes from EscolaService, using the menu name and "P073". A click runs the
    ''' parameterless Print, which opens the dialog.
    ''' </summary>
    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P073"
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)

        Me.ButtonToolTip = "Relação de Horas Frequentadas pelos Alunos - Anual (Inclui Medidas de Recuperação"
        Me.SetActionToPrintClick(AddressOf Me.Print)
    End Sub

    ''' <summary>
    ''' Selects how MostraResultados delivers the PDF. It is set back to True after each export, so
    ''' a Print(False) call affects only one report.
    ''' </summary>
    Private _send As Boolean = True
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Holds the bytes of the last exported PDF and is exposed through PDF. It stays Nothing until
    ''' an export has run.
    ''' </summary>
    Dim _pdf() As Byte
    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Builds a new dictionary on each call and maps every ReportDataNeeded value to False, so this
    ''' report asks for none of that shared data.
    ''' </summary>
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim a As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each n As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                a(n) = False
            Next

            Return a

        End Get
    End Property

    ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino._9_10_11_12}
        End Get
    End Property

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private _IDTurma As Integer = 0
    Private _NomeTurma As String = ""

    ''' <summary>
    ''' The fields from here down are filled by Imprimir before the async task starts, and are then
    ''' read by GeraMapa and MostraResultados.
    ''' </summary>
    Private _DT As New DataTable
    Private _ValorFormulaParaMinutosTempoLectivo As Dictionary(Of Integer, Double)
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    ''' <summary>
    ''' Passed to the query and also used to choose which of the two report templates is used.
    ''' </summary>
    Private _SumariosPorHoraInicioFim As Boolean = False
    Private _NumeroOrdemTurma As Boolean = False


    ''' <summary>
    ''' PopulateForm must run before ShowDialog. The dialog calls Imprimir through PodeImprimir with
    ''' the sort choice the user made.
    ''' </summary>
    Private Sub Print()
        Dim _JEscolherDadosP073 As New JEscolherDadosP073() With {
            .PodeImprimir = AddressOf Imprimir
        }
        _JEscolherDadosP073.PopulateForm()
        _JEscolherDadosP073.ShowDialog()

    End Sub

    ''' <summary>
    ''' NumeroOrdemTurma comes from the dialog. True sorts rows by the class order number, and False
    ''' sorts them by student name.
    ''' </summary>
    Private Sub Imprimir(NumeroOrdemTurma As Boolean)
        Dim dtTemp = New DataTable()

        Dim session = SessionHelper.GetFromSession()
        Dim application = ApplicationHelper.GetFromApplication()

        _IDTurma = session.Report.FK_Turma
        _NomeTurma = session.Report.Nome_Turma

        _LogotiposRelatoriosDataTable = application.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = application.Escola_Profissional.NomeImpressao

        _ValorFormulaParaMinutosTempoLectivo = application.Config_profissional.ValorFormulaParaMinutosTempoLetivo

        _AnoLectivoTexto = session.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = application.Config_profissional.LicenciadoNosRelatorios

        _NomeEmpresaNosRelatorios = application.Config_profissional.NomeEmpresaNosRelatorios

        _MostraLicencaNosRelatorios = application.Config_profissional.MostraLicencaNosRelatorios
        _SumariosPorHoraInicioFim = application.Config_profissional.SumariosPorHoraInicioFim
        _NumeroOrdemTurma = NumeroOrdemTurma

        ' The check runs after the settings are copied. A class ID of 0 means no class was chosen,
        ' so no task is started.
        If _IDTurma = 0 Then
            MyMsg.W("Não indicou a Turma que pretende imprimir.", "Impressões")
            Exit Sub
        End If

        StartAsyncTask(AddressOf GeraMapa, AddressOf MostraResultados, 300, "", Nothing)
    End Sub

    ''' <summary>
    ''' An empty value means the last GeraMapa call succeeded. Otherwise it holds the full exception
    ''' text, which MostraResultados prints instead of a report.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""
    Private Sub GeraMapa()
        ' Cleared first so that an error from an earlier run does not block this one.
        _ErroBarraProgresso = ""
        Try
            _DT = ServicoImpressoes.ImprimirMapa026(_IDTurma, _ValorFormulaParaMinutosTempoLectivo, True, _SumariosPorHoraInicioFim)

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            ' Runs in Finally, so the task is marked finished whether or not the query threw.
            SetAsyncTaskAsFinished()
        End Try
    End Sub

    Private Sub MostraResultados()
        ' Trim means a value made only of spaces still counts as no error.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        Try
            ' The cursor is reset here so that the message shows with the normal cursor.
            If _DT.Rows.Count = 0 Then
                Me.Cursor = Cursors.Default
                MyMsg.W("Não existem Alunos para imprimir.", "Impressões")
                Exit Sub
            End If

            If _NumeroOrdemTurma Then ' Ordenação Numérica (Ordem da Turma)
                _DT.OrderBy("NumOrdemTurma", True)
            Else ' Ordenação Alfabética

                _DT.OrderBy("Aluno", True)
            End If


            Dim CursoNome As String = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)

            Dim MyRPT As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
            ' When SumariosPorHoraInicioFim is off, the full template is used. When it is on, the
            ' alternative template is used.
            If Not _SumariosPorHoraInicioFim Then
                MyRPT = New P073_Relacao_Horas_Frequentadas_Alunos_Anual_MedidasRecuperacao
            Else
                MyRPT = New P073_HorasFrequentAlunosAnualMedRecupSemTempo
            End If

            ' Using disposes the report document once it has been exported, including on the early
            ' exits inside it.
            Using MyRPT
                ' The main table gets the query result. Both subreports get the logo table.
                ' Subreport 0 gets the school, course and years, and subreport 1 gets the model
                ' name and licensing.
                MyRPT.Database.Tables(0).SetDataSource(_DT)

                MyRPT.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                MyRPT.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                ' Each text formula is wrapped in single quotes so Crystal reads it as a string
                ' literal. Free text goes through FazTexto first, but the year values are inserted
                ' as they are.
                MyRPT.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"
                MyRPT.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(CursoNome) & "'"
                MyRPT.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(_IDTurma) & "'"

                MyRPT.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"
                ' Joins NomeAnoDoProfissional, read from a fresh session lookup, with the class
                ' name, separated by a space.
                MyRPT.DataDefinition.FormulaFields("NomeTurma").Text = "'" & SessionHelper.GetFromSession().ReportProfissional.NomeAnoDoProfissional & " " & UtilsProfissional.FazTexto(_NomeTurma) & "'"

                MyRPT.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P073'"
                MyRPT.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
                MyRPT.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
                ' The Boolean is added without quotes, so the formula gets its text form (True or
                ' False) rather than a string literal.
                MyRPT.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & _MostraLicencaNosRelatorios & ""

                Dim stream = MyRPT.ExportToStream(DownloadContentType.Pdf.ToCrystalFormat())
                ' Stored before delivery, so PDF returns the bytes in both delivery modes.
                _pdf = stream.ToByteArray
                ' A download uses the full file name. Publishing on the bus passes the name and
                ' the ".pdf" extension separately, with the session ID.
                If _send Then SendFile(_pdf, "Alunos_Horas_Medidas_Recuperacao.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Alunos_Horas_Medidas_Recuperacao", ".pdf", DownloadContentType.Pdf))
                _send = True
            End Using
        Finally
            ' Runs on every exit, including the early return when there are no students, so the
            ' cursor is never left waiting.
            Me.Cursor = Cursors.Default
        End Try
    End Sub


#End Region

End Class
