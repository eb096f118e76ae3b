Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico.Impressao

Namespace InovarServices.DALDTOs

    ''' <summary>A subject of a secondary class (or of its articulated teaching).</summary>
    Partial Public Class DTODisciplinasTurmaSecundario
        Inherits DTODisciplinasTurma
    End Class

End Namespace

Namespace InovarServices.EnsinoSecundario

    Partial Public Class TurmaService

        Friend Shared Function DisciplinasSecundario(pkTurma As Integer, articulado As Boolean) As List(Of DTODisciplinasTurmaSecundario)
            Return Db.Q("SELECT d.pk_disciplina, oc.pk_ofertacurricular, coalesce(d.nomeextenso, d.nome, '') AS nome, coalesce(d.nomereduzido, '') AS sigla, " &
                        "coalesce(mc.fk_grupoopcaodisciplinar, 0) AS grupo, coalesce(mc.ordem, 0) AS ordem FROM ofertacurricular oc " &
                        "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                        "WHERE oc.fk_turma = @t AND coalesce(mc.ensinoarticulado, false) = @a ORDER BY mc.ordem, d.nomeextenso", "t", pkTurma, "a", articulado) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTODisciplinasTurmaSecundario With {
                    .PK_Disciplina = Db.I(r, "pk_disciplina"), .FK_Disciplina = Db.I(r, "pk_disciplina"), .FK_OfertaCurricular = Db.I(r, "pk_ofertacurricular"),
                    .Nome = Db.Str(r, "nome"), .Disciplina = Db.Str(r, "nome"), .Abreviatura = If(Db.Str(r, "sigla") <> "", Db.Str(r, "sigla"), Db.Str(r, "nome")),
                    .Fk_GrupoOpcaoDisciplinar = Db.I(r, "grupo"), .Ordem = Db.I(r, "ordem"), .EnsinoArticulado = articulado}).ToList()
        End Function

        ''' <summary>The subjects of a secondary class (not those of articulated teaching), in the matrix's order.</summary>
        Public Function DaListaDisciplinasTurmaSecundario(pkTurma As Integer, fkAno As Integer) As List(Of DTODisciplinasTurmaSecundario)
            Return DisciplinasSecundario(pkTurma, False)
        End Function

    End Class

    Partial Public Class ImpressoesService

        ''' <summary>The subjects of articulated teaching of a class.</summary>
        Public Function DaListaDisciplinasEnsinoArticuladoDaTurma(pkTurma As Integer) As List(Of DTODisciplinasTurmaSecundario)
            Return TurmaService.DisciplinasSecundario(pkTurma, True)
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoSecundario.Impressao

    ''' <summary>
    ''' The grade sheet (pauta) of a secondary class: per pupil the grade of each subject of the
    ''' list (DiscN, absences, final grade CFN at the end of the year), FK_Aluno, FK_Matricula,
    ''' Situacao and AlunosMatriculadosDiscN (whether he is enrolled in subject N: the enrolment has
    ''' no row in matriculadisciplinaanulada for it).
    ''' </summary>
    Public Class S07

        Protected Overridable ReadOnly Property Periodo As Integer
            Get
                Return 3
            End Get
        End Property

        Public Function Listar(pkTurma As Integer, disciplinas As List(Of DTODisciplinasTurmaSecundario), anoLectivo As Integer, numeroProcesso As Boolean, alfabetica As Boolean,
                               comCF As Boolean, comAverbamento As Boolean, mostrarTurnos As Boolean, nomeAbreviado As Boolean) As DataTable
            Return Pauta(pkTurma, disciplinas, numeroProcesso, alfabetica, comCF, comAverbamento, nomeAbreviado)
        End Function

        Protected Function Pauta(pkTurma As Integer, disciplinas As List(Of DTODisciplinasTurmaSecundario), numeroProcesso As Boolean, alfabetica As Boolean,
                                 comCF As Boolean, comAverbamento As Boolean, nomeAbreviado As Boolean) As DataTable
            disciplinas = If(disciplinas, New List(Of DTODisciplinasTurmaSecundario))
            Dim o As New PautaG1.Opcoes With {.PkTurma = pkTurma, .Periodo = Periodo, .NumProcesso = numeroProcesso, .Alfabetica = alfabetica, .ComCF = comCF,
                                              .ComAverbamento = comAverbamento, .FormatoNome = If(nomeAbreviado, FormatoNomeAluno.Abreviado, FormatoNomeAluno.Completo)}
            Dim dt = PautaG1.Pauta(o, disciplinas)
            If Not dt.Columns.Contains("FK_Aluno") Then dt.Columns.Add("FK_Aluno", GetType(Integer))
            If Not dt.Columns.Contains("FK_Matricula") Then dt.Columns.Add("FK_Matricula", GetType(Integer))
            For ix = 1 To disciplinas.Count
                dt.Columns.Add("AlunosMatriculadosDisc" & ix, GetType(Boolean))
            Next
            Dim anuladas As New HashSet(Of String)
            For Each r As DataRow In Db.Q("SELECT a.fk_matricula, a.fk_disciplina FROM matriculadisciplinaanulada a JOIN matricula m ON m.pk_matricula = a.fk_matricula WHERE m.fk_turma = @t",
                                          "t", pkTurma).Rows
                anuladas.Add(Db.I(r, "fk_matricula") & "|" & Db.I(r, "fk_disciplina"))
            Next
            For Each r As DataRow In dt.Rows
                r("FK_Aluno") = r("PK_Aluno") : r("FK_Matricula") = r("PK_Matricula")
                For ix = 1 To disciplinas.Count
                    r("AlunosMatriculadosDisc" & ix) = Not anuladas.Contains(CInt(r("PK_Matricula")) & "|" & disciplinas(ix - 1).PK_Disciplina)
                Next
            Next
            Return dt
        End Function

    End Class

    ''' <summary>The grade sheet of the terms before the last (the active term of the school year).</summary>
    Public Class S07A
        Inherits S07

        Protected Overrides ReadOnly Property Periodo As Integer
            Get
                Dim p = Db.Int("SELECT coalesce(max(periodoactivo), 3) FROM anolectivo WHERE activo")
                Return If(p < 1 OrElse p > 3, 3, p)
            End Get
        End Property

    End Class

    ''' <summary>The grade sheet with process number and age columns when asked.</summary>
    Public Class S07B
        Inherits S07

        Public Overloads Function Listar(pkTurma As Integer, disciplinas As List(Of DTODisciplinasTurmaSecundario), anoLectivo As Integer, numeroProcesso As Boolean, alfabetica As Boolean,
                                         mostraProcesso As Boolean, mostraIdade As Boolean, mostrarTurnos As Boolean, nomeAbreviado As Boolean) As DataTable
            Dim dt = Pauta(pkTurma, disciplinas, numeroProcesso, alfabetica, True, True, nomeAbreviado)
            If mostraIdade Then
                dt.Columns.Add("Idade", GetType(Integer))
                Dim nasc = Db.Q("SELECT m.pk_matricula, i.nascimento FROM matricula m JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t", "t", pkTurma) _
                    .Rows.Cast(Of DataRow)().Where(Function(r) Not IsDBNull(r("nascimento"))).ToDictionary(Function(r) Db.I(r, "pk_matricula"), Function(r) CDate(r("nascimento")))
                Dim ref = New Date(anoLectivo, 12, 31)
                For Each r As DataRow In dt.Rows
                    Dim n As Date
                    If nasc.TryGetValue(CInt(r("PK_Matricula")), n) Then r("Idade") = ref.Year - n.Year - If(ref < n.AddYears(ref.Year - n.Year), 1, 0)
                Next
            End If
            If Not mostraProcesso AndAlso dt.Columns.Contains("NumeroProcesso") Then
                For Each r As DataRow In dt.Rows
                    r("NumeroProcesso") = 0
                Next
            End If
            Return dt
        End Function

    End Class

End Namespace
