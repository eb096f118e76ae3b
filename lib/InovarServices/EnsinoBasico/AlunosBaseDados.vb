Imports InovarMais.Core.Extensions
Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    Partial Public Class AlunoService

        ''' <summary>The students of a class (@t); telefoneEE is the guardian's phone column(s) of the database read.</summary>
        Private Shared Function SqlBaseDadosAlunos(telefoneEE As String) As String
            ' The two databases share this query and differ only in the guardian's phone
            ' expression, which the caller splices in as SQL over alias e. The left joins keep an
            ' enrolment whose student or guardian row is missing, with empty text or 0 in place of
            ' nulls. Only nascimento is not coalesced, and it comes out already formatted as
            ' DD-MM-YYYY.
            Return "SELECT coalesce(m.numeroordemturma, 0) AS numero, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, " &
            "to_char(i.nascimento, 'DD-MM-YYYY') AS nascimento, coalesce(i.sexo, '') AS sexo, coalesce(i.nfiscal::text, '') AS nif, coalesce(i.residencia, '') AS morada, " &
            "coalesce(i.telemovel, '') AS telemovel, coalesce(i.email, '') AS email, coalesce(e.nome, '') AS ee, " & telefoneEE & " AS telefoneee, " &
            "coalesce(e.email, '') AS emailee FROM matricula m LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
            "LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, i.nome"
        End Function

        ''' <summary>
        ''' The students of the classes given, one row each (class, number, process, name, birth date, sex, tax number,
        ''' address, contacts and guardian), as an Excel workbook (xlsx); the professional classes are read from their database.
        ''' </summary>
        Public Shared Function GetByteListaAlunos(turmas As List(Of DTOTurmas)) As Byte()
            Dim dt As New DataTable("Alunos")
            ' The order of these headers must match the order of the values passed to dt.Rows.Add
            ' below. Every column is String, so numbers reach the workbook as text.
            For Each c In {"Turma", "Número", "Processo", "Nome", "Data de nascimento", "Sexo", "NIF", "Morada", "Telemóvel", "Email",
                           "Encarregado de educação", "Telefone do EE", "Email do EE"}
                dt.Columns.Add(c, GetType(String))
            Next
            ' A Nothing list gives a workbook with only the header row.
            For Each t In If(turmas, New List(Of DTOTurmas))
                ' Professional classes are read through PQ and use only e.telefone. The others
                ' prefer the guardian's mobile and fall back to the landline when the mobile is
                ' empty or null.
                Dim alunos = If(DadosExtraTurmaFactory.EProfissional(t.AppItem_),
                                InovarProfissionalDAL.DAL.DbProfissional.PQ(SqlBaseDadosAlunos("coalesce(e.telefone, '')"), "t", t.PK_Turma),
                                Db.Q(SqlBaseDadosAlunos("coalesce(nullif(e.telemovel, ''), e.telefone, '')"), "t", t.PK_Turma))
                ' For example, year "9º" and class "A" give "9º A"; an empty year gives just the
                ' class name.
                Dim nomeTurma = If(String.IsNullOrEmpty(t.NomeAnoEscolarFinal), t.NomeTurma, (t.NomeAnoEscolarFinal & " " & t.NomeTurma).Trim())
                For Each r As DataRow In alunos.Rows
                    ' A student with no class or process number shows "0", because the query turns
                    ' nulls into 0.
                    dt.Rows.Add(nomeTurma, Db.I(r, "numero").ToString(), Db.I(r, "processo").ToString(), Db.Str(r, "nome"), Db.Str(r, "nascimento"), Db.Str(r, "sexo"),
                                Db.Str(r, "nif"), Db.Str(r, "morada"), Db.Str(r, "telemovel"), Db.Str(r, "email"), Db.Str(r, "ee"), Db.Str(r, "telefoneee"), Db.Str(r, "emailee"))
                Next
            Next
            Return dt.ExportToNewXLSXByteArrayExcel(False, "Alunos")
        End Function

    End Class

End Namespace
