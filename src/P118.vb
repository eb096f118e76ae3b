' Produces the modular progression sheet for professional courses: one Crystal Reports document
' per evaluation row of the chosen module, merged into a single PDF or zipped as Word files. Print
' validates the session's module and period dates, resolves the training component, copies school
' and licensing settings into fields and opens a selection dialog whose PodeImprimir callback is
' ImprimeMapa118. That callback filters the evaluation rows by date, loads course and class names
' and starts an async task: PercorreAlunos builds one stream per row through GeraMapa, and
' MostraResultados then delivers the result. The _send flag set by Print(send) chooses between a
' direct download and a bus message, and is reset afterwards.
Imports InovarDAL
Imports InovarDestaques
Imports System.IO
Imports Relatorios.Profissional
Imports InovarProfissionalDAL.DAL
Imports InovarMais.Core.Extensions.Data

Public Class P118
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True means MostraResultados downloads the file, False means it publishes the bytes on the
    ''' bus. Only Print(send) can set it to False, and MostraResultados restores True at the end.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the last merged PDF or zip bytes, exposed through the PDF property. It stays Nothing
    ''' until a print finishes with data.
    ''' </summary>
    Private _pdf As Byte()
    Private ServicoCurso As New CursoService
    Private ServicoTurma As New TurmaService
    ''' <summary>
    ''' Holds one exported stream per evaluation row. PercorreAlunos fills it and MostraResultados
    ''' consumes it.
    ''' </summary>
    Private _ListaPDF As New List(Of Stream)
    Private _IDDaEscola As Integer = 0
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    Private _ImpEmWord As Boolean = False
    Private _DTAlunos As New DataTable
    Private _AnoInicioFim As String = ""
    Private _NomeCurso As String = ""
    Private _NomeTurma As String = ""
    Private _ConteudosLecionados As String = ""
    ''' <summary>
    ''' Becomes non-empty when PercorreAlunos fails. MostraResultados checks it before looking at
    ''' the streams.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    Public Sub New(nomeMenu As String)
        MyBase.New()

        NomeOriginalBotao = "P118"
        ' The caption comes from EscolaService using the menu name, with the report code passed as
        ' both remaining arguments.
        ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Ficha de progressão modular"

        ' A button click runs the parameterless Print, leaving _send at its current value, which
        ' is normally True.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' Setting the flag before Print lets an external caller have the bytes published on the
        ' bus instead of downloaded.
        _send = send

        Print()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value maps to False, so this report asks the caller for no
            ' preselected data.
            For Each val As Integer In [Enum].GetValues(GetType(ReportDataNeeded))      'Começa por preencher o dicionário com todos os dados a falso
                dict(val) = False
            Next
            Return dict
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()
        Dim h = ApplicationHelper.GetFromApplication()
        Dim h2 = SessionHelper.GetFromSession()

        ' Zero means no module was chosen in the session, so nothing else is looked up.
        If h2.ReportProfissional.Reporting_FK_Modulo_Aval_Classificacoes = 0 Then
            MyMsg.W("Não indicou o módulo que pretende imprimir.", "Impressões")
            Return
        End If

        ' VERIFICA AS DATAS DOS PERIODOS LETIVOS
        If h2.AnoLectivoProfissional.AnoLectivoInicio1Periodo = Nothing Or
                h2.AnoLectivoProfissional.AnoLectivoFim3Periodo = Nothing Then
            ' The print stops if either the first-period start or the third-period end is unset.
            ' Or evaluates both reads, which only costs two property accesses here.
            MyMsg.W("Datas dos períodos letivos inválidas.", "Impressões")
            Return
        End If

        'CASO SEJA UMA DISCIPLINA AGRUPADA (POR OBRIGAÇÃO DO PROGRAMA...) OBTEM O ID DO COMPONENTE DA FORMAÇÃO DA DISCIPLINA...
        Dim IDDaOfertaCurricular As Integer = 0
        Dim IDDoComponenteFormacao As Integer = 0
        ' Without a shift offer, the component is found in two steps: class plus subject gives the
        ' curricular offer, and the offer gives the component. With a shift offer, the component
        ' comes straight from it.
        If h2.Report.FK_OfertaTurno = 0 Then
            IDDaOfertaCurricular = ServicoCurso.DaIDOfertaCurricularPelaTurmaDisciplina(h2.Report.FK_Turma, h2.Report.FK_Disciplina)
            IDDoComponenteFormacao = ServicoCurso.DaIDComponenteFormacaoPelaOfertaCurricular(IDDaOfertaCurricular)
        Else
            IDDoComponenteFormacao = ServicoCurso.DaIDComponenteFormacaoPelaOfertaTurno(h2.Report.FK_OfertaTurno)
        End If

        ' These settings are copied into fields because GeraMapa, which runs inside the async
        ' task, reads the fields rather than the helpers.
        _IDDaEscola = h.Escola.ID
        _LogotiposRelatoriosDataTable = h.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = h.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = h2.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = h.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = h.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = h.Config_profissional.MostraLicencaNosRelatorios

        ' The dialog receives the session's subject, class, shift offer and teacher, plus the
        ' resolved component, so it can list the evaluations to print.
        Dim f As New JEscolherDadosP118 With {
            .idDisciplina = h2.Report.FK_Disciplina,
            .idTurma = h2.Report.FK_Turma,
            .idOfertaTurno = h2.Report.FK_OfertaTurno,
            .idProfessor = h2.Report.FK_Professor,
            .idComponenteFormacao = IDDoComponenteFormacao
        }
        f.PopulateForm()
        ' The dialog calls this delegate with the chosen date, contents, evaluation table and Word
        ' flag. Nothing is printed if the dialog closes without calling it.
        f.PodeImprimir = AddressOf ImprimeMapa118
        f.ShowDialog()
    End Sub

    Private Sub ImprimeMapa118(ByVal DataModulo As String, ByVal Conteudos As String, ByVal DTAvaliacao As DataTable, ByVal ImpWord As Boolean)
        _ImpEmWord = ImpWord
        ' A new list per run keeps streams from an earlier print out of this one.
        _ListaPDF = New List(Of Stream)

        _ConteudosLecionados = Conteudos

        ' Working on a copy leaves the dialog's table untouched when rows are deleted below.
        _DTAlunos = DTAvaliacao.Copy
        If DataModulo <> "" Then
            ' When a date was chosen, every row whose DataNota differs from it is marked deleted.
            ' An empty DataModulo keeps all rows.
            Dim arrLinhasApagar() = _DTAlunos.Select("DataNota <> '" + DataModulo + "'")
            For Each dr In arrLinhasApagar
                dr.Delete()
            Next
        End If
        ' AcceptChanges removes the deleted rows for good. Without it, PercorreAlunos would
        ' enumerate deleted rows, and reading their fields throws.
        _DTAlunos.AcceptChanges()

        Dim Sessao = SessionHelper.GetFromSession()
        Dim E = ApplicationHelper.GetFromApplication()
        ' Course years, course name and class name depend only on the session's class, so they are
        ' read once here rather than per row.
        _AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(Sessao.Report.FK_Turma)
        _NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(Sessao.Report.FK_Turma)
        _NomeTurma = ServicoTurma.DaNomeDaTurma(Sessao.Report.FK_Turma, E.Config_profissional.AnoCurricular123)

        ' PercorreAlunos runs as the task body and MostraResultados as its completion handler.
        MyBase.StartAsyncTask(AddressOf PercorreAlunos, AddressOf MostraResultados, 300, "", Nothing)
    End Sub

    Private Sub PercorreAlunos()
        _ErroBarraProgresso = ""
        ' Clearing again here ensures the list holds only streams from this run.
        _ListaPDF.Clear()

        Try
            For Each rw As DataRow In _DTAlunos.Rows
                ' Dashes in the grade date become slashes, so a-b-c prints as a/b/c.
                Dim DataModulo As String = Replace(rw.Try("DataNota"), "-", "/")

                ' The student label joins process number and name; Processo 42 gives "42 - "
                ' followed by the name. Missing columns fall back to 0 and empty strings.
                Dim LinhaGeraMapa As Stream = GeraMapa(rw.Try(Of Integer)("Processo", 0) & " - " & rw.Try(Of String)("NomeAluno", ""),
                    rw.Try(Of String)("NomeDisciplina", ""),
                    rw.Try(Of String)("NomeModulo", ""), rw.Try(Of String)("Classificacao", ""),
                    DataModulo, rw.Try(Of Integer)("FaltasTotais", 0), rw.Try(Of Integer)("FaltasRecuperadas", 0), _ConteudosLecionados)

                ' Only non-null streams are kept, so the count checked in MostraResultados matches
                ' the exported documents.
                If LinhaGeraMapa IsNot Nothing Then _ListaPDF.Add(LinhaGeraMapa)
            Next
        Catch ex As Exception
            ' The first failing row stops the loop. Its message and stack trace are stored for
            ' MostraResultados instead of being rethrown, and streams made before it are not
            ' delivered.
            _ErroBarraProgresso = ex.Message.ToString & vbCrLf & vbCrLf & ex.StackTrace.ToString
        Finally
            ' This runs on success or failure, so the task is always marked finished.
            MyBase.SetAsyncTaskAsFinished()
        End Try
    End Sub

    Private Function GeraMapa(Aluno As String, Disciplina As String, Modulo As String, Classificacao As String, DataNota As String,
                              Faltas As Integer, FaltasRecup As Integer, ConteudoLecionado As String) As Stream
        ' Declared outside the Using block, so the exported stream can still be returned after the
        ' report object is disposed.
        Dim impdocument As Stream = Nothing
        Dim cr As CrystalDecisions.CrystalReports.Engine.ReportDocument
        ' A fresh report instance per row keeps one student's formula values out of the next.
        cr = New P118_FichaProgressaoModular

        Using cr
            ' MUDA AS OPÇÕES PARA PAPEL A3 LANDSCAPE
            cr.PrintOptions.PaperSize = CrystalDecisions.Shared.PaperSize.PaperA3
            cr.PrintOptions.PaperOrientation = CrystalDecisions.Shared.PaperOrientation.Landscape

            ' Both subreports take the school logos from the same cached table. Index 0 also
            ' carries the header fields and index 1 the footer fields.
            cr.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            cr.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

            ' Values are wrapped in single quotes so each formula evaluates to a string literal.
            ' Most pass through FazTexto first; the course years, school year and date are
            ' inserted as they are.
            cr.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" + UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) + "'"
            cr.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" + UtilsProfissional.FazTexto(_NomeCurso) + "'"
            cr.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" + _AnoInicioFim + "'"
            cr.DataDefinition.FormulaFields("NomeTurma").Text = "'" + UtilsProfissional.FazTexto(_NomeTurma) + "'"
            cr.DataDefinition.FormulaFields("AnoLectivo").Text = "'" + _AnoLectivoTexto + "'"
            cr.DataDefinition.FormulaFields("Aluno").Text = "'" + UtilsProfissional.FazTexto(Aluno) + "'"
            cr.DataDefinition.FormulaFields("Disciplina").Text = "'" + UtilsProfissional.FazTexto(Disciplina) + "'"
            cr.DataDefinition.FormulaFields("Modulo").Text = "'" + UtilsProfissional.FazTexto(Modulo) + "'"
            cr.DataDefinition.FormulaFields("Classificacao").Text = "'" + UtilsProfissional.FazTexto(Classificacao) + "'"
            ' The counts are quoted too, so a value of 3 becomes the string formula '3' rather
            ' than a number.
            cr.DataDefinition.FormulaFields("FaltasTotais").Text = "'" & Faltas & "'"
            cr.DataDefinition.FormulaFields("FaltasRepostas").Text = "'" & FaltasRecup & "'"
            cr.DataDefinition.FormulaFields("ConteudosLecionados").Text = "'" + UtilsProfissional.FazTexto(ConteudoLecionado) + "'"
            cr.DataDefinition.FormulaFields("DataModulo").Text = "'" + DataNota + "'"

            ' DADOS DO RODAPÉ
            cr.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P118'"
            cr.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" + UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) + "'"
            cr.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" + UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) + "'"
            ' Concatenating the Boolean with an empty string yields an unquoted True or False, so
            ' this formula is a Boolean literal.
            cr.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios & ""

            ' The Word flag chosen in the dialog sets the export format for every row of the run.
            If _ImpEmWord Then
                impdocument = cr.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.WordForWindows)
            Else
                impdocument = cr.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
            End If
        End Using

        Return impdocument
    End Function

    Private Sub MostraResultados()
        ' A recorded error takes priority: it is shown, and no file is produced.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
        Else
            ' No stream means the filtered table had no rows.
            If _ListaPDF.Count = 0 Then
                Cursor = Gizmox.WebGUI.Forms.Cursors.Default
                MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Else
                Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
                If _ImpEmWord Then
                    ' Word documents are not merged. Each stream is zipped under a .doc extension
                    ' and delivered as one archive.
                    _pdf = Zip.CompressStreamsToByteArray(_ListaPDF, ".doc")
                    If _send Then MyBase.SendFile(_pdf, "Ficha_Progressao_Modular.zip", InovarMais.Core.Shared.DownloadContentType.Zip) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Ficha_Progressao_Modular", ".zip", InovarMais.Core.Shared.DownloadContentType.Zip))
                Else
                    ' PDF streams are joined into a single document before delivery.
                    _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
                    If _send Then MyBase.SendFile(_pdf, "Ficha_Progressao_Modular.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Ficha_Progressao_Modular", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
                End If
                Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            End If
        End If
        ' Resetting the flag means a later button click downloads again, even after a Print(False)
        ' call.
        _send = True
    End Sub

End Class
