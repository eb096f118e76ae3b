Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoSecundario

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The secondary class grade sheet (S03) of a term: one row per student with Num_Matricula,
        ''' Num_Processo, Nome, Averbamentos and, for each subject N of lDiscp, CFN (the term's
        ''' grade), CIFN (at the 3rd term, the internal final grade: the 3rd term's), FJN and FIN
        ''' (absences between the dates); the legends in LegendaNotas and Alineas.
        ''' </summary>
        Public Function ImprimirMapa003(idTurma As Integer, periodo As Integer, dataInicio As Date, dataTermo As Date, dataMaxSituacao As Date, lDiscp As List(Of DTODisciplinasTurma),
                                        numPautaTurmaProcesso As Boolean, anoLectivo As Integer, ordenarAlfabeticamente As Boolean, incluiSaidos As Boolean,
                                        formatoNome As FormatoNomeAluno, trancado As Boolean, comAverbamento As Boolean) As DataTable
            Dim o As New EnsinoBasico.Impressao.PautaTurma.Opcoes With {.PkTurma = idTurma, .Periodo = periodo, .Inicio = dataInicio, .Termo = dataTermo, .DataMax = dataMaxSituacao,
                .NumProcesso = numPautaTurmaProcesso, .Alfabetica = ordenarAlfabeticamente, .FormatoNome = formatoNome, .ComAverbamento = comAverbamento, .Trancado = trancado,
                .IncluiSaidos = True, .ComCF = periodo >= 3}
            ' The term sheet without alíneas: no AL columns are added and no averbamento query is
            ' run.
            Return S03Tabela(o, lDiscp, False)
        End Function

        ''' <summary>ImprimirMapa003 with the subjects' alíneas (ALN: the annotations of the student in the term).</summary>
        Public Function ImprimirMapa003L(idTurma As Integer, periodo As Integer, dataInicio As Date, dataTermo As Date, dataMaxSituacao As Date, lDiscp As List(Of DTODisciplinasTurma),
                                         numPautaTurmaProcesso As Boolean, anoLectivo As Integer, ordenarAlfabeticamente As Boolean, incluiSaidos As Boolean, comAverbamento As Boolean,
                                         formatoNome As FormatoNomeAluno, trancado As Boolean) As DataTable
            Dim o As New EnsinoBasico.Impressao.PautaTurma.Opcoes With {.PkTurma = idTurma, .Periodo = periodo, .Inicio = dataInicio, .Termo = dataTermo, .DataMax = dataMaxSituacao,
                .NumProcesso = numPautaTurmaProcesso, .Alfabetica = ordenarAlfabeticamente, .FormatoNome = formatoNome, .ComAverbamento = comAverbamento, .Trancado = trancado,
                .IncluiSaidos = True, .ComCF = periodo >= 3}
            ' Same options as ImprimirMapa003, but with AL columns filled from the class's
            ' averbamentos up to the term.
            Return S03Tabela(o, lDiscp, True)
        End Function

        ''' <summary>
        ''' Turns the rows of PautaTurma.Pauta into the S03 layout, renaming its per-subject
        ''' columns: its DiscN becomes CFN and its CFN becomes CIFN. N is the 1-based position of
        ''' the subject in lDiscp, so the caller's list order fixes the column numbering. This
        ''' method is also used by the semester sheet.
        ''' </summary>
        Friend Shared Function S03Tabela(o As EnsinoBasico.Impressao.PautaTurma.Opcoes, lDiscp As List(Of DTODisciplinasTurma), comAlineas As Boolean) As DataTable
            ' A Nothing list gives a sheet with the fixed columns only, still one row per student.
            Dim discs = If(lDiscp, New List(Of DTODisciplinasTurma))
            Dim pauta = EnsinoBasico.Impressao.PautaTurma.Pauta(o, discs)
            Dim dt As New DataTable("S03")
            ' Every column is a string; numbers are converted with CStr, and
            ' S03_CheckAndClearFaltasDatatable relies on this to blank the FI and FJ columns with
            ' "".
            For Each c In {"PK_Matricula", "Num_Matricula", "Num_Processo", "Nome", "Averbamentos", "Situacao", "LegendaNotas", "Alineas"}
                dt.Columns.Add(c, GetType(String))
            Next
            ' Columns are grouped per subject. For example, with 2 subjects, ComCF True and no
            ' alíneas, the sheet has 8 fixed columns followed by CF1, CIF1, FJ1, FI1, CF2, CIF2,
            ' FJ2, FI2, giving 16 columns in all.
            For ix = 1 To discs.Count
                dt.Columns.Add("CF" & ix, GetType(String))
                If o.ComCF Then dt.Columns.Add("CIF" & ix, GetType(String))
                If comAlineas Then dt.Columns.Add("AL" & ix, GetType(String))
                dt.Columns.Add("FJ" & ix, GetType(String))
                dt.Columns.Add("FI" & ix, GetType(String))
            Next
            Dim alineas As New Dictionary(Of String, String)
            ' One query for the whole class, not one per student. It gathers the distinct trimmed
            ' types per enrolment and subject for every term up to the current one. For example,
            ' type a in term 1 and type b in term 2 give both types joined by ", " on the term-2
            ' sheet. Blank types and rows without a subject are left out.
            If comAlineas Then
                For Each r As DataRow In Db.Q("SELECT a.fk_matricula, a.fk_disciplina, string_agg(DISTINCT trim(a.tipo), ', ') AS tipos FROM averbamento a JOIN matricula m ON m.pk_matricula = a.fk_matricula " &
                                              "WHERE m.fk_turma = @t AND a.periodo <= @p AND coalesce(trim(a.tipo), '') <> '' AND a.fk_disciplina IS NOT NULL GROUP BY a.fk_matricula, a.fk_disciplina",
                                              "t", o.PkTurma, "p", o.Periodo).Rows
                    ' The key is built by Chave here and again at the lookup with the same
                    ' argument order (enrolment, subject); both calls must stay in step or no
                    ' lookup matches.
                    alineas(EnsinoBasico.Impressao.PautaTurma.Chave(Db.I(r, "fk_matricula"), Db.I(r, "fk_disciplina"))) = Db.Str(r, "tipos")
                Next
            End If
            ' Rows are copied in the order Pauta returns them, so sorting and the choice of
            ' students come from the options alone.
            For Each p As DataRow In pauta.Rows
                Dim r = dt.NewRow()
                Dim mat = Db.I(p, "PK_Matricula")
                r("PK_Matricula") = CStr(mat)
                r("Num_Matricula") = CStr(Db.I(p, "Numero"))
                r("Num_Processo") = CStr(Db.I(p, "NumeroProcesso"))
                r("Nome") = Db.Str(p, "Nome")
                r("Averbamentos") = Db.Str(p, "Averbamento")
                r("Situacao") = Db.Str(p, "Situacao")
                r("LegendaNotas") = Db.Str(p, "LegendaNotas")
                r("Alineas") = Db.Str(p, "Alineas")
                For ix = 1 To discs.Count
                    r("CF" & ix) = Db.Str(p, "Disc" & ix)
                    If o.ComCF Then r("CIF" & ix) = Db.Str(p, "CF" & ix)
                    If comAlineas Then
                        ' The loop index is 1-based while the list index is 0-based, so subject N
                        ' is discs(N - 1).
                        Dim k = EnsinoBasico.Impressao.PautaTurma.Chave(mat, discs(ix - 1).FK_Disciplina)
                        ' A student with no alíneas in that subject gets "".
                        r("AL" & ix) = If(alineas.ContainsKey(k), alineas(k), "")
                    End If
                    r("FJ" & ix) = CStr(Db.I(p, "FJ" & ix))
                    r("FI" & ix) = CStr(Db.I(p, "FI" & ix))
                Next
                dt.Rows.Add(r)
            Next
            Return dt
        End Function

        ''' <summary>Empties the absence columns (FJN, FIN) of a sheet when the absences are not to be shown.</summary>
        Public Shared Sub S03_CheckAndClearFaltasDatatable(mostraFaltas As Boolean, dt As DataTable)
            If mostraFaltas OrElse dt Is Nothing Then Return
            ' Matches only names made of FI or FJ followed by digits. For example, FJ1 and FI12
            ' are cleared, but CF1, CIF1 and Alineas are not.
            Dim cols = dt.Columns.Cast(Of DataColumn)().Where(Function(c) System.Text.RegularExpressions.Regex.IsMatch(c.ColumnName, "^F[IJ][0-9]+$")).ToList()
            For Each r As DataRow In dt.Rows
                For Each c In cols
                    ' "" fits only string columns; typed columns get DBNull instead, because ""
                    ' cannot be stored in them.
                    r(c) = If(c.DataType Is GetType(String), CObj(""), DBNull.Value)
                Next
            Next
        End Sub

    End Class

End Namespace

Namespace InovarServices

    ''' <summary>The grade intervals of the statistics of the sheets (table intervalonotasestatistica), by level.</summary>
    Public NotInheritable Class IntervalosNotasEstatisticaService
        ''' <summary>
        ''' Only shared members are used, so no instance is ever needed.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Class Intervalo
            Public Property Inicio As Integer
            Public Property Fim As Integer
        End Class

        ''' <summary>The intervals of the secondary sheets of the given kind, in order.</summary>
        Public Shared Function GetConfigGraficosSecundario(tipo As Integer) As List(Of Intervalo)
            ' Intervals come back sorted by their configured order and then by start, as the
            ' statistics expect.
            Return Db.Q("SELECT inicio, fim FROM intervalonotasestatistica WHERE tipo = @t ORDER BY ordem, inicio", "t", tipo).Rows.Cast(Of DataRow)() _
                .Select(Function(r) New Intervalo With {.Inicio = Db.I(r, "inicio"), .Fim = Db.I(r, "fim")}).ToList()
        End Function
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class CurriculosService
        ''' <summary>The course's name as the sheets print it: its decree-law, then its name.</summary>
        Public Function DaNomeCurso(curso As InovarDal.DALENSINOBASICO.Curso) As String
            ' No course gives "", not an exception.
            If curso Is Nothing Then Return ""
            Dim dl = If(curso.DecretoLei, "").Trim()
            ' The decree-law is trimmed first, so a blank or whitespace-only value prints the name
            ' alone. For example, decree-law "X" and name "Y" give "X - Y".
            Return If(dl = "", If(curso.Nome, ""), dl & " - " & If(curso.Nome, ""))
        End Function
    End Class

End Namespace

Namespace InovarServices.Semestres.Relatorios

    ''' <summary>The secondary class grade sheet (S03) of an evaluation moment (schools organised in semesters).</summary>
    Public NotInheritable Class S03
        ''' <summary>
        ''' Only shared members are used, so no instance is ever needed.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared Function Listar(idTurma As Integer, lDiscp As List(Of DTODisciplinasTurma), numPautaTurmaProcesso As Boolean, anoLectivo As Integer, ordenarAlfabeticamente As Boolean,
                                      incluiSaidos As Boolean, formatoNome As FormatoNomeAluno, trancado As Boolean, comAverbamento As Boolean, comAlineas As Boolean,
                                      momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo) As DataTable
            ' Options start from EB013.Opcoes for the class and moment, and the caller's print
            ' choices are then applied on top.
            Dim o = EB013.Opcoes(idTurma, momento, False)
            o.NumProcesso = numPautaTurmaProcesso : o.Alfabetica = ordenarAlfabeticamente : o.FormatoNome = formatoNome
            o.ComAverbamento = comAverbamento : o.Trancado = trancado : o.IncluiSaidos = True
            ' With no moment there are no CIF columns. Otherwise the moment's classic period plays
            ' the role of the term number in ImprimirMapa003, so from period 3 onward the CIF
            ' columns appear.
            o.ComCF = momento IsNot Nothing AndAlso momento.PeriodoClassico >= 3
            ' The term builder is reused, so the semester sheet has the same column layout and
            ' alíneas handling as the term sheet.
            Return EnsinoSecundario.ImpressoesService.S03Tabela(o, lDiscp, comAlineas)
        End Function
    End Class

End Namespace
