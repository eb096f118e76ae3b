Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs

Namespace InovarServices.Profissional

    ''' <summary>The data of the professional courses' period synthesis sheet (P051): modules, grades and absences of a student.</summary>
    Partial Public Class P051

        ''' <summary>The choices of the synthesis dialog.</summary>
        Public Class DadosSinteses
            Public Property ListaAlunos As List(Of DTOListaAlunosDirectorTurma)
            Public Property MostraMoradaEE As Boolean
            Public Property MostraAvaliacaoQualit As Boolean
            Public Property MostraObsDT As Boolean
            Public Property Periodo As Integer
            Public Property ApenasModulosComNotas As Boolean
            Public Property MostraAssinaturaEE As Boolean
            Public Property ImpWord As Boolean
            Public Property UsarDatasDoInicioPercurso As Boolean
            Public Property MostraObsDocente As Boolean
            Public Property MostraFCTPAP As Boolean
            Public Property MostraEstrategias As Boolean
            Public Property MostraDificuldades As Boolean
            Public Property TodasDisciplinas As Boolean
            Public Property MostraAverbamento As Boolean
            Public Property MostraDominio As Boolean
            Public Property MostraNotaDominio As Boolean
            Public Property MostraAvaliacaoGlobal As Boolean
            Public Property Momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo
            Public Property MomentoIntercalar As InovarServices.DALDTOs.DTOMomentoAvalIntercalar

            ''' <summary>
            ''' Momento and MomentoIntercalar are not among the constructor's parameters, so they
            ''' stay Nothing until a caller assigns them after construction.
            ''' </summary>
            Public Sub New(listaAlunos As List(Of DTOListaAlunosDirectorTurma), mostraMoradaEE As Boolean, mostraAvaliacaoQualit As Boolean, mostraObsDT As Boolean, periodo As Integer,
                           apenasModulosComNotas As Boolean, mostraAssinaturaEE As Boolean, impWord As Boolean, usarDatasDoInicioPercurso As Boolean, mostraObsDocente As Boolean,
                           mostraFCTPAP As Boolean, mostraEstrategias As Boolean, mostraDificuldades As Boolean, todasDisciplinas As Boolean, mostraAverbamento As Boolean,
                           mostraDominio As Boolean, mostraNotaDominio As Boolean, mostraAvaliacaoGlobal As Boolean)
                Me.ListaAlunos = listaAlunos
                Me.MostraMoradaEE = mostraMoradaEE
                Me.MostraAvaliacaoQualit = mostraAvaliacaoQualit
                Me.MostraObsDT = mostraObsDT
                Me.Periodo = periodo
                Me.ApenasModulosComNotas = apenasModulosComNotas
                Me.MostraAssinaturaEE = mostraAssinaturaEE
                Me.ImpWord = impWord
                Me.UsarDatasDoInicioPercurso = usarDatasDoInicioPercurso
                Me.MostraObsDocente = mostraObsDocente
                Me.MostraFCTPAP = mostraFCTPAP
                Me.MostraEstrategias = mostraEstrategias
                Me.MostraDificuldades = mostraDificuldades
                Me.TodasDisciplinas = todasDisciplinas
                Me.MostraAverbamento = mostraAverbamento
                Me.MostraDominio = mostraDominio
                Me.MostraNotaDominio = mostraNotaDominio
                Me.MostraAvaliacaoGlobal = mostraAvaliacaoGlobal
            End Sub
        End Class

        ''' <summary>The print options passed to the sheet's build.</summary>
        Public Class OpcoesImpressao
            Public Property MostraMoradaEE As Boolean
            Public Property MostraAvalQualitativa As Boolean
            Public Property MostraDominiosParametros As Boolean
            Public Property MostraNotaDominio As Boolean
            Public Property MostraAvaliacaoGlobal As Boolean
        End Class

        ''' <summary>The sheet's data of one student: the modules (Sinteses), the qualitative parameters and the class director's observations.</summary>
        Public Class P051_Dados
            ''' <summary>
            ''' Monta fills Sinteses with one row per module plus optional FCT and PAP rows, and
            ''' fills Parametros with two text columns, Parametro and Valor, in stored order.
            ''' </summary>
            Public Property Sinteses As DataTable
            Public Property Parametros As DataTable
            Public Property Observacoes As String = ""
        End Class

        ''' <summary>
        ''' The synthesis of a student in a term: one row per module of the subjects given (of the
        ''' class alone when soAnoActual, else of the course's classes up to it) with Disciplina, Modulo, Nota, DataNota, Horas, TemposPrevistos,
        ''' TemposDados, Faltas, FaltasInjustificadas, ObservacoesDocente, Estrategias, Dificuldades;
        ''' FCT and PAP rows when asked. Only graded modules when asked.
        ''' </summary>
        Public Function GetDados(idTurma As Integer, idEscola As Integer, idAluno As Integer, idMatricula As Integer, periodo As Integer, dataInicio As Date, dataFim As Date,
                                 ordemNatural As Boolean, soAnoActual As Boolean, disciplinas As List(Of DTODisciplinasTurma), valorTempo As Double, apenasModulosComNotas As Boolean,
                                 anoCurricular123 As Boolean, mostraObsDocente As Boolean, mostraFCTPAP As Boolean, mostraEstrategias As Boolean, mostraDificuldades As Boolean,
                                 codigoMISI As String, mostraDominios As Boolean, idAno As Integer) As P051_Dados
            ' Passes a moment key of 0, so every query in Monta selects rows by the term number in
            ' periodo rather than by evaluation moment.
            Return Monta(idTurma, idEscola, idAluno, idMatricula, periodo, 0, dataInicio, dataFim, ordemNatural, soAnoActual, disciplinas, valorTempo, apenasModulosComNotas,
                         mostraObsDocente, mostraFCTPAP, mostraEstrategias, mostraDificuldades, mostraDominios)
        End Function

        ''' <summary>
        ''' Builds the three parts of the sheet: module rows, qualitative parameters and the class
        ''' director's observation. Each of the three lookups on the synthesis and parameter tables
        ''' matches fk_momento when idMomento is positive, and otherwise matches periodo.
        ''' </summary>
        Friend Shared Function Monta(idTurma As Integer, idEscola As Integer, idAluno As Integer, idMatricula As Integer, periodo As Integer, idMomento As Integer, dataInicio As Date, dataFim As Date,
                                     ordemNatural As Boolean, soAnoActual As Boolean, disciplinas As List(Of DTODisciplinasTurma), valorTempo As Double, apenasModulosComNotas As Boolean,
                                     mostraObsDocente As Boolean, mostraFCTPAP As Boolean, mostraEstrategias As Boolean, mostraDificuldades As Boolean, mostraDominios As Boolean) As P051_Dados
            ' The row adds further down pass values positionally, so they must keep this order of
            ' twelve columns; adding or moving a column means changing every dt.Rows.Add call.
            Dim dt = NovaTabela("Sinteses", "Disciplina", "Componente", "Modulo", "Nota", "DataNota", "Horas:Double", "TemposPrevistos:Double", "Faltas:Double", "FaltasInjustificadas:Double",
                                "ObservacoesDocente", "Estrategias", "Dificuldades")
            ' By default only the current class is searched for grades and absences.
            Dim turmas As New List(Of Integer) From {idTurma}
            ' Keeps the course's class keys that are positive and no greater than idTurma, then
            ' adds idTurma without duplicating it. For example, keys {0, 40, 52, 61} with idTurma
            ' 52 give {40, 52}.
            If Not soAnoActual Then turmas = New TurmaService().DaLista3TurmasCurso(idTurma, idEscola).Where(Function(t) t > 0 AndAlso t <= idTurma).Union({idTurma}).ToList()
            ' A Nothing or empty subject list leaves ids empty, and an empty ids turns off the
            ' subject filter in the loop below, so every graded subject is shown.
            Dim ids = If(disciplinas, New List(Of DTODisciplinasTurma)).Select(Function(d) d.Pk_Disciplina).ToList()
            Dim notas = NotasModulos(turmas, idAluno, ordemNatural)
            ' Absences are fetched once for all listed classes and filtered per student and
            ' subject inside the loop.
            Dim faltas = FaltasAlunos(turmas, Nothing, dataFim, False)
            ' Minutes per teaching slot, used below to turn module hours into slots: 30 hours with
            ' 45-minute slots gives 30 * 60 / 45 = 40.
            Dim minutos = CursoService.MinutosDoTempo(valorTempo)
            ' Returns per-subject teacher texts, with NULLs turned into empty strings, for this
            ' enrolment and term or moment.
            Dim obs = PQ("SELECT fk_disciplina, coalesce(observacoes, '') AS observacoes, coalesce(estrategias, '') AS estrategias, coalesce(dificuldades, '') AS dificuldades FROM sinteseprofissional " &
                         "WHERE fk_matricula = @m AND (fk_momento = @mo AND @mo > 0 OR periodo = @p AND @mo = 0)", "m", idMatricula, "mo", idMomento, "p", periodo)
            ' Groups the grade rows by subject so that the absences and observations are looked up
            ' once per subject rather than once per module.
            For Each g In notas.Rows.Cast(Of DataRow)().Where(Function(r) ids.Count = 0 OrElse ids.Contains(RI(r, "pk_disciplina"))).GroupBy(Function(r) RI(r, "pk_disciplina"))
                ' Absences of this student in this subject across all selected classes; the same
                ' totals are written on every module row of the subject.
                Dim f = faltas.Rows.Cast(Of DataRow)().Where(Function(x) RI(x, "fk_aluno") = idAluno AndAlso RI(x, "pk_disciplina") = g.Key).ToList()
                ' Only the first matching observation row is used; with none, the three text
                ' columns stay empty.
                Dim o = obs.Rows.Cast(Of DataRow)().FirstOrDefault(Function(x) RI(x, "fk_disciplina") = g.Key)
                For Each r In g
                    Dim d = RDN(r, "datanota")
                    ' Hides a grade dated after dataFim. Only dates are compared, so a grade on
                    ' the same day as dataFim still shows, as does a grade with no date.
                    Dim nota = If(d.HasValue AndAlso d.Value.Date > dataFim.Date, "", RS(r, "nota"))
                    ' When only graded modules are wanted, this also drops modules whose grade was
                    ' hidden by the date check above.
                    If apenasModulosComNotas AndAlso nota = "" Then Continue For
                    ' The module label joins code and title and then trims spaces and hyphens from
                    ' both ends, so code "M1" with an empty title gives "M1", not "M1 - ". The
                    ' grade date is shown only when a grade is shown, and slots are rounded to two
                    ' decimals.
                    dt.Rows.Add(RS(r, "nomeextenso"), RS(r, "componente"), (RS(r, "codigo") & " - " & RS(r, "designacao")).Trim(" "c, "-"c), nota,
                                If(nota <> "" AndAlso d.HasValue, d.Value.ToString("dd-MM-yyyy"), ""), RD(r, "horas"), Math.Round(RD(r, "horas") * 60 / minutos, 2),
                                f.Sum(Function(x) RD(x, "ft")), f.Sum(Function(x) RD(x, "fi")),
                                If(mostraObsDocente AndAlso o IsNot Nothing, RS(o, "observacoes"), ""), If(mostraEstrategias AndAlso o IsNot Nothing, RS(o, "estrategias"), ""),
                                If(mostraDificuldades AndAlso o IsNot Nothing, RS(o, "dificuldades"), ""))
                Next
            Next
            ' FCT and PAP rows are added only when at least one module row exists, so a student
            ' with no module rows gets neither.
            If mostraFCTPAP AndAlso dt.Rows.Count > 0 Then
                Dim hab As New HabilitacaoService
                Dim pap = hab.DaNotaPAPAlunoTurma(idAluno, idTurma)
                ' Takes the first entry of the FCT list for this class filtered to the one
                ' student, or Nothing when the list is empty.
                Dim fct = New TurmaWebService().DaListaAlunosParaAvaliacaoFCT(idTurma, 1, New List(Of Integer) From {idAluno}, False).FirstOrDefault()
                If fct IsNot Nothing Then
                    ' Averages only the positive yearly grades. With none, DefaultIfEmpty yields 0
                    ' and no row is added. Grades 14, 0 and 15 average 14.5, which rounds away
                    ' from zero to 15 rather than to the even 14.
                    Dim notaFct = {fct.Nota_1Ano, fct.Nota_2Ano, fct.Nota_3Ano}.Where(Function(x) x > 0).DefaultIfEmpty(0).Average()
                    ' Synthetic rows carry zeros in the numeric columns and empty texts so that
                    ' they fit the module table's shape.
                    If notaFct > 0 Then dt.Rows.Add("Formação em Contexto de Trabalho", "", "FCT", CStr(Math.Round(notaFct, MidpointRounding.AwayFromZero)), "", 0, 0, 0, 0, "", "", "")
                End If
                ' The PAP date comes straight from the service, unlike module dates, which are
                ' formatted as dd-MM-yyyy.
                If pap > 0 Then dt.Rows.Add("Prova de Aptidão Profissional", "", "PAP", CStr(pap), hab.DaDataNotaPAPAlunoTurma(idAluno, idTurma), 0, 0, 0, 0, "", "", "")
            End If
            Dim par = NovaTabela("Parametros", "Parametro", "Valor")
            ' Ordered by ordem and then by primary key, so parameters that share an ordem keep a
            ' stable order.
            For Each r As DataRow In PQ("SELECT coalesce(parametro, '') AS parametro, coalesce(valor, '') AS valor FROM avaliacaoqualitativaprofissional WHERE fk_matricula = @m " &
                                       "AND (fk_momento = @mo AND @mo > 0 OR periodo = @p AND @mo = 0) ORDER BY ordem, pk_avaliacaoqualitativaprofissional", "m", idMatricula, "mo", idMomento, "p", periodo).Rows
                par.Rows.Add(RS(r, "parametro"), RS(r, "valor"))
            Next
            ' The row with no subject holds the class director's observation; LIMIT 1 keeps a
            ' single value even if several rows match.
            Dim obsDT = PStr("SELECT observacoes FROM sinteseprofissional WHERE fk_matricula = @m AND fk_disciplina IS NULL AND (fk_momento = @mo AND @mo > 0 OR periodo = @p AND @mo = 0) LIMIT 1",
                             "m", idMatricula, "mo", idMomento, "p", periodo)
            Return New P051_Dados With {.Sinteses = dt, .Parametros = par, .Observacoes = obsDT}
        End Function

        ''' <summary>The global assessment of a student by domain in a term (or moment): Dominio, Nota, Descricao.</summary>
        Public Function GetAvaliacaoGlobal(idMatricula As Integer, idTurma As Integer, idAno As Integer, idCurso As Integer, soComNota As Boolean, idPeriodoOuMomento As Integer) As DataTable
            ' idPeriodoOuMomento is matched only against the periodo column, whether the caller
            ' passes a term number or a moment key.
            Dim dt = NovaTabela("AvaliacaoGlobal", "Dominio", "Nota", "Descricao")
            ' When soComNota is true, domains whose grade is NULL or empty are excluded; when
            ' false, every domain of the enrolment and term is listed, ordered by ordem and then
            ' by name.
            For Each r As DataRow In PQ("SELECT coalesce(dominio, '') AS dominio, coalesce(nota, '') AS nota, coalesce(descricao, '') AS descricao FROM avaliacaoglobalprofissional " &
                                       "WHERE fk_matricula = @m AND periodo = @p AND (NOT @s OR coalesce(nota, '') <> '') ORDER BY ordem, dominio", "m", idMatricula, "p", idPeriodoOuMomento, "s", soComNota).Rows
                dt.Rows.Add(RS(r, "dominio"), RS(r, "nota"), RS(r, "descricao"))
            Next
            Return dt
        End Function

    End Class

End Namespace

Namespace InovarServices.SemestresProfissional

    ''' <summary>The P051 synthesis by evaluation moment (the newer calendar).</summary>
    Partial Public Class P051

        ''' <summary>
        ''' Mirrors the Profissional P051_Dados shape so that callers in this namespace get their
        ''' own type; GetDados fills it from the shared builder.
        ''' </summary>
        Public Class P051_Dados
            Public Property Sinteses As DataTable
            Public Property Parametros As DataTable
            Public Property Observacoes As String = ""
        End Class

        ''' <summary>As InovarServices.Profissional.P051.GetDados, for the evaluation moment given (its key stands for the term).</summary>
        Public Shared Function GetDados(idTurma As Integer, idEscola As Integer, idAluno As Integer, idMatricula As Integer, dataInicio As Date, dataFim As Date, ordemNatural As Boolean,
                                        soAnoActual As Boolean, disciplinas As List(Of DTODisciplinasTurma), valorTempo As Double, apenasModulosComNotas As Boolean, anoCurricular123 As Boolean,
                                        mostraObsDocente As Boolean, mostraFCTPAP As Boolean, mostraEstrategias As Boolean, mostraDificuldades As Boolean,
                                        momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, anoLectivo As Integer, codigoMISI As String, mostraDominios As Boolean, idAno As Integer) As P051_Dados
            ' A missing moment becomes key 0, which makes Monta fall back to matching periodo, and
            ' since periodo is passed as 0, only rows stored with periodo 0 match.
            Dim idMomento = If(momento Is Nothing, 0, momento.Id)
            ' Term number 0 is passed because the moment key, not the term, selects the synthesis,
            ' parameter and observation rows here.
            Dim d = InovarServices.Profissional.P051.Monta(idTurma, idEscola, idAluno, idMatricula, 0, idMomento, dataInicio, dataFim, ordemNatural, soAnoActual, disciplinas, valorTempo,
                                                          apenasModulosComNotas, mostraObsDocente, mostraFCTPAP, mostraEstrategias, mostraDificuldades, mostraDominios)
            ' Hands over the same DataTable objects that Monta built, not copies, so changes made
            ' through either result affect both.
            Return New P051_Dados With {.Sinteses = d.Sinteses, .Parametros = d.Parametros, .Observacoes = d.Observacoes}
        End Function

    End Class

End Namespace
