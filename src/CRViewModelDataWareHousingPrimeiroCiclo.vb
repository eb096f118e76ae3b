' Builds the report tables for a first-cycle class from data-warehouse student records: the
' per-student grade grid, its lettered detail lines, class and year summaries, and breakdowns by
' qualification, gender and ASE level. Nearly every method starts from
' GetAlunosTurmaInscritosComNotas for the class. The comparisons also take
' GetAlunosAnoInscritosComNotas for the whole year, and both lists go to base-class builders. The
' period, the grade arrays (_todasNotas, _todasNotasPositivas), the moral flag and the merit
' settings come through the base constructor and are shared by every method.
' GetNumeroMaximoDeDisciplinasNew fixes the subject layout that GetDAA and both totals tables
' follow.
Imports DW.Entities
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports DW

Public Class CRViewModelDataWareHousingPrimeiroCiclo
    Inherits CRViewModelDataWareHousingTurmaBase

    ''' <summary>
    ''' Forwards every setting to the base class with True as its last argument, then replaces the
    ''' grade intervals with the first-cycle set, so the instance is configured as soon as it is
    ''' built.
    ''' </summary>
    Sub New(tipoEnsino As TipoEnsino, l As LevelEnum, anoLetivo As Integer, p As PeriodoEB135, escolaAcores As Boolean, nif As String, notaMerito As Double, moral As Boolean)
        MyBase.New(tipoEnsino, l, anoLetivo, p, escolaAcores, nif, notaMerito, moral, True)
        Dim intervalos As List(Of ClassesNotas) = ClassesNotas.GetNotasPrimeiroCiclo()
        Me.SetIntervalosNotas(intervalos, False)
    End Sub

    ''' <summary>
    ''' CountDistinct counts each student once, even if the list holds the same student more than
    ''' once; GetTotalAlunosAnoComNotas applies the same rule to the whole year.
    ''' </summary>
    Function GetTotalAlunosTurmaComNotas(turma As String) As Integer
        Return Me.GetAlunosTurmaInscritosComNotas(turma).CountDistinct
    End Function

    Function GetTotalAlunosAnoComNotas() As Integer
        Return Me.GetAlunosAnoInscritosComNotas.CountDistinct
    End Function


    ''' <summary>
    ''' The three quadro 6 variants pass the class list and the whole-year list to the same builder
    ''' and differ only in the three Boolean flags.
    ''' </summary>
    Function getquadro6(turma As String, level As LevelEnum) As DataTable
        Return Me.GetAvaliacoesPorHabilitacao(Me.GetAlunosTurmaInscritosComNotas(turma), Me.GetAlunosAnoInscritosComNotas(), False, True, True)
    End Function
    Function GetQuadro6_2(turma As String, level As LevelEnum) As DataTable
        Return Me.GetAvaliacoesPorHabilitacao(Me.GetAlunosTurmaInscritosComNotas(turma), Me.GetAlunosAnoInscritosComNotas(), False, False, True)
    End Function
    Function GetQuadro6_2_3(turma As String, level As LevelEnum) As DataTable
        Return Me.GetAvaliacoesPorHabilitacao(Me.GetAlunosTurmaInscritosComNotas(turma), Me.GetAlunosAnoInscritosComNotas(), True, False, True)
    End Function
    Function GetQuadro6_3(turma As String, level As LevelEnum) As DataTable
        Return Me.GetAvaliacoesPorGenero(Me.GetAlunosTurmaInscritosComNotas(turma), Me.GetAlunosAnoInscritosComNotas(), True)
    End Function

    ''' <summary>
    ''' The ASE levels are collected from the class students only, and that list is passed together
    ''' with both the class and the year lists.
    ''' </summary>
    Function GetQuadro6_3_2(turma As String, level As LevelEnum) As DataTable
        Dim alunos As List(Of Student) = Me.GetAlunosTurmaInscritosComNotas(turma)
        Dim escaloesASETurma As List(Of String) = alunos.GetEscaloesASE.ToList
        Return GetAvaliacoesPorEscalaoASE(alunos, Me.GetAlunosAnoInscritosComNotas, escaloesASETurma, True)
    End Function

    ''' <summary>
    ''' DAD2 to DAD4 all work on the class students with official grades, and DAD3 also takes the
    ''' class subject list.
    ''' </summary>
    Function GetDAD2(turma As String) As DataTable
        Return Me.GetPercentagemNotas(Me.GetAlunosTurmaInscritosComNotas(turma), turma)
    End Function

    Function GetDAD3(turma As String) As DataTable
        Return Me.GetSucessoInsucesso(Me.GetListaDeDisciplinas(turma), Me.GetAlunosTurmaInscritosComNotas(turma))
    End Function
    Function GetDAD4(turma As String) As DataTable
        Return Me.GetPercentagemNegativasPorGenero(Me.GetAlunosTurmaInscritosComNotas(turma), False)
    End Function

    'QUADRO 1
    Function GetDAA(turma As String, confFaltasPorDisciplina As Boolean) As DataTable()
        ' Returns one DataTable per page of subjects, each with a row per student ordered by name:
        ' Aluno, one NotaDisc column per subject on the page, then Media, NotaDisc17, NumNegativas
        ' and Faltas.
        Dim tabelas As New List(Of DataTable)

        Dim arrayNotas As String() = Me._todasNotas

        Dim todosOrdenados As IOrderedEnumerable(Of Student) = Me.GetAlunosTurmaInscritosComNotas(turma).OrderBy(Function(x) x.Nome)
        Dim ListaDeDisciplinas As List(Of String) = Me.GetListaDeDisciplinas(turma)

        ' This is positive only when the class has more subjects than fit on one page; for
        ' example, 20 - 16 = 4 selects the two-page split below.
        Dim numElementosTabela As Integer = ListaDeDisciplinas.Count - Me.GetNumeroMaximoDeDisciplinasNew()
        ' Subjects are split into at most two pages of at most GetNumeroMaximoDeDisciplinasNew()
        ' subjects each, the slots the layout has before its NotaDisc17 column. With 16 as the
        ' maximum, 20 subjects give {16, 4}, 12 give {12}, and 40 give {16, 16}.
        Dim numeroElementosPorTabela As Integer() = If(numElementosTabela > 0, {GetNumeroMaximoDeDisciplinasNew(), Math.Min(numElementosTabela, GetNumeroMaximoDeDisciplinasNew())}, {ListaDeDisciplinas.Count})
        ' indexInicial moves the Skip window forward one page at a time, and contador records
        ' which page is being built so the summary figures can be placed on the second page.
        Dim indexInicial As Integer = 0
        Dim contador As Integer = 0
        For Each numAdicionar As Integer In numeroElementosPorTabela
            Dim dataTableAdd As New DataTable
            dataTableAdd.Columns.Add("Aluno", GetType(String))
            Dim listaDisciplinasImpresao As IEnumerable(Of String) = ListaDeDisciplinas.Skip(indexInicial).Take(numAdicionar)
            Dim numColsParaAdd As Integer = listaDisciplinasImpresao.Count
            For i As Integer = 1 To numColsParaAdd
                dataTableAdd.Columns.Add("NotaDisc" & i, GetType(String))
            Next

            Dim numElmtFalta As Integer = listaDisciplinasImpresao.Count - numAdicionar
            dataTableAdd.Columns.Add("Media", GetType(String))
            dataTableAdd.Columns.Add("NotaDisc17", GetType(String))
            dataTableAdd.Columns.Add("NumNegativas", GetType(String))
            dataTableAdd.Columns.Add("Faltas", GetType(String))

            For Each a As Student In todosOrdenados
                Dim listaLinha As New List(Of String)
                ' Names are shortened before display, and rows follow the order of the full name.
                listaLinha.Add(a.Nome.ReduzNomeEColocaPriLetraMaiuscula)
                For Each d As String In listaDisciplinasImpresao
                    Dim n As String = a.GetNotaDisciplina(d, Me.Periodo, arrayNotas)
                    ' A stored grade of "0" is shown as "--" rather than as a zero grade.
                    listaLinha.Add(If(n = "0", "--", n))
                Next
                For i As Integer = 1 To numElmtFalta
                    listaLinha.Add("")
                Next

                ' Absences of these three types are counted across every subject of the class, not
                ' only the subjects on the current page, for the year held in Armazem.
                Dim arrayTiposFaltas As AbsenceTypeEnum() = {AbsenceTypeEnum.AusenciaDisciplina, AbsenceTypeEnum.DispensaParcial, AbsenceTypeEnum.DispensaTotal}
                Dim contaNegativas As Integer = a.ContaNegativasAluno(Me.Periodo)
                Dim contaFaltas As Integer = a.ContaFaltas(Me.Periodo, arrayTiposFaltas, Me.GetListaDeDisciplinas(turma).ToArray, Me.Armazem.Year, confFaltasPorDisciplina)


                ' Zero negatives and zero absences print as blank, while a zero average or success
                ' percentage prints as "--"; averages keep two decimals, so 3.5 becomes "3.50".
                Dim str_contaNegativas As String = If(contaNegativas = 0, "", contaNegativas.ToString("0"))
                Dim mediaInt As Double = a.MediaAluno(Me.Periodo)
                Dim percSucessoInt As Double = a.PercentagemSucessoAluno(Me.Periodo)
                Dim str_media As String = If(mediaInt = 0, "--", mediaInt.ToString("0.00"))
                Dim str_percsucesso As String = If(percSucessoInt = 0, "--", percSucessoInt.ToString("0.00"))

                Dim str_contaFaltas As String = If(contaFaltas = 0, "", contaFaltas.ToString)

                ' With two pages, the first page gets "--" in all four summary columns and only
                ' the second page carries the real figures, so each student's totals appear once.
                ' With a single page the count test fails, so the real figures are written.
                If (numeroElementosPorTabela.Count > 1) AndAlso (contador <> 1) Then
                    listaLinha.AddRange({"--", "--", "--", "--"})
                Else
                    ' The four values fill Media, NotaDisc17, NumNegativas and Faltas in that
                    ' order, so the success percentage lands in the NotaDisc17 column.
                    listaLinha.AddRange({str_media, str_percsucesso, str_contaNegativas, str_contaFaltas})
                End If

                dataTableAdd.Rows.Add(listaLinha.ToArray)
            Next
            tabelas.Add(dataTableAdd)
            indexInicial += numAdicionar
            contador += 1
        Next


        Return tabelas.ToArray
    End Function

    ''' <summary>
    ''' Builds the lettered detail lines that accompany the grid. Each section takes the next letter
    ''' from alineasHelper, so the order of the sections below fixes their letters. A section with
    ''' several students repeats its letter and title on one row per student.
    ''' </summary>
    Public Function GetDetailsDAA(idTurma As String, alineasHelper As AlineasHelper) As DataTable
        Dim alunosTurma As List(Of Student) = GetAlunosTurmaInscritos(idTurma).ToList
        ' alunosComNotas keeps only the class students with grades from _todasNotas in the period,
        ' while alunosTurma still holds everyone enrolled and feeds the later sections.
        Dim alunosComNotas As List(Of Student) = alunosTurma.ComNotas(Me.Periodo, Me._todasNotas).ToList

        Dim t As New DataTable
        t.Columns.Add("Alinea", GetType(String))
        t.Columns.Add("TituloAlinea", GetType(String))
        t.Columns.Add("Texto", GetType(String))

        'num alunos considerados
        Dim alinea As String = alineasHelper.GetNextAlinea()
        t.Rows.Add(alinea, "Número de alunos considerados (apenas níveis e menções oficiais): " & alunosComNotas.CountDistinct)

        ' AndAlso binds tighter than OrElse. A student therefore counts as not evaluated when they
        ' have grades in the period but none from _todasNotas, or when they have no grade from
        ' _todasNotas but do have alíneas for the period.
        Dim alunosNaoAvaliados As IEnumerable(Of Student) = alunosTurma.Except(alunosComNotas).Where(Function(x) (x.TenhoNotas(Me.Periodo) AndAlso Not x.TenhoNotas(Me.Periodo, Me._todasNotas)) OrElse (Not x.TenhoNotas(Me.Periodo, Me._todasNotas)) AndAlso x.TenhoAlineas(Me.Periodo))
        Dim alunosNaoAvaliadosOrdenados As List(Of Student) = alunosNaoAvaliados.OrderBy(Function(x) x.Number).ToList
        alinea = alineasHelper.GetNextAlinea()
        ' With no such students, a single row with count 0 and empty text keeps the section and
        ' its letter in the table.
        If alunosNaoAvaliadosOrdenados.Count = 0 Then t.Rows.Add(alinea, "Alunos não avaliados com níveis ou menções oficiais: " & alunosNaoAvaliadosOrdenados.Count, "")
        For Each a As Student In alunosNaoAvaliadosOrdenados
            Dim listaAtributos As New List(Of String)
            If a.Matricula.CEI Then
                listaAtributos.Add("Aluno CEI")
            End If

            If a.TenhoAlineas(Me.Periodo) Then
                listaAtributos.Add("Com alíneas")
            End If

            ' The text is the student string followed by the attributes in small italic HTML, for
            ' example "(Aluno CEI,Com alíneas)".
            t.Rows.Add(alinea, "Alunos não avaliados com níveis ou menções oficiais: " & alunosNaoAvaliadosOrdenados.Count, AlineasGetAlunoAsString(a) & ", " & StringToSmallItalycHTML(" (" & String.Join(",", listaAtributos) & ")"))
        Next

        Dim contaFaltasConjuntamente As Boolean = New TurmaService().TurmaTemConfigComportamento(idTurma)
        ' Alineas_Comum adds the shared sections here, between the non-evaluated list and the
        ' merit list, and uses the letters that follow.
        Alineas_Comum(t, idTurma, alunosTurma, contaFaltasConjuntamente, alineasHelper)

        alinea = alineasHelper.GetNextAlinea()
        Dim disciplinasNaoAccountNOK As New List(Of String)
        ' When moral is False, the moral subject names are excluded from the merit selection and
        ' are also passed to the per-student subject count. Otherwise the list stays empty.
        If Me.moral = False Then
            disciplinasNaoAccountNOK = DW.Utils.NomeDisciplinasMoral()
        End If
        Dim alunosQuadroMerito As IEnumerable(Of Student) = alunosComNotas.DoQuadroDeMerito1Ciclo(Me.Periodo, disciplinasNaoAccountNOK.ToArray)
        Dim alunosQmOrdenados As IOrderedEnumerable(Of Student) = alunosQuadroMerito.OrderBy(Function(x) x.Nome)
        ' With no merit students, one row with count 0 keeps the section; otherwise each row shows
        ' the student and the number of rated subjects.
        If alunosQmOrdenados.Any = False Then
            t.Rows.Add(alinea, "Alunos com qualidade de sucesso a todas a disciplinas: " & alunosQmOrdenados.Count, "")
        Else
            For Each a As Student In alunosQmOrdenados
                Dim numeroDisciplinas As Integer = a.RatesToStringArray(Me.Periodo, disciplinasNaoAccountNOK.ToArray()).count
                t.Rows.Add(alinea, "Alunos com qualidade de sucesso a todas a disciplinas: " & alunosQmOrdenados.Count, String.Format("{0} ({1} disciplinas)", AlineasGetAlunoAsString(a), numeroDisciplinas))
            Next
        End If

        ' GetDetalhesDL54 appends its lines last, continuing the same letter sequence.
        GetDetalhesDL54(t, alineasHelper)

        Return t
    End Function


    ''' <summary>
    ''' Builds three rows over the class subjects: class percentages from PercentagemComNotas, the
    ''' same figures for the whole year, and class minus year. It differs from GetDAATotais only in
    ''' that per-subject call and in also filling Neg in the last row.
    ''' </summary>
    Function GetDAASucessoTotais(turma As String, level As LevelEnum) As DataTable
        Dim todosAlunosTurmaComNotas As List(Of Student) = Me.GetAlunosTurmaInscritosComNotas(turma)
        Dim todosAlunosAnoComNotas As List(Of Student) = Me.GetAlunosAnoInscritosComNotas()

        Dim ListaDeDisciplinas As List(Of String) = Me.GetListaDeDisciplinas(turma)

        Dim numeroDisciplinas As Integer = ListaDeDisciplinas.Count
        Dim listaNomesCampos As New List(Of String)
        ' Pads the layout to 16 subject slots. For example, 12 subjects give 12 NotaDisc columns,
        ' four extra columns, then Media and Neg, 18 columns in all. With more than 16 subjects
        ' the value is negative, so no padding is added.
        Dim numDisiciplinasComAddcionar As Integer = Me.GetNumeroMaximoDeDisciplinasNew() - numeroDisciplinas
        For i As Integer = 1 To ListaDeDisciplinas.Count
            listaNomesCampos.Add("NotaDisc" & i)
        Next
        For i As Integer = 1 To numDisiciplinasComAddcionar
            listaNomesCampos.Add("")
        Next
        Dim t As New DataTable
        listaNomesCampos.ForEach(Sub(x) t.Columns.Add(x, GetType(String)))
        t.Columns.Add("Media", GetType(String))
        t.Columns.Add("Neg", GetType(String))

        Dim listaStringValores As New List(Of String)
        Dim listaValores As New List(Of Double)

        Dim count As Integer = 1
        For Each d As String In ListaDeDisciplinas
            ' At most 18 subject values are written per row.
            If listaStringValores.Count = 18 Then
                Exit For
            End If
            Dim percent As Double = todosAlunosTurmaComNotas.PercentagemComNotas(d, Me.Periodo, Me._todasNotasPositivas, Me._todasNotas)
            listaStringValores.Add(percent.ToString("0.00"))
            If count <= numeroDisciplinas Then
                listaValores.Add(percent)
            End If
            count += 1
        Next
        For i As Integer = 1 To numDisiciplinasComAddcionar
            listaStringValores.Add("")
        Next
        ' The overall class figure goes into Media. This row has one value fewer than there are
        ' columns, so Neg stays empty here and in the year row.
        Dim mediaTodosAlunos As Double = todosAlunosTurmaComNotas.PercentagemNotas(Me.Periodo, Me._todasNotasPositivas, Me._todasNotas)
        listaStringValores.Add(mediaTodosAlunos.ToString("0.00"))

        t.Rows.Add(listaStringValores.ToArray)


        ' listaVaLinhaTurma holds the class values that the difference row reads; it is taken
        ' before the working lists are cleared and reused for the year row.
        Dim listaVaLinhaTurma As List(Of Double) = listaValores.Clone

        listaStringValores.Clear()
        listaValores.Clear()

        count = 1
        For Each d As String In ListaDeDisciplinas
            If listaStringValores.Count = 18 Then
                Exit For
            End If
            Dim percent As Double = todosAlunosAnoComNotas.PercentagemComNotas(d, Me.Periodo, Me._todasNotasPositivas, Me._todasNotas)
            listaStringValores.Add(percent.ToString("0.00"))
            If count <= numeroDisciplinas Then
                listaValores.Add(percent)
            End If
            count += 1
        Next

        For i As Integer = 1 To numDisiciplinasComAddcionar
            listaStringValores.Add("")
        Next
        count = 1

        ' listaVsLinhaAno holds the year values in the same subject order, so index i pairs the
        ' same subject in both lists.
        Dim listaVsLinhaAno As List(Of Double) = listaValores.Clone
        Dim mediaAno As Double = todosAlunosAnoComNotas.PercentagemNotas(Me.Periodo, Me._todasNotasPositivas, Me._todasNotas)
        listaStringValores.Add(mediaAno.ToString("0.00"))

        t.Rows.Add(listaStringValores.ToArray)

        listaStringValores.Clear()
        listaValores.Clear()

        ' Each subject in the difference row is class minus year; for example, 75.00 against 60.00
        ' gives 15.00, and a negative result means the class is below the year.
        For i As Integer = 0 To listaVaLinhaTurma.Count - 1
            If listaStringValores.Count = 18 Then
                Exit For
            End If
            Dim val As Double = listaVaLinhaTurma(i) - listaVsLinhaAno(i)
            listaStringValores.Add(val.ToString("0.00"))
            listaValores.Add(val)
        Next


        For i As Integer = 1 To numDisiciplinasComAddcionar
            listaStringValores.Add("")
        Next
        count = 1
        ' The overall difference is added twice, filling both Media and Neg with the same value.
        Dim mediaNeg As Double = mediaTodosAlunos - mediaAno
        listaStringValores.Add(mediaNeg.ToString("0.00"))
        listaStringValores.Add((mediaTodosAlunos - mediaAno).ToString("0.00"))
        t.Rows.Add(listaStringValores.ToArray)
        listaStringValores.Clear()
        Return t
    End Function

    ''' <summary>
    ''' Builds the same three rows and layout as GetDAASucessoTotais, but each subject uses
    ''' PercentagemNotas, the same call both methods use for the overall figure.
    ''' </summary>
    Function GetDAATotais(turma As String, level As LevelEnum) As DataTable
        Dim todosAlunosTurmaComNotas As List(Of Student) = Me.GetAlunosTurmaInscritosComNotas(turma)
        Dim todosAlunosAnoComNotas As List(Of Student) = Me.GetAlunosAnoInscritosComNotas()

        Dim ListaDeDisciplinas As List(Of String) = Me.GetListaDeDisciplinas(turma)

        Dim numeroDisciplinas As Integer = ListaDeDisciplinas.Count
        Dim listaNomesCampos As New List(Of String)
        Dim numDisiciplinasComAddcionar As Integer = Me.GetNumeroMaximoDeDisciplinasNew() - numeroDisciplinas
        For i As Integer = 1 To ListaDeDisciplinas.Count
            listaNomesCampos.Add("NotaDisc" & i)
        Next
        For i As Integer = 1 To numDisiciplinasComAddcionar
            listaNomesCampos.Add("")
        Next
        Dim t As New DataTable
        listaNomesCampos.ForEach(Sub(x) t.Columns.Add(x, GetType(String)))
        t.Columns.Add("Media", GetType(String))
        t.Columns.Add("Neg", GetType(String))

        Dim listaStringValores As New List(Of String)
        Dim listaValores As New List(Of Double)

        Dim count As Integer = 1
        For Each d As String In ListaDeDisciplinas
            If listaStringValores.Count = 18 Then
                Exit For
            End If
            Dim percent As Double = todosAlunosTurmaComNotas.PercentagemNotas(d, Me.Periodo, Me._todasNotasPositivas, Me._todasNotas)
            listaStringValores.Add(percent.ToString("0.00"))
            If count <= numeroDisciplinas Then
                listaValores.Add(percent)
            End If
            count += 1
        Next
        For i As Integer = 1 To numDisiciplinasComAddcionar
            listaStringValores.Add("")
        Next
        Dim mediaTodosAlunos As Double = todosAlunosTurmaComNotas.PercentagemNotas(Me.Periodo, Me._todasNotasPositivas, Me._todasNotas)
        listaStringValores.Add(mediaTodosAlunos.ToString("0.00"))

        t.Rows.Add(listaStringValores.ToArray)


        Dim listaVaLinhaTurma As List(Of Double) = listaValores.Clone

        listaStringValores.Clear()
        listaValores.Clear()

        count = 1
        For Each d As String In ListaDeDisciplinas
            If listaStringValores.Count = 18 Then
                Exit For
            End If
            Dim percent As Double = todosAlunosAnoComNotas.PercentagemNotas(d, Me.Periodo, Me._todasNotasPositivas, Me._todasNotas)
            listaStringValores.Add(percent.ToString("0.00"))
            If count <= numeroDisciplinas Then
                listaValores.Add(percent)
            End If
            count += 1
        Next

        For i As Integer = 1 To numDisiciplinasComAddcionar
            listaStringValores.Add("")
        Next
        count = 1

        Dim listaVsLinhaAno As List(Of Double) = listaValores.Clone
        Dim mediaAno As Double = todosAlunosAnoComNotas.PercentagemNotas(Me.Periodo, Me._todasNotasPositivas, Me._todasNotas)
        listaStringValores.Add(mediaAno.ToString("0.00"))

        t.Rows.Add(listaStringValores.ToArray)

        listaStringValores.Clear()
        listaValores.Clear()

        For i As Integer = 0 To listaVaLinhaTurma.Count - 1
            If listaStringValores.Count = 18 Then
                Exit For
            End If
            Dim val As Double = listaVaLinhaTurma(i) - listaVsLinhaAno(i)
            listaStringValores.Add(val.ToString("0.00"))
            listaValores.Add(val)
        Next


        For i As Integer = 1 To numDisiciplinasComAddcionar
            listaStringValores.Add("")
        Next
        count = 1
        ' Only Media is filled in this difference row, so Neg stays empty in all three rows.
        listaStringValores.Add((mediaTodosAlunos - mediaAno).ToString("0.00"))

        t.Rows.Add(listaStringValores.ToArray)
        listaStringValores.Clear()
        Return t
    End Function


    ''' <summary>
    ''' Counts by sex only the class students with official grades, using the base-class formatter.
    ''' </summary>
    Function GetTotalAlunosComNotasPorSexoString(turma As String) As String
        Dim todosAlunosTurmaComNotas As List(Of Student) = Me.GetAlunosTurmaInscritosComNotas(turma)
        Return Me.GetTotalAlunosPorSexoString(todosAlunosTurmaComNotas)
    End Function

    ''' <summary>
    ''' Sets 16 subject slots, which control the page split in GetDAA and the padding in both totals
    ''' tables.
    ''' </summary>
    Public Overrides Function GetNumeroMaximoDeDisciplinasNew() As Integer
        Return 16
    End Function
End Class
