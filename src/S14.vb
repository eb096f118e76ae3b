' Builds the S14 report ("Relação Averbamentos de Disciplinas Terminais") per class with Crystal
' Reports, in PDF or Word. Print requires a class or a class list in the session and opens
' PrePrint with the PDF/DOC choice. PrePrint's callback, Imprime, runs ImprimeMapaES14 for every
' class in Turmas, or for FK_Turma when that list is empty. ImprimeMapaES14 filters the class's
' subjects, splits them into groups of up to eight and exports one document stream per group.
' Imprime merges the streams into one PDF or zips them as .doc entries, stores the bytes in _pdf,
' and then either sends the file or publishes a message, depending on the flag stored by
' Print(send).
#Region " Imports "

Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports EnsinoBasico.ServicesUtils
Imports CrystalDecisions.Shared

#End Region

Public Class S14 : Inherits ButtonReport : Implements IAmReportButton
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Array de bytes com o conteúdo do relatório impresso
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "S14")
        ButtonToolTip = "Relação Averbamentos de Disciplinas Terminais"

        ' Define a acção a tomar quando o botão for premido
        SetActionToPrintClick(AddressOf Print)

    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Secundario}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim needed As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each dataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                needed(DirectCast(dataNeeded, ReportDataNeeded)) = False
            Next
            needed(ReportDataNeeded.Turma) = True
            ' Both a single class and a class list are marked as needed; Print accepts either one.
            needed(ReportDataNeeded.Turmas) = True
            Return needed
        End Get
    End Property

    Private Sub Print()
        Dim session = SessionHelper.GetFromSession()

        ' Printing stops only when neither a class nor any class in the list is selected.
        If session.Report.FK_Turma = 0 AndAlso session.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)

            Exit Sub
        End If

        PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.PDF_DOC)
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        Dim allStreams As New List(Of IO.Stream)
        Dim session = SessionHelper.GetFromSession()

        ' A non-empty Turmas dictionary takes precedence and FK_Turma is then ignored. The
        ' dictionary keys are used as class ids.
        If session.Report.Turmas.Count > 0 Then
            For Each keyValue In session.Report.Turmas
                allStreams.AddRange(ImprimeMapaES14(keyValue.Key, data.Formato))
            Next
        Else
            allStreams.AddRange(ImprimeMapaES14(session.Report.FK_Turma, data.Formato))
        End If

        ' No streams means no class produced a group of subjects. _pdf is set to Nothing so the
        ' PDF property does not return an earlier result.
        If allStreams.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            _pdf = Nothing
        Else
            If data.Formato = DownloadContentType.PDF Then
                ' PDF streams are merged into one document; Word streams become entries of a
                ' single zip, each with a .doc extension. When sent, either file is named with
                ' data.Extensao.
                _pdf = Utils.JuntarVariosPDFsNumSo(Me, allStreams, False)
            Else
                _pdf = Zip.CompressStreamsToByteArray(allStreams, ".doc")
            End If

            If _send Then
                If data.Formato = DownloadContentType.PDF Then
                    SendFile(_pdf, String.Concat(NomeReduzidoRelatorio, data.Extensao), DownloadContentType.PDF)
                Else
                    SendFile(_pdf, String.Concat(NomeReduzidoRelatorio, data.Extensao), DownloadContentType.Word)
                End If
            Else
                ' This message carries the same extension and content type as the download.
                Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeReduzidoRelatorio, data.Extensao, If(data.Formato = DownloadContentType.PDF, DownloadContentType.PDF, DownloadContentType.Word)))
            End If
        End If

        ' Runs on every path, after the bytes have been produced, to release the exported streams.
        allStreams.Clean()
        Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns one stream per group of up to eight subjects. A class whose subjects are all
    ''' filtered out yields an empty list.
    ''' </summary>
    Private Function ImprimeMapaES14(pkTurma As Integer, formato As DownloadContentType) As List(Of IO.Stream)
        Dim s As New InovarServices.EnsinoSecundario.ImpressoesService
        Dim Esc As New InovarServices.GLOBAL_.EscolaService
        Dim Turma As New InovarServices.EnsinoBasico.TurmaService
        Dim TurmaServiceSEC As New InovarServices.EnsinoSecundario.TurmaService
        Dim cs As New InovarServices.EnsinoBasico.CurriculosService
        Dim um As New InovarServices.GLOBAL_.UtilService
        Dim turmaDAL As New InovarDal.DALENSINOBASICO.Turma(pkTurma)
        Dim dtoCurso = cs.DaCursoDaTurma(pkTurma)
        Dim listaDisciplinasTurma = TurmaServiceSEC.DaListaDisciplinasTurmaSecundario(pkTurma, turmaDAL.Fk_Ano)


        ''Neste mapa são apresentadas também as disciplinas de Ensino Articulado.
        Dim listaDisciplinasTurmaEnsinoArticulado = s.DaListaDisciplinasEnsinoArticuladoDaTurma(pkTurma)

        ' Articulated-teaching subjects are appended so they pass through the same filter and
        ' grouping as the class's own subjects.
        listaDisciplinasTurma.AddRange(listaDisciplinasTurmaEnsinoArticulado)

        ' The queue keeps the list order, so each group takes the next subjects in sequence.
        Dim SiglasDisciplinas As New Queue(Of InovarServices.DALDTOs.DTODisciplinasTurmaSecundario)
        For Each itemI In listaDisciplinasTurma
            Dim listaAnosQueCurricularTemEstaDisciplina As List(Of Integer) = (New InovarServices.EnsinoSecundario.SecundarioService).DaListaAnosQueDisciplinaNaoTem(dtoCurso.PK_Curso, itemI.PK_Disciplina, itemI.Fk_TipoDisciplina)

            ' Filters on the count of years returned for the course, subject and type. A subject
            ' with an empty list is kept only when the class year id is 16, and one with one year
            ' only when it is 15. One with two years is dropped when the id is 15, and three or
            ' more years are always kept. For example, a one-year subject in a class with year id
            ' 14 is skipped.
            Dim auxadactedStatement = ((listaAnosQueCurricularTemEstaDisciplina.Count = 0) And turmaDAL.Fk_Ano <> 16)

            If auxadactedStatement Then Continue For

            auxadactedStatement = ((listaAnosQueCurricularTemEstaDisciplina.Count = 1) And (turmaDAL.Fk_Ano <> 15))

            If auxadactedStatement Then Continue For

            auxadactedStatement = ((listaAnosQueCurricularTemEstaDisciplina.Count = 2) And (turmaDAL.Fk_Ano = 15))

            If auxadactedStatement Then Continue For

            SiglasDisciplinas.Enqueue(itemI)
        Next
        ' One block per 8 filtered subjects, rounded up. For 10 subjects the loop runs 2 times,
        ' for 16 subjects 2 times, and with no subjects no document is exported.
        Dim cicFor = ((SiglasDisciplinas.Count + 7) \ 8)
        Dim AllStreams As New List(Of IO.Stream)

        For bloco = 1 To cicFor
            Dim disciplinas_turma_dto As New List(Of InovarServices.DALDTOs.DTODisciplinasTurmaSecundario)

            ' Takes at most eight subjects per group, so the last group gets what remains, for
            ' example 2 when there are 10 subjects.
            For i1 = 1 To 8
                If SiglasDisciplinas.Count = 0 Then Exit For
                disciplinas_turma_dto.Add(SiglasDisciplinas.Dequeue)
            Next
            Dim ano As Integer = SessionHelper.GetFromSession.AnoLectivo.Inteiro
            ' Each group queries data only for its own subjects, using the current school year as
            ' an integer and the application's settings for pupil numbering and alphabetical
            ' ordering.
            Dim DT As DataTable = s.ImprimirMapa014(pkTurma, disciplinas_turma_dto, ano, ApplicationHelper.GetFromApplication.Config.NumPautaTurmaProcesso, ApplicationHelper.GetFromApplication.Config.OrdenarPautaAlfabeticamente)
            Dim Source As IO.Stream

            Using rd As New SEC014_RelacaoAverbamentosDisciplinasTerminais
                Dim dicNiveisEnsino_e_NomeCurso = cs.DaIDNomeCursoPelasTurmas((New List(Of Integer)({pkTurma}).AsEnumerable()))
                Dim strNomeCurso = dicNiveisEnsino_e_NomeCurso.Item(pkTurma).Item(1)


                ''PKs de Nível de Ensino
                Dim dicNiveisEnsino = cs.DaIDNivelEnsinoPelaTurma(pkTurma)
                ''Obter Dados do Director de Turma
                Dim tServ As New InovarServices.EnsinoBasico.TurmaService
                Dim dtoDadosDirectorTurma = tServ.DaDadosDirectorTurma(pkTurma)

                'Passar a informacao para o relatorio
                rd.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Logo)
                ' Subreport 0 carries the school logo and printed name; text values pass through
                ' ToCrystal(True) before becoming formula text.
                rd.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = ApplicationHelper.GetFromApplication.Escola.NomeImpressao.ToCrystal(True)
                rd.DataDefinition.FormulaFields("AnoLectivo").Text = SessionHelper.GetFromSession.AnoLectivo.Texto.ToCrystal(True)
                ' Formula text is a Crystal expression, so plain strings are wrapped in single
                ' quotes to become string literals.
                rd.DataDefinition.FormulaFields("Ano").Text = String.Concat("'", Turma.DaNomeAnoTurma(pkTurma), "'")
                rd.DataDefinition.FormulaFields("NomeTurma").Text = Turma.DaDesignacaoTurma(pkTurma).ToCrystal(True)


                ' PASSAR A INFORMAÇÃO DAS SIGLAS DAS DISCIPLINAS PARA O RELATÓRIO
                Dim numfinal As Integer = If(disciplinas_turma_dto.Count > 8, 8, disciplinas_turma_dto.Count)

                ' A group with N subjects fills only Disc1 to DiscN. numfinal never exceeds 8
                ' because each group holds at most eight subjects.
                For i1 = 1 To numfinal
                    rd.DataDefinition.FormulaFields("Disc" & i1).Text = String.Concat("'", disciplinas_turma_dto(i1 - 1).Abreviatura, "'")
                Next
                rd.Database.Tables(0).SetDataSource(DT)


                ' A student counts as enrolled in a column when the row's DiscN value is X or M; a
                ' value that cannot be read becomes empty text and is not counted.
                Dim ListaEntrPA As List(Of String) = {"X", "M"}.ToList()
                Dim numDisp As New Dictionary(Of String, Integer)

                ' Counters are created inside the row loop, so when DT has no rows no
                ' AlunosMatriculadosDisc field is set. For example, three rows with X, M and empty
                ' in Disc1 set AlunosMatriculadosDisc1 to '2'.
                For Each r As DataRow In DT.Rows
                    For i1 = 1 To numfinal
                        If Not numDisp.ContainsKey("AlunosMatriculadosDisc" & i1) Then numDisp("AlunosMatriculadosDisc" & i1) = 0

                        If ListaEntrPA.Contains(um.TryGetValue(Of String)(r.Item("Disc" & i1), "")) Then numDisp("AlunosMatriculadosDisc" & i1) += 1
                    Next
                Next

                For Each keyvalue In numDisp
                    rd.DataDefinition.FormulaFields(keyvalue.Key).Text = String.Concat("'", CStr(keyvalue.Value), "'")
                Next
                ' Subreport 1 takes the short report name and the school's address with postcode,
                ' phone, fax and email.
                rd.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = NomeReduzidoRelatorio.ToCrystal(True)
                rd.Subreports(1).DataDefinition.FormulaFields("MoradaEscola").Text = (String.Concat(ApplicationHelper.GetFromApplication.Escola.Morada, " - ", ApplicationHelper.GetFromApplication.Escola.CodigoPostal)).ToCrystal(True)
                rd.Subreports(1).DataDefinition.FormulaFields("TelEscola").Text = ApplicationHelper.GetFromApplication.Escola.Telefone.ToCrystal(True)
                rd.Subreports(1).DataDefinition.FormulaFields("FaxEscola").Text = ApplicationHelper.GetFromApplication.Escola.Fax.ToCrystal(True)
                rd.Subreports(1).DataDefinition.FormulaFields("EmailEscola").Text = ApplicationHelper.GetFromApplication.Escola.Email.ToCrystal(True)

                ' The export follows the PrePrint choice; any format other than PDF is exported as
                ' Word.
                If formato = DownloadContentType.PDF Then
                    Source = rd.ExportToStream(ExportFormatType.PortableDocFormat)
                Else
                    Source = rd.ExportToStream(ExportFormatType.WordForWindows)
                End If
                ' The report is closed before it is disposed. The exported stream stays open in
                ' the returned list until Imprime calls Clean.
                rd.Close()
            End Using
            DT.Dispose()
            AllStreams.Add(Source)
        Next
        Return AllStreams
    End Function
End Class
