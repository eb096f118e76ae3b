Imports System.Net
Imports Newtonsoft.Json.Linq

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The students with a canteen ticket (senha) who had not had lunch (EB179), from the school's SIGE canteen server.</summary>
    Public Class EB179

        ''' <summary>
        ''' Asks the canteen's web service at the address given for the tickets of the day (GET
        ''' senhas?data=yyyy-MM-dd: a list of {Processo, Data, Consumo}) and keeps those not used by
        ''' the hour given (no meal, or a meal after it); the report lists those students (Processo,
        ''' Nome, Turma of their latest enrolment), by class and name. Nothing when there is none.
        ''' </summary>
        Public Function Imprime(data As Date, hora As String, url As String) As Global.Relatorios.Alunos.EB179_AlunosNaoAlmoc
            Dim endereco = url.TrimEnd("/"c) & "/senhas?data=" & data.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            Dim resposta As String
            Using cliente As New WebClient With {.Encoding = Text.Encoding.UTF8}
                resposta = cliente.DownloadString(endereco)
            End Using
            Dim limite As TimeSpan
            Dim comLimite = TimeSpan.TryParse(If(hora, "").Trim(), limite)
            Dim processos As New List(Of Integer)
            For Each senha As JObject In JArray.Parse(resposta)
                Dim consumo = senha.Value(Of String)("Consumo")
                Dim hConsumo As TimeSpan
                Dim almocou = Not String.IsNullOrWhiteSpace(consumo) AndAlso TimeSpan.TryParse(consumo, hConsumo) AndAlso (Not comLimite OrElse hConsumo <= limite)
                If Not almocou Then processos.Add(senha.Value(Of Integer)("Processo"))
            Next
            If processos.Count = 0 Then Return Nothing
            Dim dt = Db.Q("SELECT i.numeroprocesso AS ""Processo"", coalesce(i.nome, '') AS ""Nome"", coalesce(t.designacao, '') AS ""Turma"" FROM identaluno i " &
                          "LEFT JOIN LATERAL (SELECT t.designacao FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.fk_aluno = i.pk_identaluno " &
                          "ORDER BY t.anolectivo DESC, m.pk_matricula DESC LIMIT 1) t ON true WHERE i.numeroprocesso = ANY(@p) ORDER BY 3, 2", "p", Db.Arr(processos.Distinct()))
            If dt.Rows.Count = 0 Then Return Nothing
            dt.TableName = "EB179"
            Dim rpt As New Global.Relatorios.Alunos.EB179_AlunosNaoAlmoc
            rpt.ReportParameters("Data").Value = data.ToString("dd-MM-yyyy")
            rpt.ReportParameters("Hora").Value = If(hora, "")
            rpt.DataSource = dt
            Return rpt
        End Function

    End Class

End Namespace
