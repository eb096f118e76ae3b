Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The minutes of a class's meeting with the parents (EB199).</summary>
    Partial Public Class EB199

        ''' <summary>What the minutes are printed from.</summary>
        Partial Public Class Input
            ''' <summary>
            ''' PK_Turma 0 makes Imprime use the meeting's own class. AnoLectivo 0 leaves the school
            ''' year blank. NomeReduzido, when given, becomes the document name.
            ''' </summary>
            Public Property PK_ReuniaoEncarregadoEducacao As Integer
            Public Property AnoLectivo As Integer
            Public Property PK_Turma As Integer
            Public Property FolhaSeparada As Boolean
            Public Property ComRodape As Boolean
            Public Property ComAnexo As Boolean
            Public Property ComDataImpressao As Boolean
            Public Property Formato As DownloadContentType = DownloadContentType.PDF
            Public Property NomeReduzido As String = ""
            Public Property NomePeriodo As String = ""
            Public Property NomeCurso As String = ""
            Public Property OrdenarAlfabeticamente As Boolean
            Public Property NumPautaProcesso As Boolean
            Public Property Aplicacao As AppItem = AppItem.EnsinoBasico
            ''' <summary>The pupils by their short names (first and last word).</summary>
            Public Property NomeReduzidoAlunos As Boolean
        End Class

        ''' <summary>The contents of the minutes.</summary>
        Partial Public Class Formula
            ''' <summary>
            ''' GetDados fills this class. Imprime copies its texts into report parameters and its
            ''' lists into the data table and the sub-report.
            ''' </summary>
            Public Property EmDuasPaginas As Boolean
            Public Property AnoLetivo As String = ""
            Public Property Periodo As String = ""
            Public Property NumAta As String = ""
            Public Property Turma As String = ""
            Public Property NomeCurso As String = ""
            Public Property TextoAta As String = ""
            Public Property Data As String = ""
            Public Property Hora As String = ""
            Public Property Local As String = ""
            Public Property ComPresencas As Boolean
            Public Property ComOrdemTrabalho As Boolean
            Public Property DataImpressao As String = ""
            Public Property ListaOrdemTrabalho As New List(Of DTOOrdemTrabalhoReuniaoEncEdc)
            Public Property ListaAlunos As New List(Of DTOAlunoHistoricoReuniaoEncEdc)
        End Class

        ''' <summary>
        ''' The contents of the minutes of a meeting: its texts, agenda and the pupils of the class
        ''' with their parents' attendance, the pupils alphabetically, by process number or by class
        ''' number. Nothing when there is no meeting.
        ''' </summary>
        Public Shared Function GetDados(emDuasPaginas As Boolean, anoLetivo As String, nomePeriodo As String, numAta As String, nomeTurma As String, nomeCurso As String, textoAta As String,
                                        comPresencas As Boolean, reuniao As DTOReuniaoEncarregadoEducacao, ordemTrabalho As List(Of DTOOrdemTrabalhoReuniaoEncEdc), alunos As List(Of DTOAlunoHistoricoReuniaoEncEdc),
                                        comOrdemTrabalho As Boolean, ordenarAlfabeticamente As Boolean, numPautaProcesso As Boolean, pkTurma As Integer, comDataImpressao As Boolean) As Formula
            ' With no meeting or a meeting key of 0, the result is Nothing, and Imprime then
            ' returns a report without parameters or data.
            If reuniao Is Nothing OrElse reuniao.PK_ReuniaoEncarregadoEducacao = 0 Then Return Nothing
            ' A null pupil list is treated as empty, so the sorting below never receives Nothing.
            Dim l = If(alunos, New List(Of DTOAlunoHistoricoReuniaoEncEdc))
            ' Alphabetical order takes precedence over process number. When neither is chosen,
            ' pupils sort by class number with the name as tie-break. OrderBy is stable, so equal
            ' keys keep the incoming order.
            If ordenarAlfabeticamente Then
                l = l.OrderBy(Function(x) x.NomeAluno).ToList()
            ElseIf numPautaProcesso Then
                l = l.OrderBy(Function(x) x.NumeroProcesso).ToList()
            Else
                l = l.OrderBy(Function(x) x.NumeroOrdemTurma).ThenBy(Function(x) x.NomeAluno).ToList()
            End If
            ' The class name is fetched from pkTurma only when nomeTurma is empty. A meeting date
            ' equal to Date.MinValue counts as no date and blanks both Data and Hora. The agenda
            ' and pupil lists are replaced by empty ones when their flag is off.
            Return New Formula With {
                .EmDuasPaginas = emDuasPaginas,
                .AnoLetivo = anoLetivo,
                .Periodo = nomePeriodo,
                .NumAta = numAta,
                .Turma = If(String.IsNullOrEmpty(nomeTurma), (New TurmaService).DaNomeTurmaComAno(pkTurma, True), nomeTurma),
                .NomeCurso = nomeCurso,
                .TextoAta = textoAta,
                .Data = If(reuniao.Data = Date.MinValue, "", reuniao.Data.ToString("dd-MM-yyyy")),
                .Hora = If(reuniao.Data = Date.MinValue, "", reuniao.Data.ToString("HH:mm")),
                .Local = reuniao.Local,
                .ComPresencas = comPresencas,
                .ComOrdemTrabalho = comOrdemTrabalho,
                .DataImpressao = If(comDataImpressao, Date.Now.ToString("dd-MM-yyyy"), ""),
                .ListaOrdemTrabalho = If(comOrdemTrabalho, If(ordemTrabalho, New List(Of DTOOrdemTrabalhoReuniaoEncEdc)), New List(Of DTOOrdemTrabalhoReuniaoEncEdc)),
                .ListaAlunos = If(comPresencas, l, New List(Of DTOAlunoHistoricoReuniaoEncEdc))}
        End Function

        ''' <summary>The minutes as a report: the texts as parameters, the pupils' attendance as rows, the agenda as a sub-report.</summary>
        Public Function Imprime(opcoes As Input) As Telerik.Reporting.Report
            ' The meeting is read first because its class fills in for a missing PK_Turma. The
            ' course name, agenda and pupil list all depend on that class.
            Dim s As New TurmaServiceNovoLayout
            Dim reuniao = s.DaDadosReuniaoEncarregadoEducacao(opcoes.PK_ReuniaoEncarregadoEducacao)
            Dim pkTurma = If(opcoes.PK_Turma <> 0, opcoes.PK_Turma, reuniao.FK_Turma)
            ' Imprime passes "" as the class name, so GetDados always names the class from
            ' pkTurma. It passes True for both attendance and agenda, so both lists reach the
            ' report. The course name is looked up only when the option leaves it empty.
            Dim f = GetDados(opcoes.FolhaSeparada, If(opcoes.AnoLectivo = 0, "", opcoes.AnoLectivo & "/" & (opcoes.AnoLectivo + 1)), opcoes.NomePeriodo, reuniao.NumAta.ToString(),
                             "", If(String.IsNullOrEmpty(opcoes.NomeCurso), (New CurriculosService).DaNomeCursoDaTurma(pkTurma), opcoes.NomeCurso), reuniao.TextoAta, True, reuniao,
                             s.DaListaOrdemTrabalhoReuniaoEncEdc(opcoes.PK_ReuniaoEncarregadoEducacao), s.DaListaAlunosTurmaComHistoricoReunioesEncEdc(opcoes.PK_ReuniaoEncarregadoEducacao, pkTurma, opcoes.Aplicacao),
                             True, opcoes.OrdenarAlfabeticamente, opcoes.NumPautaProcesso, pkTurma, opcoes.ComDataImpressao)
            ' The document name falls back to "EB199" when NomeReduzido is empty.
            Dim rpt As New Telerik.Reporting.Report With {.Name = "EB199", .DocumentName = If(String.IsNullOrEmpty(opcoes.NomeReduzido), "EB199", opcoes.NomeReduzido)}
            If f Is Nothing Then Return rpt
            ' Each pair is a parameter name and the Formula value copied into it.
            For Each nv In New String()() {
                    New String() {"AnoLetivo", f.AnoLetivo}, New String() {"Periodo", f.Periodo}, New String() {"NumAta", f.NumAta}, New String() {"Turma", f.Turma},
                    New String() {"NomeCurso", f.NomeCurso}, New String() {"Data", f.Data}, New String() {"Hora", f.Hora}, New String() {"Local", f.Local},
                    New String() {"TextoAta", f.TextoAta}, New String() {"DataImpressao", f.DataImpressao}}
                rpt.ReportParameters(nv(0)).Value = nv(1)
            Next
            Dim alunos As New DataTable
            alunos.Columns.Add("Numero", GetType(Integer))
            alunos.Columns.Add("Aluno", GetType(String))
            alunos.Columns.Add("EncarregadoEducacao", GetType(String))
            alunos.Columns.Add("Presente", GetType(String))
            alunos.Columns.Add("Observacoes", GetType(String))
            ' Presente is printed as "Sim" or "Não". With NomeReduzidoAlunos set, the pupil's name
            ' is shortened before printing.
            For Each a In f.ListaAlunos
                alunos.Rows.Add(a.NumeroOrdemTurma, If(opcoes.NomeReduzidoAlunos, (New InovarProfissionalDAL.DAL.UtilService).DaNomeReduzido(a.NomeAluno), a.NomeAluno), a.NomeEncarregadoEducacao, If(a.Presente, "Sim", "Não"), a.Observacoes)
            Next
            rpt.DataSource = alunos
            ' The agenda sub-report is added only when there is at least one item, so the minutes
            ' print no empty agenda section.
            If f.ListaOrdemTrabalho.Count > 0 Then
                Dim ot As New DataTable
                ot.Columns.Add("Numero", GetType(Integer))
                ot.Columns.Add("Descricao", GetType(String))
                For Each o In f.ListaOrdemTrabalho
                    ot.Rows.Add(o.Numero, o.Descricao)
                Next
                Dim sub1 As New Telerik.Reporting.Report With {.Name = "OrdemTrabalho", .DocumentName = "Ordem de trabalhos", .DataSource = ot}
                rpt.Items.Add(New Telerik.Reporting.SubReport With {.Name = "OrdemTrabalho", .ReportSource = New Telerik.Reporting.InstanceReportSource With {.ReportDocument = sub1}})
            End If
            Return rpt
        End Function

    End Class

End Namespace
