Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The class photo list (EB019): the students of a class six to a row, with number, name, situation and photograph.</summary>
    Public Class EB019

        Private ReadOnly _idsAlunos As New List(Of Integer)

        ''' <summary>The students whose data the last Listar read.</summary>
        Public ReadOnly Property DaIdsAlunosConsultados As List(Of Integer)
            Get
                Return _idsAlunos.Distinct().ToList()
            End Get
        End Property

        ''' <summary>
        ''' The students of the class, six per row: Foto_n (the latest photograph, a blank when
        ''' none), NomeAluno_n, NumAluno_n (the process number with numeroProcesso, else the number
        ''' in the class; in the professional courses the class number is always used) and
        ''' SituacaoAluno_n. They go in the order of the class, or by name with alfabetica.
        ''' </summary>
        Public Function Listar(idTurma As Integer, numeroProcesso As Boolean, alfabetica As Boolean, profissional As Boolean) As DataTable
            Dim dt As New DataTable("EB019")
            For k = 1 To 6
                dt.Columns.Add("Foto_" & k, GetType(System.Drawing.Image))
                dt.Columns.Add("NomeAluno_" & k, GetType(String))
                dt.Columns.Add("NumAluno_" & k, GetType(Integer))
                dt.Columns.Add("SituacaoAluno_" & k, GetType(String))
            Next
            Dim alunos = Db.Q("SELECT m.fk_aluno, coalesce(m.numeroordemturma, 0) AS numeroordemturma, coalesce(a.numeroprocesso, 0) AS numeroprocesso, coalesce(a.nome, '') AS nome, " &
                              "coalesce(s.descricao, '') AS situacao FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno " &
                              "LEFT JOIN situacaodamatricula s ON s.pk_situacaodamatricula = m.fk_situacaodamatricula WHERE m.fk_turma = @t " &
                              "ORDER BY " & If(alfabetica, "a.nome, m.numeroordemturma", "m.numeroordemturma, a.nome"), "t", idTurma).Rows.Cast(Of DataRow)().ToList()
            _idsAlunos.Clear()
            Dim fotos As New InovarServices.EnsinoBasico.AlunoService
            Dim row As DataRow = Nothing
            For idx = 0 To alunos.Count - 1
                Dim a = alunos(idx)
                Dim k = idx Mod 6 + 1
                If k = 1 Then
                    row = dt.NewRow()
                    dt.Rows.Add(row)
                End If
                Dim idAluno = Db.I(a, "fk_aluno")
                _idsAlunos.Add(idAluno)
                row("Foto_" & k) = Imagem(fotos.DaFoto(idAluno))
                row("NomeAluno_" & k) = Db.Str(a, "nome")
                row("NumAluno_" & k) = If(numeroProcesso AndAlso Not profissional, Db.I(a, "numeroprocesso"), Db.I(a, "numeroordemturma"))
                row("SituacaoAluno_" & k) = Db.Str(a, "situacao")
            Next
            Return dt
        End Function

        Private Shared Function Imagem(bytes As Byte()) As System.Drawing.Image
            If bytes IsNot Nothing AndAlso bytes.Length > 0 Then
                Try
                    Using ms As New IO.MemoryStream(bytes)
                        Return New System.Drawing.Bitmap(System.Drawing.Image.FromStream(ms))
                    End Using
                Catch ex As ArgumentException
                End Try
            End If
            Dim b As New System.Drawing.Bitmap(90, 120)
            Using g = System.Drawing.Graphics.FromImage(b)
                g.Clear(System.Drawing.Color.White)
                g.DrawRectangle(System.Drawing.Pens.Gray, 0, 0, 89, 119)
            End Using
            Return b
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoSecundario.Impressao

    ''' <summary>The request to cancel a student's enrolment (EB020).</summary>
    Public Class EB020

        ''' <summary>
        ''' The request of the student's enrolment, addressed to the head of the school's management
        ''' body (tipoOrgaoGestao), as a document of the format given: the school, the report's id,
        ''' the school year, the student (name, process number, class and year), the request, a
        ''' field for the reason when incluirMotivo (filled with motivo when given), the place and
        ''' date (dataExtenso), the guardian's signature line when comEncarregado, and the decision
        ''' field (despacho) when comDespacho; the user and time of the print close it.
        ''' </summary>
        Public Function GetReportEnsinoRegular(idAluno As Integer, idMatricula As Integer, tipo As InovarDal.Tipo, idTurma As Integer, incluirMotivo As Boolean, anoLetivo As Integer,
                                               tipoOrgaoGestao As String, nomeEscola As String, idRelatorio As String, local As String, dataExtenso As String, utilizador As String,
                                               dataImpressao As Date, motivo As String, formato As InovarMais.Core.Shared.DownloadContentType, comEncarregado As Boolean, comDespacho As Boolean) As Byte()
            Dim ts As New InovarServices.EnsinoBasico.TurmaService
            Dim aluno = Db.Q("SELECT coalesce(a.nome, '') AS nome, coalesce(a.numeroprocesso, 0) AS numeroprocesso, coalesce(e.nome, '') AS ee " &
                             "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao " &
                             "WHERE m.pk_matricula = @m AND m.fk_aluno = @a", "m", idMatricula, "a", idAluno)
            Dim nome = If(aluno.Rows.Count = 0, InovarServices.EnsinoBasico.AlunoService.GetNomeAluno(idAluno), Db.Str(aluno.Rows(0), "nome"))
            Dim processo = If(aluno.Rows.Count = 0, 0, Db.I(aluno.Rows(0), "numeroprocesso"))
            Dim ee = If(aluno.Rows.Count = 0, "", Db.Str(aluno.Rows(0), "ee"))

            Dim r = InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Novo("EB020", "Pedido de Anulação de Matrícula")
            InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Campo(r, "Escola", nomeEscola)
            InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Campo(r, "IDRelatorio", idRelatorio)
            InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Campo(r, "AnoLetivo", anoLetivo & "/" & (anoLetivo + 1))
            InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Campo(r, "Destinatario", "Exmo(a). Sr(a). Presidente do(a) " & tipoOrgaoGestao)
            InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Campo(r, "Ensino", tipo.ToString())
            InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Campo(r, "Aluno", nome)
            InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Campo(r, "Processo", processo)
            InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Campo(r, "Turma", ts.DaDesignacaoTurma(idTurma))
            InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Campo(r, "Ano", ts.DaNomeAnoTurma(idTurma))
            InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Campo(r, "Pedido", "Vem requerer a anulação da matrícula do(a) aluno(a) acima identificado(a).")
            If incluirMotivo Then InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Campo(r, "Motivo", If(motivo, ""))
            InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Campo(r, "LocalData", local & ", " & dataExtenso)
            If comEncarregado Then InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Campo(r, "EncarregadoEducacao", ee)
            If comDespacho Then InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Campo(r, "Despacho", "")
            InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Campo(r, "Impresso", utilizador & " " & dataImpressao.ToString("dd-MM-yyyy HH:mm"))
            Return InovarServices.EnsinoBasico.Impressao.RelatorioTelerik.Exporta(r, formato)
        End Function

    End Class

End Namespace
