Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports Telerik.Reporting

Namespace GUICaracterizacao

    ''' <summary>The class whose characterisation is shown: school year, name, key, questionnaire and school.</summary>
    Public Class TurmaHelper
        ''' <summary>
        ''' Printed as given; lookups use the integer year from AppHelper instead.
        ''' </summary>
        Public Property Ano As String
        Public Property Turma As String
        Public Property IDTurma As Integer
        ''' <summary>
        ''' Questionnaire id, matched against Questionario.ID and used to filter the answers.
        ''' </summary>
        Public Property QuestionarioCaracterizacao As String
        Public Property EscolaDaTurma As String
    End Class

    ''' <summary>The characterisation map of a class (CT2).</summary>
    Public NotInheritable Class MostrarCaraterizacaoTurma
        ''' <summary>
        ''' Only shared members are used, so no instance is created.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The map as a PDF (or, toWord, a Word document): the school's heading, the class, then one
        ''' row per student (process number, name) with the answer to each active question of the
        ''' class's questionnaire, by category and order.
        ''' </summary>
        Public Shared Function GetCT2(alunos As Dictionary(Of Integer, String), turma As TurmaHelper, info As AppHelper, toWord As Boolean) As Byte()
            ' The integer AnoLetivo of info selects both the questionnaire and the answers, while
            ' AnoLetivoTexto is only printed.
            Dim questionario = New Caracterizacao.Config.ConfigService(info.AnoLetivo).GetConfig().FirstOrDefault(Function(q) q.ID = turma.QuestionarioCaracterizacao)
            Dim perguntas = If(questionario Is Nothing, New List(Of Caracterizacao.Config.Pergunta),
                               questionario.Perguntas.Where(Function(p) p.Ativo).OrderBy(Function(p) p.OrdemDaCategoria).ThenBy(Function(p) p.Ordem).ToList())
            ' The keys of alunos are the process numbers whose answers are read. info.TipoDeEnsino
            ' must match the kind the answers were saved under.
            Dim respostas As New Caracterizacao.ViewLogic.CaraterizacaoTurma(SQL.GetConnectionString(BdItem.Dinamica), Nothing, Nothing, Nothing, Nothing,
                                                                           alunos.Keys.ToList(), info.AnoLetivo, info.TipoDeEnsino, turma.QuestionarioCaracterizacao)
            Dim dt As New DataTable("CT2")
            dt.Columns.Add("N.º", GetType(String))
            dt.Columns.Add("Nome", GetType(String))
            ' One column per active question, titled category and legend. A repeated title gets a
            ' number, so a second "Família - Irmãos" becomes "Família - Irmãos (2)" and a third
            ' gets "(3)".
            For Each p In perguntas
                Dim nome = p.Categoria & " - " & p.Legenda
                Dim n = nome, i = 2
                While dt.Columns.Contains(n)
                    n = nome & " (" & i & ")"
                    i += 1
                End While
                dt.Columns.Add(n, GetType(String))
            Next
            ' Students are sorted by name, and each row's values follow the same question order as
            ' the columns.
            For Each a In alunos.OrderBy(Function(x) x.Value)
                Dim resp = respostas.GetCaraterizacaoAluno(a.Key)
                Dim linha As New List(Of Object) From {CStr(a.Key), a.Value}
                For Each p In perguntas
                    Dim v As String = Nothing
                    ' A missing answer reads as empty.
                    Dim texto = If(resp.TryGetValue(p.Propriadade, v), v, "")
                    ' A JSON array answer is shown as its elements joined by commas: ["A","B"]
                    ' gives "A, B".
                    If Caracterizacao.Helpers.Utils.EJson(texto) AndAlso texto.Trim().StartsWith("[") Then
                        texto = String.Join(", ", Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of String))(texto))
                    End If
                    ' Empty answers print as "--".
                    linha.Add(If(texto = "", "--", texto))
                Next
                dt.Rows.Add(linha.ToArray())
            Next

            ' The report object is needed only to render, and it is disposed once the bytes are
            ' taken.
            Using rpt As New Report()
                rpt.Name = "CT2"
                rpt.DocumentName = "Caracterização da turma " & turma.Turma
                rpt.ReportParameters.Add("Escola", ReportParameterType.String, info.NomeEsolaImpressao)
                rpt.ReportParameters.Add("AnoLetivo", ReportParameterType.String, info.AnoLetivoTexto)
                rpt.ReportParameters.Add("Turma", ReportParameterType.String, turma.Turma)
                rpt.ReportParameters.Add("Ano", ReportParameterType.String, turma.Ano)
                rpt.ReportParameters.Add("EscolaDaTurma", ReportParameterType.String, turma.EscolaDaTurma)
                rpt.ReportParameters.Add("Questionario", ReportParameterType.String, If(questionario Is Nothing, "", questionario.Nome))
                rpt.DataSource = dt
                ' "DOCX" or "PDF" selects the renderer, and the returned bytes are the whole
                ' document.
                Return New Telerik.Reporting.Processing.ReportProcessor().RenderReport(If(toWord, "DOCX", "PDF"), rpt, Nothing).DocumentBytes
            End Using
        End Function

    End Class

End Namespace
