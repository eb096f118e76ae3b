Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>Class grade sheet of a term with justified and unjustified absences (EB013).</summary>
    Partial Public Class EB013

        ''' <summary>
        ''' Term sheet: PautaTurma.Pauta builds the table from the options and subjects, then
        ''' Colunas reshapes it, so callers get NumOrdem and no LegendaNotas or Alineas columns.
        ''' </summary>
        Public Function Listar(pkTurma As Integer, periodo As Integer, dataInicio As Date, dataTermo As Date, dataMaxSituacao As Date, lDisciplinas As IEnumerable,
                               numPautaTurmaProcesso As Boolean, anoLetivo As Integer, ordenarAlfabeticamente As Boolean, formatoNome As FormatoNomeAluno,
                               comAverbamento As Boolean, mostraCF As Boolean) As DataTable
            ' ComCF needs both the flag and a third or later term. With mostraCF True, term 2
            ' gives no final grades and term 3 gives them.
            Return Colunas(PautaTurma.Pauta(New PautaTurma.Opcoes With {.PkTurma = pkTurma, .Periodo = periodo, .Inicio = dataInicio, .Termo = dataTermo, .DataMax = dataMaxSituacao,
                                 .NumProcesso = numPautaTurmaProcesso, .Alfabetica = ordenarAlfabeticamente, .FormatoNome = formatoNome, .ComAverbamento = comAverbamento,
                                 .ComCF = mostraCF AndAlso periodo >= 3}, lDisciplinas))
        End Function

        ' The EB013 sheet's own columns: the student's number in the sheet as NumOrdem, and its legends only as
        ' LegendaNota and LegendaAlinea (EB202 renames these three to its own names).
        Friend Shared Function Colunas(dt As DataTable) As DataTable
            ' Adding NumOrdem a second time raises DuplicateNameException, so each table goes
            ' through Colunas once. The Pauta output must carry a Numero column for the copy
            ' below.
            dt.Columns.Add("NumOrdem", GetType(Integer))
            ' Copies Numero into NumOrdem row by row. A DBNull Numero stays DBNull, and other
            ' values are converted to Integer on assignment.
            For Each r As DataRow In dt.Rows
                r("NumOrdem") = r("Numero")
            Next
            ' Remove throws ArgumentException when the column is missing, so the table must come
            ' from PautaTurma.Pauta with both legend columns present.
            dt.Columns.Remove("LegendaNotas")
            dt.Columns.Remove("Alineas")
            Return dt
        End Function

        ''' <summary>
        ''' Positive/negative statistics of a sheet; the levels counted are the grades of
        ''' lNiveis (DTOTipoAvaliacao or text), or the grades found. With mencoesAgregadas the
        ''' levels are counted by the first letter of the mention.
        ''' </summary>
        Public Shared Function GetEstatisticaAndFillDictionary(dt As DataTable, lDisciplinas As IEnumerable, mostraCF As Boolean, Optional mencoesAgregadas As Boolean = False, Optional lNiveis As IEnumerable = Nothing) As EstatisticaPauta
            ' Collects the levels as text before they reach PautaTurma.Estatistica; nothing is
            ' added when lNiveis is Nothing.
            Dim niveis As New List(Of String)
            If lNiveis IsNot Nothing Then
                For Each n In lNiveis
                    ' DTOTipoAvaliacao items give their trimmed Valor, other items are converted
                    ' with CStr untrimmed, and Nothing items are skipped.
                    If TypeOf n Is DTOTipoAvaliacao Then niveis.Add(DirectCast(n, DTOTipoAvaliacao).Valor.Trim()) Else If n IsNot Nothing Then niveis.Add(CStr(n))
                Next
            End If
            ' Keeps one entry per first letter: "Bom", "B+" and "Suficiente" become "B" and "S".
            ' Empty texts stay empty until the filter below.
            If mencoesAgregadas Then niveis = niveis.Select(Function(x) If(x.Length > 0, x.Substring(0, 1), x)).Distinct().ToList()
            ' Empty texts are dropped here. An empty list therefore reaches Estatistica as an
            ' empty sequence, never as Nothing, unlike EB031's version, which passes Nothing.
            Return PautaTurma.Estatistica(dt, lDisciplinas, mostraCF, niveis.Where(Function(x) x <> ""))
        End Function

    End Class

    ''' <summary>EB013 with the total absences.</summary>
    Partial Public Class EB013_ComFaltasTotais
        Inherits EB013
    End Class

    ''' <summary>Interim class grade sheet (EB013A): grades of the interim evaluation, absences up to the interim date.</summary>
    Partial Public Class EB013A

        Public Function Listar(pkTurma As Integer, periodo As Integer, lDisciplinas As IEnumerable, numPautaTurmaProcesso As Boolean, totalAulasFaltasPorPeriodo As Boolean,
                               anoLetivo As Integer, listaDatasIntercalares As List(Of Date), ordenarAlfabeticamente As Boolean, mostraCF As Boolean) As DataTable
            ' BuildDatasPeriodos gives the start, end and situation limit of the interim window
            ' from the term, the interim dates and totalAulasFaltasPorPeriodo.
            Dim d = Helper.BuildDatasPeriodos(periodo, listaDatasIntercalares, totalAulasFaltasPorPeriodo)
            ' Intercalar switches Pauta to the interim evaluation. FormatoNome and ComAverbamento
            ' keep the Opcoes defaults, and no Colunas pass runs, so the legend columns remain.
            Return PautaTurma.Pauta(New PautaTurma.Opcoes With {.PkTurma = pkTurma, .Periodo = periodo, .Intercalar = True, .Inicio = d.DataInicio, .Termo = d.DataTermo, .DataMax = d.DataMaxSituacaoEF,
                                 .NumProcesso = numPautaTurmaProcesso, .Alfabetica = ordenarAlfabeticamente, .ComCF = mostraCF AndAlso periodo >= 3}, lDisciplinas)
        End Function

    End Class

    ''' <summary>EB013A with the total absences.</summary>
    Partial Public Class EB013A_ComFaltasTotais

        Public Function Listar(pkTurma As Integer, periodo As Integer, lDisciplinas As IEnumerable, numPautaTurmaProcesso As Boolean, totalAulasFaltasPorPeriodo As Boolean,
                               anoLetivo As Integer, listaDatasIntercalares As List(Of Date), ordenarAlfabeticamente As Boolean, comFaltasTotais As Boolean, mostraCF As Boolean) As DataTable
            ' Delegates to a new EB013A, so for the same arguments both sheets return the same
            ' table.
            Return New EB013A().Listar(pkTurma, periodo, lDisciplinas, numPautaTurmaProcesso, totalAulasFaltasPorPeriodo, anoLetivo, listaDatasIntercalares, ordenarAlfabeticamente, mostraCF)
        End Function

    End Class

    ''' <summary>Attendance grade sheet of a class (EB031).</summary>
    Partial Public Class EB031

        ''' <summary>
        ''' The sheet of a term. Absences count from dataInicio (the term's or the year's
        ''' start); incluiSaidos keeps the students who left the class (their grades "--"
        ''' when trancado); comNotasInternas adds the final (3rd term) grades.
        ''' </summary>
        Public Function Listar(pkTurma As Integer, periodo As Integer, dataInicioPeriodo As Date, dataInicio As Date, dataTermo As Date, dataMaxSituacao As Date,
                               lDisciplinas As IEnumerable, numPautaTurmaProcesso As Boolean, anoLetivo As Integer, ordenarAlfabeticamente As Boolean, trancado As Boolean,
                               acores As Boolean, incluiSaidos As Boolean, formatoNome As FormatoNomeAluno, comAverbamento As Boolean, Optional comNotasInternas As Boolean = False) As DataTable
            ' Unlike EB013, ComCF turns on either by request or from the third term, so term 3
            ' with comNotasInternas False still shows final grades. Trancado also forces the
            ' students who left into the sheet. The table then gains the PositivaN columns.
            Return Positivas(PautaTurma.Pauta(New PautaTurma.Opcoes With {.PkTurma = pkTurma, .Periodo = periodo, .Inicio = dataInicio, .Termo = dataTermo, .DataMax = dataMaxSituacao,
                                 .NumProcesso = numPautaTurmaProcesso, .Alfabetica = ordenarAlfabeticamente, .FormatoNome = formatoNome, .ComAverbamento = comAverbamento,
                                 .Trancado = trancado, .IncluiSaidos = incluiSaidos OrElse trancado, .ComCF = comNotasInternas OrElse periodo >= 3}, lDisciplinas))
        End Function

        ' PositivaN of the sheet: 1 when the final grade CFN of the subject N is positive, 0 when negative, empty when there is none
        ' (EB202 and EB031_Ex count the non-numeric grades by it).
        Friend Shared Function Positivas(dt As DataTable) As DataTable
            ' Subjects are numbered from 1. The loop walks CF1, CF2 and so on and stops at the
            ' first missing number, so with CF1, CF2 and CF4 only Positiva1 and Positiva2 are
            ' added.
            Dim n = 1
            While dt.Columns.Contains("CF" & n)
                ' The column is added before its rows are filled; calling Positivas again on the
                ' same table raises DuplicateNameException.
                dt.Columns.Add("Positiva" & n, GetType(Integer))
                For Each r As DataRow In dt.Rows
                    ' A DBNull grade is passed as "", and PautaTurma.Positiva decides from the
                    ' text whether there is a verdict.
                    Dim p = PautaTurma.Positiva(If(IsDBNull(r("CF" & n)), "", CStr(r("CF" & n))))
                    ' With no verdict the cell is left DBNull, so readers of PositivaN can tell a
                    ' missing grade from a negative one (0).
                    If p.HasValue Then r("Positiva" & n) = If(p.Value, 1, 0)
                Next
                n += 1
            End While
            Return dt
        End Function

        Public Shared Function GetEstatisticaAndFillDictionary(dt As DataTable, lDisciplinas As IEnumerable, mostraCF As Boolean) As EstatisticaPauta
            ' Passes Nothing as the levels, whereas EB013's version always passes a sequence,
            ' possibly empty; how Estatistica treats each case is up to it.
            Return PautaTurma.Estatistica(dt, lDisciplinas, mostraCF, Nothing)
        End Function

    End Class

    ''' <summary>EB031 with the total absences in the first column.</summary>
    Partial Public Class EB031_ComFaltasTotais
        Inherits EB031
    End Class

    ''' <summary>Interim attendance grade sheet (EB031A).</summary>
    Partial Public Class EB031A

        Public Function Listar(pkTurma As Integer, periodo As Integer, lDisciplinas As IEnumerable, numPautaTurmaProcesso As Boolean, totalAulasFaltasPorPeriodo As Boolean,
                               anoLetivo As Integer, listaDatasIntercalares As List(Of Date), ordenarAlfabeticamente As Boolean, trancado As Boolean,
                               formatoNome As FormatoNomeAluno, comAverbamentos As Boolean) As DataTable
            ' Same date window as EB013A.Listar, built from the term, the interim dates and
            ' totalAulasFaltasPorPeriodo.
            Dim d = Helper.BuildDatasPeriodos(periodo, listaDatasIntercalares, totalAulasFaltasPorPeriodo)
            ' Unlike EB031.Listar, IncluiSaidos is not derived from trancado here, and ComCF stays
            ' at its default. No Positivas pass runs.
            Return PautaTurma.Pauta(New PautaTurma.Opcoes With {.PkTurma = pkTurma, .Periodo = periodo, .Intercalar = True, .Inicio = d.DataInicio, .Termo = d.DataTermo, .DataMax = d.DataMaxSituacaoEF,
                                 .NumProcesso = numPautaTurmaProcesso, .Alfabetica = ordenarAlfabeticamente, .Trancado = trancado, .FormatoNome = formatoNome,
                                 .ComAverbamento = comAverbamentos}, lDisciplinas)
        End Function

    End Class

    ''' <summary>EB031A with the total absences.</summary>
    Partial Public Class EB031A_ComFaltasTotais
        Inherits EB031A
    End Class

End Namespace

Namespace InovarServices.Semestres.Relatorios

    ''' <summary>The class grade sheets (EB013, EB013A) of schools organised in semesters: limits and grades of an evaluation moment.</summary>
    Partial Public Class EB013

        ''' <summary>
        ''' Shared by the semester sheets of EB013 and EB031: it turns an evaluation moment into
        ''' PautaTurma options, and callers set the display flags afterwards.
        ''' </summary>
        Friend Shared Function Opcoes(pkTurma As Integer, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, intercalar As Boolean) As EnsinoBasico.Impressao.PautaTurma.Opcoes
            Dim o As New EnsinoBasico.Impressao.PautaTurma.Opcoes With {.PkTurma = pkTurma, .Intercalar = intercalar}
            ' With no moment, only PkTurma and Intercalar are set; the period and dates keep the
            ' Opcoes defaults.
            If momento IsNot Nothing Then
                o.IdMomento = momento.Id
                ' PeriodoClassico maps the moment onto the term number that Pauta works with.
                o.Periodo = momento.PeriodoClassico
                o.Inicio = momento.Inicio
                ' A moment without an end, or with Fim at Date.MinValue, is open-ended: Termo
                ' becomes Date.MaxValue, so the window has no upper limit.
                o.Termo = If(momento.TemDataFim AndAlso momento.Fim > Date.MinValue, momento.Fim, Date.MaxValue)
                ' The situation limit follows the end of the moment, including Date.MaxValue for
                ' open moments.
                o.DataMax = o.Termo
            End If
            Return o
        End Function

        Public Shared Function Listar(pkTurma As Integer, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, lDisciplinas As IEnumerable, numPautaTurmaProcesso As Boolean,
                                      anoLetivo As Integer, ordenarAlfabeticamente As Boolean, formatoNome As FormatoNomeAluno, comAverbamento As Boolean,
                                      mostraCF As Boolean, comFaltasTotais As Boolean) As DataTable
            ' Builds regular (not interim) options, then applies the flags. ComCF follows mostraCF
            ' alone, with none of the term check used by the term-based EB013.Listar.
            Dim o = Opcoes(pkTurma, momento, False)
            o.NumProcesso = numPautaTurmaProcesso : o.Alfabetica = ordenarAlfabeticamente : o.FormatoNome = formatoNome
            o.ComAverbamento = comAverbamento : o.ComCF = mostraCF
            ' Applies the same Colunas reshaping as the term sheet, so both produce the same
            ' columns.
            Return EnsinoBasico.Impressao.EB013.Colunas(EnsinoBasico.Impressao.PautaTurma.Pauta(o, lDisciplinas))
        End Function

        ''' <summary>The interim sheet of an interim moment.</summary>
        Public Shared Function ListarA(pkTurma As Integer, lDisciplinas As IEnumerable, numPautaTurmaProcesso As Boolean, anoLetivo As Integer, ordenarAlfabeticamente As Boolean,
                                       mostraCF As Boolean, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, comFaltasTotais As Boolean, incluiSaidos As Boolean) As DataTable
            ' Builds interim options and passes incluiSaidos straight through. The table keeps its
            ' legend columns because no Colunas pass runs.
            Dim o = Opcoes(pkTurma, momento, True)
            o.NumProcesso = numPautaTurmaProcesso : o.Alfabetica = ordenarAlfabeticamente : o.ComCF = mostraCF : o.IncluiSaidos = incluiSaidos
            Return EnsinoBasico.Impressao.PautaTurma.Pauta(o, lDisciplinas)
        End Function

    End Class

    ''' <summary>The attendance grade sheets (EB031, EB031A) of schools organised in semesters.</summary>
    Partial Public Class EB031

        Public Shared Function Listar(pkTurma As Integer, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, lDisciplinas As IEnumerable, numPautaTurmaProcesso As Boolean,
                                      anoLetivo As Integer, ordenarAlfabeticamente As Boolean, trancado As Boolean, acores As Boolean, incluiSaidos As Boolean,
                                      formatoNome As FormatoNomeAluno, comAverbamento As Boolean, comNotasInternas As Boolean, comFaltasTotais As Boolean) As DataTable
            ' Borrows EB013.Opcoes so both sheets derive their dates from the moment the same way.
            Dim o = EB013.Opcoes(pkTurma, momento, False)
            ' As in the term-based EB031, trancado forces IncluiSaidos.
            o.NumProcesso = numPautaTurmaProcesso : o.Alfabetica = ordenarAlfabeticamente : o.Trancado = trancado : o.IncluiSaidos = incluiSaidos OrElse trancado
            o.FormatoNome = formatoNome : o.ComAverbamento = comAverbamento : o.ComCF = comNotasInternas
            ' ComCF followed comNotasInternas alone above; Positivas then adds the PositivaN
            ' columns after Pauta.
            Return EnsinoBasico.Impressao.EB031.Positivas(EnsinoBasico.Impressao.PautaTurma.Pauta(o, lDisciplinas))
        End Function

        Public Shared Function ListarA(pkTurma As Integer, lDisciplinas As IEnumerable, numPautaTurmaProcesso As Boolean, anoLetivo As Integer, ordenarAlfabeticamente As Boolean,
                                       trancado As Boolean, formatoNome As FormatoNomeAluno, comAverbamentos As Boolean, momentoIntercalar As InovarDal.IdentOrmModel.OrganizacaoPeriodo) As DataTable
            ' Builds interim options from the interim moment. There is no Positivas pass, and
            ' IncluiSaidos is left at its default.
            Dim o = EB013.Opcoes(pkTurma, momentoIntercalar, True)
            o.NumProcesso = numPautaTurmaProcesso : o.Alfabetica = ordenarAlfabeticamente : o.Trancado = trancado
            o.FormatoNome = formatoNome : o.ComAverbamento = comAverbamentos
            Return EnsinoBasico.Impressao.PautaTurma.Pauta(o, lDisciplinas)
        End Function

        Public Shared Function ListarA_ComFaltasTotais(pkTurma As Integer, lDisciplinas As IEnumerable, numPautaTurmaProcesso As Boolean, anoLetivo As Integer, ordenarAlfabeticamente As Boolean,
                                                       trancado As Boolean, formatoNome As FormatoNomeAluno, comAverbamentos As Boolean, momentoIntercalar As InovarDal.IdentOrmModel.OrganizacaoPeriodo) As DataTable
            ' Returns ListarA's table unchanged.
            Return ListarA(pkTurma, lDisciplinas, numPautaTurmaProcesso, anoLetivo, ordenarAlfabeticamente, trancado, formatoNome, comAverbamentos, momentoIntercalar)
        End Function

    End Class

End Namespace
