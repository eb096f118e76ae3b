Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs

Namespace InovarServices.Profissional

    ''' <summary>The intercalar synthesis sheet of a professional student (P051I), built and rendered by the service.</summary>
    Partial Public Class P051I

        ''' <summary>
        ''' The P051 sheet of one student for an intercalar evaluation moment: heading (course, class,
        ''' school year, moment, class director, guardian when asked, final project grade when asked),
        ''' the modules of the subjects given, the qualitative parameters and the global assessment;
        ''' rendered as PDF, or Word when asked. Nothing when the student has no modules to show.
        ''' </summary>
        Public Function ImprimeP051I(alunos As List(Of DTOListaAlunosDirectorTurma), idTurma As Integer, idMatricula As Integer, idEscola As Integer, idAluno As Integer, dataInicio As Date, dataFim As Date,
                                     ordemNatural As Boolean, usarDatasDoInicioPercurso As Boolean, disciplinas As List(Of DTODisciplinasTurma), valorTempo As Double, mostraEE As Boolean,
                                     apenasModulosComNotas As Boolean, anoCurricular123 As Boolean, mostraObsDocente As Boolean, mostraEstrategias As Boolean, mostraDificuldades As Boolean,
                                     codigoMISI As String, idMomento As Integer, nomeTurma As String, anoLectivoTexto As String, periodoTexto As String, tituloDT As String, mostraAvalQualitativa As Boolean,
                                     mostraObsDT As Boolean, mostraAssinaturaEE As Boolean, nomeMod As String, formato As DownloadContentType, anoLectivo As Integer, incluirFCT As Boolean,
                                     mostraDominios As Boolean, idCurso As Integer, idAno As Integer, mostraNotaDominio As Boolean, mostraAvaliacaoGlobal As Boolean) As IO.Stream
            ' Monta gathers the data for the sheet; it receives the negation of
            ' usarDatasDoInicioPercurso, so passing True makes that argument False.
            Dim dados = P051.Monta(idTurma, idEscola, idAluno, idMatricula, 0, idMomento, dataInicio, dataFim, ordemNatural, Not usarDatasDoInicioPercurso, disciplinas, valorTempo,
                                   apenasModulosComNotas, mostraObsDocente, incluirFCT, mostraEstrategias, mostraDificuldades, mostraDominios)
            ' With no synthesis rows there is nothing to print, so the method returns Nothing
            ' before any heading query or rendering.
            If dados.Sinteses.Rows.Count = 0 Then Return Nothing

            ' The heading takes the course name and start and end years from the class, and
            ' includes the class director's observations only when mostraObsDT.
            Dim constr As New Global.Relatorios.Profissional.P51.Construtor With {
                .NomeCurso = New CursoService().DaNomeCursoPelaTurma(idTurma), .AnoInicioFim = New TurmaService().DaAnoInicioFimCurso(idTurma), .Turma = nomeTurma,
                .AnoLetivoCorrente = anoLectivoTexto, .Periodo = periodoTexto, .DiretorTurma = RelatoriosHelper.GetNomeDiretorTurma(idTurma), .TituloDT = tituloDT, .NomeMod = nomeMod,
                .Observacoes = If(mostraObsDT, dados.Observacoes, "")}
            If mostraEE Then
                ' The LEFT JOIN keeps the enrolment row when no guardian record is linked, and the
                ' name then falls back to the enrolment's own guardian text.
                Dim ee = PQ("SELECT coalesce(e.nome, m.encarregadoeducacao, '') AS nome, coalesce(e.morada, '') AS morada, coalesce(e.codigopostal, '') AS cp, coalesce(e.localidade, '') AS localidade " &
                            "FROM matricula m LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao WHERE m.pk_matricula = @m", "m", idMatricula)
                ' With no enrolment row, the guardian fields on the builder are left unset.
                If ee.Rows.Count > 0 Then
                    constr.EncEducacao = RS(ee.Rows(0), "nome") : constr.Morada = RS(ee.Rows(0), "morada")
                    ' Postal code and locality are joined by a space and trimmed, so a missing
                    ' part leaves no stray space: "4700-123" and "" give "4700-123".
                    constr.CodigoPostal = (RS(ee.Rows(0), "cp") & " " & RS(ee.Rows(0), "localidade")).Trim()
                End If
            End If
            If incluirFCT Then
                Dim pap = New HabilitacaoService().DaNotaPAPAlunoTurma(idAluno, idTurma)
                ' A PAP grade of zero or less is shown blank, and any positive grade is shown as
                ' text.
                constr.NotaPAP = If(pap > 0, CStr(pap), "")
            End If
            ' The P51a flag follows mostraEE and the FCT/PAP flag follows incluirFCT, matching
            ' what was filled into the heading above.
            Dim config As New Global.Relatorios.Profissional.P51.Configuracao With {
                .MostraAssinaturaEE = mostraAssinaturaEE, .MostraAvaliacaoGlobal = mostraAvaliacaoGlobal, .MostraAvalQualitativa = mostraAvalQualitativa, .MostraDificuldades = mostraDificuldades,
                .MostraDominio = mostraDominios, .MostraEstrategias = mostraEstrategias, .MostraFCTPAP = incluirFCT, .MostraNotaDominio = mostraNotaDominio, .MostraObservacoes = mostraObsDT,
                .MostraObservacoesDisciplina = mostraObsDocente, .P51a = mostraEE}
            Dim rel As New Global.Relatorios.Profissional.P51(constr, config)
            ' Sources are added in this order: the qualitative parameters, then the module
            ' syntheses, then the global assessment only when it is shown.
            rel.AddSourceAvaliacaoQualitativaGlobal(dados.Parametros)
            rel.AddSource(dados.Sinteses)
            If mostraAvaliacaoGlobal Then rel.AddSourceToAvaliacaoGlobal(New P051().GetAvaliacaoGlobal(idMatricula, idTurma, idAno, idCurso, False, idMomento))
            ' Word and Docx both render as DOCX; every other format renders as PDF.
            Dim palavra = formato = DownloadContentType.Word OrElse formato = DownloadContentType.Docx
            Dim res = New Telerik.Reporting.Processing.ReportProcessor().RenderReport(If(palavra, "DOCX", "PDF"), rel, Nothing)
            ' The rendered bytes are wrapped in a new stream positioned at the start, ready for
            ' the caller to read.
            Return New IO.MemoryStream(res.DocumentBytes)
        End Function

    End Class

End Namespace
