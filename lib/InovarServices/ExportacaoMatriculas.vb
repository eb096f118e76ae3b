Imports i9.ExcelManager

Namespace InovarServices

    ''' <summary>
    ''' The enrolments of a school year exported to a workbook (EB198): one row per enrolment with
    ''' the student's personal data, identification, tax number, special needs, address and
    ''' contacts, class and teaching level; one sheet per level with separarPorNivelEnsino. The
    ''' students read are kept for the access log.
    ''' </summary>
    Public Class ExportacaoMatriculasService

        ''' <summary>
        ''' Holds one entry (student key, enrolment key) per enrolment read by Linhas; each call to
        ''' Linhas replaces the contents, so it reflects only the latest export run on this
        ''' instance.
        ''' </summary>
        Protected ReadOnly Consultados As New List(Of IdsAlunoMatricula)

        ''' <summary>
        ''' Returns a copy, so callers cannot alter the instance's list; it is empty until an export
        ''' has run.
        ''' </summary>
        Public Function DaPksAlunosConsultados() As List(Of IdsAlunoMatricula)
            Return Consultados.ToList()
        End Function

        ''' <summary>
        ''' One row per enrolment in a class of the school year, sorted by level, class, number in
        ''' the class and name (ORDER BY columns 3, 4, 5 and 7). The class text joins the year's
        ''' short name, or else its designation, to the class designation. Contacts join only the
        ''' non-empty phone, mobile and email with " / ".
        ''' </summary>
        Protected Function Linhas(anoLetivo As Integer) As DataTable
            Dim dt = Db.Q("SELECT m.pk_matricula, i.pk_identaluno, coalesce(ne.descricao, ne.designacao, '') AS nivel, trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS turma, " &
                          "coalesce(m.numeroordemturma, 0) AS numero, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, i.nascimento, " &
                          "coalesce(nullif(i.outrodocident, ''), i.bi::text, '') AS docident, coalesce(i.nfiscal::text, '') AS nif, coalesce(m.alunocomnee, false) AS nee, " &
                          "coalesce(i.residencia, '') AS morada, concat_ws(' / ', nullif(i.telefone1, ''), nullif(i.telemovel, ''), nullif(i.email, '')) AS contactos " &
                          "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                          "LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano LEFT JOIN nivelensino ne ON ne.pk_nivelensino = coalesce(t.fk_nivelensino, n.fk_nivelensino) " &
                          "WHERE t.anolectivo = @a ORDER BY 3, 4, 5, 7", "a", anoLetivo)
            ' Cleared first so that a second export on the same instance does not add to the
            ' students of the previous one.
            Consultados.Clear()
            Consultados.AddRange(dt.Rows.Cast(Of DataRow)().Select(Function(r) New IdsAlunoMatricula(Db.I(r, "pk_identaluno"), Db.I(r, "pk_matricula"))))
            Return dt
        End Function

        ''' <summary>
        ''' One title per value of Valores, in the same order (eleven each); changing one list means
        ''' changing the other.
        ''' </summary>
        Protected Shared ReadOnly Titulos As String() = {"Nível de ensino", "Turma", "N.º", "Processo", "Nome", "Data nascimento", "Doc. Ident", "NIF", "NEE", "Morada", "Contactos"}

        ''' <summary>
        ''' The date of birth is written as dd-MM-yyyy, or "" when null, and the special-needs flag
        ''' is written as "Sim" or "Não".
        ''' </summary>
        Protected Shared Function Valores(r As DataRow) As Object()
            Return {Db.Str(r, "nivel"), Db.Str(r, "turma"), Db.I(r, "numero"), Db.I(r, "processo"), Db.Str(r, "nome"),
                    If(Db.DN(r, "nascimento").HasValue, Db.D(r, "nascimento").ToString("dd-MM-yyyy"), ""), Db.Str(r, "docident"), Db.Str(r, "nif"),
                    If(Db.B(r, "nee"), "Sim", "Não"), Db.Str(r, "morada"), Db.Str(r, "contactos")}
        End Function

        ''' <summary>
        ''' With separarPorNivelEnsino there is one group per level name, and rows with no level go
        ''' under "Sem nível". Otherwise there is a single group, "Matrículas". GroupBy keeps the
        ''' query's row order inside each group and orders the groups by their first row.
        ''' </summary>
        Protected Shared Function PorFolha(dt As DataTable, separarPorNivelEnsino As Boolean) As IEnumerable(Of IGrouping(Of String, DataRow))
            Return dt.Rows.Cast(Of DataRow)().GroupBy(Function(r) If(separarPorNivelEnsino, If(Db.Str(r, "nivel") = "", "Sem nível", Db.Str(r, "nivel")), "Matrículas"))
        End Function

        ''' <summary>The formatted workbook: a heading row on each sheet, fixed on top.</summary>
        Public Function ExportToExcel(anoLetivo As Integer, separarPorNivelEnsino As Boolean, semFormatacao As Boolean) As PrettyXLSX
            Dim dt = Linhas(anoLetivo)
            Dim x As New PrettyXLSX
            Dim folhas = PorFolha(dt, separarPorNivelEnsino).ToList()
            ' No enrolments means no groups, so a sheet with only the heading row is added to keep
            ' the workbook from being empty.
            If folhas.Count = 0 Then x.AddShet({Titulos.Select(Function(t) New PrettyXLSX.Cell(t, 1, 22)).ToArray()}, "Matrículas", 18, 1)
            For Each f In folhas
                Dim rows As New List(Of PrettyXLSX.Cell()) From {Titulos.Select(Function(t) New PrettyXLSX.Cell(t, 1, 22)).ToArray()}
                rows.AddRange(f.Select(Function(r) Valores(r).Select(Function(v) New PrettyXLSX.Cell(v)).ToArray()))
                x.AddShet(rows, f.Key, 18, 1)
            Next
            Return x
        End Function

    End Class

    ''' <summary>The same export without formatting: plain rows, given as a stream.</summary>
    Public Class ExportacaoMatriculasService2
        Inherits ExportacaoMatriculasService

        ''' <summary>
        ''' Takes the same rows and sheets as the base export, but the cells get no formatting
        ''' arguments, and the workbook is returned as a new MemoryStream positioned at its start.
        ''' </summary>
        Public Overloads Function ExportToExcel(anoLetivo As Integer, separarPorNivelEnsino As Boolean, semFormatacao As Boolean) As IO.Stream
            Dim dt = Linhas(anoLetivo)
            Using x As New PrettyXLSX
                Dim folhas = PorFolha(dt, separarPorNivelEnsino).ToList()
                If folhas.Count = 0 Then x.AddShet({Titulos.Select(Function(t) New PrettyXLSX.Cell(t)).ToArray()}, "Matrículas", 0, 0)
                For Each f In folhas
                    Dim rows As New List(Of PrettyXLSX.Cell()) From {Titulos.Select(Function(t) New PrettyXLSX.Cell(t)).ToArray()}
                    rows.AddRange(f.Select(Function(r) Valores(r).Select(Function(v) New PrettyXLSX.Cell(v)).ToArray()))
                    x.AddShet(rows, f.Key, 0, 0)
                Next
                ' The bytes are copied out before the Using block disposes the workbook, so the
                ' returned stream does not depend on x.
                Return New IO.MemoryStream(x.AsByteArray)
            End Using
        End Function

    End Class

End Namespace
