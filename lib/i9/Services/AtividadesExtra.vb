Imports InovarMais.Core
Imports InovarMais.Core.Shared

Namespace i9.Services.AtividadesExtra.Services

    ''' <summary>One extra activity of a student in a term, as a report lists it.</summary>
    Public Class AtividadeRelatorio
        Public Property IdAtividade As Integer
        Public Property Atividade As String
        Public Property Periodo As String
        Public Property SinteseDescritiva As String
        Public Property AvaliacaoQualitativa As String
    End Class

    ''' <summary>
    ''' The extra activities (atividades extracurriculares) of the students, read from the main
    ''' database: atividadeextra (pk_atividadeextra, nome, anoletivo), atividadeextra_aluno
    ''' (fk_atividadeextra, fk_aluno), atividadeextra_avaliacao (fk_atividadeextra, fk_aluno,
    ''' periodo, sintesedescritiva, avaliacaoqualitativa) and atividadeextra_falta
    ''' (fk_atividadeextra, fk_aluno, data, justificada).
    ''' </summary>
    Public NotInheritable Class ConsultaService

        Private Sub New()
        End Sub

        ''' <summary>The activities of the student in the school year, with their assessment in the term.</summary>
        Public Shared Function GetAtividadesParaRelatorioPeriodo(ByVal idAluno As Integer, ByVal anoLetivo As Integer, ByVal periodo As Integer, ByVal nomePeriodo As String) As List(Of AtividadeRelatorio)
            Dim dt = SQL.Q(BdItem.Inovar,
                "SELECT a.pk_atividadeextra, a.nome, av.sintesedescritiva, av.avaliacaoqualitativa " &
                "FROM atividadeextra_aluno aa JOIN atividadeextra a ON a.pk_atividadeextra = aa.fk_atividadeextra " &
                "LEFT JOIN atividadeextra_avaliacao av ON av.fk_atividadeextra = a.pk_atividadeextra AND av.fk_aluno = aa.fk_aluno AND av.periodo = @periodo " &
                "WHERE aa.fk_aluno = @aluno AND a.anoletivo = @ano ORDER BY a.nome",
                SQL.Parameter("aluno", idAluno), SQL.Parameter("ano", anoLetivo), SQL.Parameter("periodo", periodo))
            Dim result As New List(Of AtividadeRelatorio)
            For Each r As DataRow In dt.Rows
                result.Add(New AtividadeRelatorio With {
                    .IdAtividade = CInt(r("pk_atividadeextra")),
                    .Atividade = Convert.ToString(r("nome")),
                    .Periodo = nomePeriodo,
                    .SinteseDescritiva = If(IsDBNull(r("sintesedescritiva")), "", CStr(r("sintesedescritiva"))),
                    .AvaliacaoQualitativa = If(IsDBNull(r("avaliacaoqualitativa")), "", CStr(r("avaliacaoqualitativa")))})
            Next
            Return result
        End Function

        ''' <summary>
        ''' Adds to the table one row per activity of the student in the school year: its name in
        ''' colDisciplina, the term's synthesis and qualitative assessment, and, with comFaltas, the
        ''' justified, unjustified and total absences between the dates. The other columns of each
        ''' new row take the values of the table's first row (the student's data).
        ''' </summary>
        Public Shared Sub GetAvaliacaoParaReports(ByVal dt As DataTable, ByVal idAluno As Integer, ByVal anoLetivo As Integer, ByVal periodo As Integer,
                                                  ByVal dataInicio As Date, ByVal dataFim As Date, ByVal comFaltas As Boolean,
                                                  ByVal colDisciplina As String, ByVal colSintese As String, ByVal colAvaliacao As String,
                                                  ByVal colFaltasJustificadas As String, ByVal colFaltasInjustificadas As String, ByVal colFaltasTotal As String)
            If dt Is Nothing Then Return
            Dim atividades = GetAtividadesParaRelatorioPeriodo(idAluno, anoLetivo, periodo, "")
            If atividades.Count = 0 Then Return
            Dim faltas As New Dictionary(Of Integer, Tuple(Of Integer, Integer))
            If comFaltas Then
                Dim df = SQL.Q(BdItem.Inovar,
                    "SELECT fk_atividadeextra, sum(CASE WHEN justificada THEN 1 ELSE 0 END) AS j, sum(CASE WHEN justificada THEN 0 ELSE 1 END) AS i " &
                    "FROM atividadeextra_falta WHERE fk_aluno = @aluno AND data >= @inicio AND data <= @fim GROUP BY fk_atividadeextra",
                    SQL.Parameter("aluno", idAluno), SQL.Parameter("inicio", dataInicio.Date), SQL.Parameter("fim", dataFim.Date))
                For Each r As DataRow In df.Rows
                    faltas(CInt(r("fk_atividadeextra"))) = Tuple.Create(CInt(r("j")), CInt(r("i")))
                Next
            End If
            Dim modelo As DataRow = If(dt.Rows.Count > 0, dt.Rows(0), Nothing)
            For Each a In atividades
                Dim row = dt.NewRow()
                If modelo IsNot Nothing Then
                    For Each c As DataColumn In dt.Columns
                        If Not c.ReadOnly AndAlso Not c.AutoIncrement Then row(c) = modelo(c)
                    Next
                End If
                SetValue(row, colDisciplina, a.Atividade)
                SetValue(row, colSintese, a.SinteseDescritiva)
                SetValue(row, colAvaliacao, a.AvaliacaoQualitativa)
                If comFaltas Then
                    Dim f As Tuple(Of Integer, Integer) = Nothing
                    If Not faltas.TryGetValue(a.IdAtividade, f) Then f = Tuple.Create(0, 0)
                    SetValue(row, colFaltasJustificadas, f.Item1)
                    SetValue(row, colFaltasInjustificadas, f.Item2)
                    SetValue(row, colFaltasTotal, f.Item1 + f.Item2)
                End If
                dt.Rows.Add(row)
            Next
        End Sub

        Private Shared Sub SetValue(ByVal row As DataRow, ByVal column As String, ByVal value As Object)
            If String.IsNullOrEmpty(column) OrElse Not row.Table.Columns.Contains(column) Then Return
            Dim col = row.Table.Columns(column)
            If col.DataType Is GetType(String) Then
                row(col) = Convert.ToString(value)
            Else
                Try
                    row(col) = Convert.ChangeType(value, col.DataType)
                Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException
                    row(col) = DBNull.Value
                End Try
            End If
        End Sub

    End Class

End Namespace

Namespace i9.endpoint.api

    ''' <summary>The keys by which the program's applications recognise each other's calls.</summary>
    Public NotInheritable Class LigacoesAutoService

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The key this application sends with a call to another one: the appSettings value
        ''' "LigacoesAuto.&lt;n.º da aplicação de origem&gt;.&lt;n.º da de destino&gt;" of the settings file (AppItem values); "" when it holds none.
        ''' </summary>
        Public Shared Function GetMyKeyToSend(ByVal deAplicacao As AppItem, ByVal paraAplicacao As AppItem) As String
            Return If(System.Configuration.ConfigurationManager.AppSettings("LigacoesAuto." & CInt(deAplicacao) & "." & CInt(paraAplicacao)), "")
        End Function

    End Class

End Namespace
