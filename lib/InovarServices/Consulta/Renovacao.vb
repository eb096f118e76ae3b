Imports InovarMais.Core.Shared

Namespace InovarServices.Consulta

    ''' <summary>An enrolment renewal document made for a student (table logrenovacaomatricula).</summary>
    Public Class LogRenovacaoMatricula
        Public Property PK_LogRenovacaoMatricula As Integer
        Public Property FK_Aluno As Integer
        Public Property FK_Matricula As Integer
        Public Property Codigo As String = ""
        Public Property CreatedOn As Date
        Public Property Ficheiro As Byte()
    End Class

    ''' <summary>The enrolment renewal documents of the students.</summary>
    Public Class RenovacaoServiceNew

        ''' <summary>The renewal documents of a student, newest first.</summary>
        Public Function GetLogSubmissoes(fkAluno As Integer) As List(Of LogRenovacaoMatricula)
            Return Db.Q("SELECT pk_logrenovacaomatricula, fk_aluno, coalesce(fk_matricula, 0) AS fk_matricula, codigo, createdon, ficheiro FROM logrenovacaomatricula " &
                        "WHERE fk_aluno = @a ORDER BY createdon DESC, pk_logrenovacaomatricula DESC", "a", fkAluno).Rows.Cast(Of DataRow)() _
                .Select(Function(r) New LogRenovacaoMatricula With {.PK_LogRenovacaoMatricula = Db.I(r, "pk_logrenovacaomatricula"), .FK_Aluno = Db.I(r, "fk_aluno"),
                                                                   .FK_Matricula = Db.I(r, "fk_matricula"), .Codigo = Db.Str(r, "codigo"), .CreatedOn = Db.D(r, "createdon"),
                                                                   .Ficheiro = Db.Bytes(r, "ficheiro")}).ToList()
        End Function

    End Class

    ''' <summary>Makes the enrolment renewal document of a student.</summary>
    Public Class GeradorRenovacao

        ''' <summary>
        ''' Makes the renewal document of the enrolment given (the student's identification, his
        ''' class and school year now, the school year of the renewal and his guardian) as a PDF and
        ''' keeps it with its code; nothing when the enrolment does not exist.
        ''' </summary>
        Public Sub CorregeParaAluno(fkMatricula As Integer)
            Dim dt = Db.Q("SELECT m.fk_aluno, coalesce(i.nome, '') AS nome, coalesce(i.numeroprocesso, 0) AS processo, i.nascimento, coalesce(t.anolectivo, 0) AS ano, t.pk_turma, " &
                          "coalesce(e.nome, '') AS encarregado FROM matricula m JOIN identaluno i ON i.pk_identaluno = m.fk_aluno LEFT JOIN turma t ON t.pk_turma = m.fk_turma " &
                          "LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao WHERE m.pk_matricula = @m", "m", fkMatricula)
            If dt.Rows.Count = 0 Then Return
            Dim r = dt.Rows(0)
            Dim ano = Db.I(r, "ano")
            Dim codigo = "RM" & (ano + 1) & "-" & Db.I(r, "processo") & "-" & Date.Now.ToString("yyyyMMddHHmmss")
            Dim rpt As New Telerik.Reporting.Report() With {.Name = codigo, .DocumentName = "Renovação de matrícula " & (ano + 1) & "/" & (ano + 2)}
            Dim par = Sub(nome As String, valor As String) rpt.ReportParameters.Add(nome, Telerik.Reporting.ReportParameterType.String, valor)
            par("Codigo", codigo)
            par("Aluno", Db.Str(r, "nome"))
            par("Processo", CStr(Db.I(r, "processo")))
            par("DataNascimento", If(Db.DN(r, "nascimento").HasValue, Db.D(r, "nascimento").ToString("dd-MM-yyyy"), ""))
            par("TurmaAtual", If(IsDBNull(r("pk_turma")), "", New EnsinoBasico.TurmaService().DaNomeTurmaComAno(Db.I(r, "pk_turma"), True)))
            par("AnoLetivoAtual", ano & "/" & (ano + 1))
            par("AnoLetivoRenovacao", (ano + 1) & "/" & (ano + 2))
            par("EncarregadoEducacao", Db.Str(r, "encarregado"))
            Dim pdf = EnsinoBasico.Impressao.RelatorioTelerik.Exporta(rpt, DownloadContentType.PDF)
            Db.X("INSERT INTO logrenovacaomatricula (fk_aluno, fk_matricula, codigo, createdon, ficheiro) VALUES (@a, @m, @c, @d, @f)",
                 "a", Db.I(r, "fk_aluno"), "m", fkMatricula, "c", codigo, "d", Date.Now, "f", pdf)
        End Sub

    End Class

End Namespace
