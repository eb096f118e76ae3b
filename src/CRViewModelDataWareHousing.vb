' Builds the DataTables for a class assessment report from data-warehouse student records for one
' school year and period, setting each class against its whole year. The constructor loads a grade
' correspondence and sets the grade intervals before any table method runs. Each public method
' takes the enrolled students with grades for the class (GetAlunosTurmaInscritosComNotas) and,
' where a comparison is shown, for the year (GetAlunosAnoInscritosComNotas). It then either passes
' them to a base-class builder or lays out the rows itself. The wide grade tables are split into
' pages of discipline columns, padded to a fixed width, with one DataTable per page.
Imports System.Data
Imports DW.Entities
Imports DW.TypeExtensions
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.UiExtensions
Imports InovarMais.Core.Extensions.Statistical
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.Extensions
Imports System.Runtime.CompilerServices
Imports InovarDal
Imports DW
Imports i9

''' <summary>
''' Adds report tables on top of the class-level base; the period (Periodo), merit grade
''' (notaMerito) and moral flag read below come from the base.
''' </summary>
Public Class CRViewModelDataWareHousing
    Inherits CRViewModelDataWareHousingTurmaBase

    Public Sub New(tipoEnsino As DW.TipoEnsino, l As DW.LevelEnum, anoLetivo As Integer, p As PeriodoEB135, escolaAcores As Boolean, nif As String, notaMerito As Double, moral As Boolean)
        MyBase.New(tipoEnsino, l, anoLetivo, p, escolaAcores, nif, notaMerito, moral, False)

        ' The flag is True only for levels outside the secondary years and outside vocational
        ' teaching, so those levels load the other correspondence table.
        Dim notas = InovarServices.DataWareHouseLoader.GetCorrespondenciaNotas(Not DW.LevelEnum.AnosSecundario.Contains(l) AndAlso Not tipoEnsino = DW.TipoEnsino.Profissional)
        SetIntervalosNotas(notas, True)
    End Sub

    Public Function GetTotalAlunosTurmaComNotas(turma As String) As Integer
        ' Students are counted distinct, so a student listed more than once counts once.
        Return GetAlunosTurmaInscritosComNotas(turma).CountDistinct
    End Function
    Public Function GetTotalAlunosAnoComNotas() As Integer
        Return GetAlunosAnoInscritosComNotas().CountDistinct
    End Function

    ''' <summary>
    ''' The quadro 6 variants differ only in the three flags passed to GetAvaliacoesPorHabilitacao;
    ''' each one sets the class against the year.
    ''' </summary>
    Public Function getquadro6(turma As String, level As DW.LevelEnum) As DataTable
        Return GetAvaliacoesPorHabilitacao(GetAlunosTurmaInscritosComNotas(turma), GetAlunosAnoInscritosComNotas(), False, True, False)
    End Function

    Public Function GetQuadro6_2(turma As String, level As DW.LevelEnum) As DataTable
        Return GetAvaliacoesPorHabilitacao(GetAlunosTurmaInscritosComNotas(turma), GetAlunosAnoInscritosComNotas(), False, False, False)
    End Function

    Public Function GetQuadro6_2_3(turma As String, level As DW.LevelEnum) As DataTable
        Return GetAvaliacoesPorHabilitacao(GetAlunosTurmaInscritosComNotas(turma), GetAlunosAnoInscritosComNotas(), True, False, False)
    End Function

    ''' <summary>
    ''' Same class-versus-year comparison, broken down by gender.
    ''' </summary>
    Public Function GetQuadro6_3(turma As String, level As DW.LevelEnum) As DataTable
        Return GetAvaliacoesPorGenero(GetAlunosTurmaInscritosComNotas(turma), GetAlunosAnoInscritosComNotas(), False)
    End Function

    Public Function GetQuadro6_3_2(turma As String, level As DW.LevelEnum) As DataTable
        Dim alunos = GetAlunosTurmaInscritosComNotas(turma)
        ' Escalões are read from the class students only, so the year figures are grouped by the
        ' escalões present in the class.
        Dim listaDeEscaloes As List(Of String) = alunos.GetEscaloesASE().ToList()
        Return GetAvaliacoesPorEscalaoASE(alunos, GetAlunosAnoInscritosComNotas(), listaDeEscaloes, False)
    End Function

    Public Function GetDAD2(turma As String) As DataTable
        Return GetPercentagemNotas(GetAlunosTurmaInscritosComNotas(turma), turma)
    End Function

    ''' <summary>
    ''' Success and failure per discipline over the class's own discipline list.
    ''' </summary>
    Public Function GetDAD3(turma As String) As DataTable
        Return GetSucessoInsucesso(GetListaDeDisciplinas(turma), GetAlunosTurmaInscritosComNotas(turma))
    End Function

    Public Function GetDAD4(turma As String) As DataTable
        Return GetPercentagemNegativasPorGenero(GetAlunosTurmaInscritosComNotas(turma), False)
    End Function


    ''' <summary>
    ''' Returns one grade-sheet table per page of disciplines; each row is a student in name order,
    ''' with one grade per discipline, then average, number of negatives and absences.
    ''' </summary>
    Public Function GetDAA(turma As String) As List(Of DataTable)

        Dim list As New List(Of DataTable)

        Dim listaDeDisciplinas = GetListaDeDisciplinas(turma)
        Dim alunos = GetAlunosTurmaInscritosComNotas(turma).OrderBy(Function(x) x.Nome)

        ' Example: 20 disciplines with a page maximum of 12 give Ceiling(1.67) = 2 pages; with no
        ' disciplines the result would be 0, so it is forced to 1 and a single table of padding
        ' columns is still returned.
        Dim tamanho = Math.Ceiling(listaDeDisciplinas.Count / GetNumeroMaximoDeDisciplinasNew())
        If tamanho = 0 Then tamanho = 1
        For i = 1 To tamanho
            Dim tabela As DataTable

            Dim columns As New List(Of String)

            ' Take always reads from the front of listaDeDisciplinas; the RemoveRange at the end
            ' of each page is what advances to the next page.
            Dim subList = listaDeDisciplinas.Take(GetNumeroMaximoDeDisciplinasNew())
            ' On the second page of the example, 8 disciplines leave 4 empty columns, so every
            ' page has the same column count.
            Dim disciplinasVazias = GetNumeroMaximoDeDisciplinasNew() - subList.Count()

            For x = 1 To subList.Count
                columns.Add("NotaDisc" & x)
            Next
            For v = 1 To disciplinasVazias
                ' DataColumnCollection gives empty names default column names, so repeated padding
                ' entries don't clash.
                columns.Add("")
            Next
            tabela = New DataTable()
            tabela.Columns.Add("Aluno", GetType(String))
            columns.ForEach(Function(x) tabela.Columns.Add(x, GetType(String)))
            tabela.Columns.Add("Media", GetType(String))
            tabela.Columns.Add("NumNegativas", GetType(String))
            tabela.Columns.Add("Faltas", GetType(String))

            For Each a In alunos
                Dim innerlist As New List(Of String)
                innerlist.Add(StringExtensions.ReduzNomeEColocaPriLetraMaiuscula(a.Nome))
                For Each d In subList
                    Dim no = a.GetNotaDisciplina(d, Me.Periodo)

                    ' A grade of 0 is printed as -- rather than as a number.
                    innerlist.Add(If(no = 0, "--", no.ToString()))
                Next
                For v = 1 To disciplinasVazias
                    innerlist.Add("")
                Next

                Dim numNegativas = a.ContaNegativasAlunoNumeric(Me.Periodo)
                ' Absences are counted over the class's full discipline list, fetched again here,
                ' so the same total appears on every page.
                Dim faltas = a.ContaFaltasDisciplinas(Me.Periodo, {AbsenceTypeEnum.NA, AbsenceTypeEnum.INJ, AbsenceTypeEnum.PRESENT}, GetListaDeDisciplinas(turma).ToArray(), Armazem.Year)

                ' Zero negatives and zero absences print as blank, while a zero average prints as
                ' --.
                Dim numNegativastr = If(numNegativas = 0, "", numNegativas.ToString("0"))
                Dim mediaAluno = a.MediaAluno(Me.Periodo)
                Dim mediatr = If(mediaAluno = 0, "--", mediaAluno.ToString("0.00"))
                Dim faltastr = If(faltas = 0, "", faltas.ToString())

                innerlist.AddRange({mediatr, numNegativastr, faltastr})

                tabela.Rows.Add(innerlist.ToArray())
            Next
            ' Min covers the last page, where fewer disciplines than the maximum remain.
            listaDeDisciplinas.RemoveRange(0, Math.Min(listaDeDisciplinas.Count, GetNumeroMaximoDeDisciplinasNew()))
            list.Add(tabela)

        Next

        Return list
    End Function

    ''' <summary>
    ''' Descriptive statistics of every numeric grade for the period, with a class column and a year
    ''' column; if the class has no numeric grades, only the header columns are returned.
    ''' </summary>
    Public Function GetGtatistcsDAA(turma As String, level As DW.LevelEnum) As DataTable
        Dim table As New DataTable()
        table.Columns.Add("Descritor", GetType(String))
        table.Columns.Add("Turma", GetType(String))
        table.Columns.Add("Ano", GetType(String))

        Dim alunos = GetAlunosTurmaInscritosComNotas(turma)
        Dim alunosAnoComNotas = GetAlunosAnoInscritosComNotas()

        Dim arr() As Double = alunos.GetNotasNumericasToArray(Me.Periodo)
        Dim arrAno() As Double = alunosAnoComNotas.GetNotasNumericasToArray(Me.Periodo)

        If arr.Count > 0 Then
            table.Rows.Add(
            New String() {"Média", Average.Mean(arr).ToString("0.0"), Average.Mean(arrAno).ToString("0.0")})
            ' When several modes exist, only the first one is shown.
            table.Rows.Add(
            New String() {"Moda", Average.Modes(arr).FirstOrDefault.ToString("0.0"), Average.Modes(arrAno).FirstOrDefault.ToString("0.0")})
            table.Rows.Add(
            New String() {"Desvio padrão", Spread.StandardDeviation(arr).ToString("0.0"), Spread.StandardDeviation(arrAno).ToString("0.0")})
            table.Rows.Add(
            New String() {"Mínimo", arr.Min().ToString("0.0"), arrAno.Min().ToString("0.0")})
            ' The quartile functions receive the grades sorted ascending.
            table.Rows.Add(
            New String() {"1.º quartil", Quartiles.LowerQuartile(arr.OrderBy(Function(x) x)).ToString("0.0"), Quartiles.LowerQuartile(arrAno.OrderBy(Function(x) x)).ToString("0.0")})
            table.Rows.Add(
            New String() {"Mediana", Average.Median(arr).ToString("0.0"), Average.Median(arrAno).ToString("0.0")})
            table.Rows.Add(
            New String() {"3.º quartil", Quartiles.UpperQuartile(arr.OrderBy(Function(x) x)).ToString("0.0"), Quartiles.UpperQuartile(arrAno.OrderBy(Function(x) x)).ToString("0.0")})
            table.Rows.Add(
            New String() {"Máximo", arr.Max().ToString("0.0"), arrAno.Max().ToString("0.0")})
        End If


        Return table
    End Function
    ''' <summary>
    ''' Builds the lettered notes under the grade sheet: quantitative count, students without
    ''' quantitative grades, common alíneas, merit list, then DL54 details; letters are requested
    ''' from alineasHelper in that order.
    ''' </summary>
    Public Function GetDetailsDAA(idTurma As String, alineasHelper As AlineasHelper) As DataTable
        Dim alunosTurma As List(Of DW.Entities.Student) = GetAlunosTurmaInscritos(idTurma).ToList()

        Dim alunosQuantitativosTurma As List(Of DW.Entities.Student) = alunosTurma.ComNotasNumericas(Me.Periodo).ToList()

        Dim table As New DataTable()
        table.Columns.Add("Alinea", GetType(String))
        table.Columns.Add("TituloAlinea", GetType(String))
        table.Columns.Add("Texto", GetType(String))

        Dim alinea = alineasHelper.GetNextAlinea()
        ' Only two values are given for three columns, so Texto stays empty on this row.
        table.Rows.Add(New Object() {alinea, "Número de alunos considerados (apenas notas quantitativas): " & alunosQuantitativosTurma.CountDistinct()})

        ' Keeps students outside the quantitative set who either have grades but none of them
        ' quantitative, or have alíneas and no quantitative grade; sorted by student number.
        Dim alunosSemAlgumaNota = (From al As Student In alunosTurma.Except(alunosQuantitativosTurma) Where (al.TenhoNotas(Me.Periodo) AndAlso Not al.TenhoNotasQuantitativas(Me.Periodo)) OrElse ((Not al.TenhoNotasQuantitativas(Me.Periodo)) AndAlso (al.TenhoAlineas(Me.Periodo)))).OrderBy(Function(x) x.Number).ToList()

        alinea = alineasHelper.GetNextAlinea()
        ' With nobody to list, a single row keeps the section with count 0; otherwise each student
        ' gets a row repeating the same title and count.
        If alunosSemAlgumaNota.Count = 0 Then
            table.Rows.Add(New Object() {alinea, "Alunos não avaliados quantitativamente: " & alunosSemAlgumaNota.Count, ""})
        End If
        For Each aluno In alunosSemAlgumaNota
            Dim lista As New List(Of String)
            If aluno.Matricula.CEI Then lista.Add("Aluno CEI")
            If aluno.TenhoAlineas(Me.Periodo) Then lista.Add("Com alíneas")
            table.Rows.Add(New Object() {alinea, "Alunos não avaliados quantitativamente: " & alunosSemAlgumaNota.Count,
                                         StringToBoldHTML(aluno.Number) & " - " & StringToBoldHTML(StringExtensions.ReduzNomeEColocaPriLetraMaiuscula(aluno.Nome)) &
                                         ", " & StringToSmallItalycHTML(" (" & String.Join(",", lista) & ")")})
        Next
        ' idTurma is converted to an integer for TurmaService; the result tells Alineas_Comum
        ' whether the class has a behaviour configuration.
        Dim hasConfig = (New InovarServices.EnsinoBasico.TurmaService()).TurmaTemConfigComportamento(StringExtensions.CInteger(idTurma))
        Me.Alineas_Comum(table, idTurma, alunosTurma, hasConfig, alineasHelper)
        alinea = alineasHelper.GetNextAlinea()

        Dim moralNames As New List(Of String)
        ' When moral is False, the moral discipline names are collected and excluded from both the
        ' merit selection and each listed average.
        If Not moral Then
            moralNames = DW.Utils.NomeDisciplinasMoral()
        End If
        Dim QuadroMeritoAlunos As IEnumerable(Of Student) = DW.StudentExtensions.DoQuadroDeMerito(alunosQuantitativosTurma, Me.Periodo, notaMerito, moralNames.ToArray())

        Dim QuadroMeritoAlunosOrdened = QuadroMeritoAlunos.OrderBy(Function(x) x.Nome)

        ' Same pattern as above: one row with count 0 when the merit list is empty.
        If Not QuadroMeritoAlunosOrdened.Any() Then
            table.Rows.Add(New Object() {alinea, "Alunos com média ≥ " & notaMerito & " : " & QuadroMeritoAlunosOrdened.Count(),
                                         ""})
        Else

            For Each aluno In QuadroMeritoAlunosOrdened

                ' Example: grades 4, 5, 5, 4 give a mean of 4.50, listed as 4 disciplines.
                Dim arrNotas() As Double = aluno.RatesToDoubleArray(Me.Periodo, False, moralNames.ToArray())
                Dim numDiscNota = arrNotas.Count

                table.Rows.Add(New Object() {alinea, "Alunos com média ≥ " & notaMerito & " : " & QuadroMeritoAlunosOrdened.Count(),
                                             String.Format("{0} - {1}, {2} ({3} disciplinas)",
                                                           StringToBoldHTML(aluno.Number),
                                                           StringToBoldHTML(aluno.Nome),
                                                           Statistical.Average.Mean(arrNotas).ToString("0.00"), numDiscNota)})
            Next

        End If

        Me.GetDetalhesDL54(table, alineasHelper)
        Return table
    End Function
    ''' <summary>
    ''' Returns three summary rows per page: class average per discipline, year average per
    ''' discipline, and their difference, each row ending with the overall average.
    ''' </summary>
    Public Function GetDAATotais(turma As String, level As DW.LevelEnum) As List(Of DataTable)

        Dim list As New List(Of DataTable)

        Dim alunos = GetAlunosTurmaInscritosComNotas(turma)
        Dim alunosAno = GetAlunosAnoInscritosComNotas()
        Dim listaDeDisciplinas = GetListaDeDisciplinas(turma)

        ' Pages here hold 17 disciplines; 20 disciplines give 2 pages, one of 17 and one of 3.
        Dim tamanho = Math.Ceiling(listaDeDisciplinas.Count / 17)
        If tamanho = 0 Then tamanho = 1
        For i = 1 To tamanho
            Dim tabela As DataTable

            Dim columns As New List(Of String)

            Dim subList = listaDeDisciplinas.Take(Math.Min(17, listaDeDisciplinas.Count))
            Dim disciplinasVazias = GetNumeroMaximoDeDisciplinasNew() - subList.Count()

            For x = 1 To subList.Count
                columns.Add("NotaDisc" & x)
            Next
            For v = 1 To disciplinasVazias
                columns.Add("")
            Next
            tabela = New DataTable()
            ' Each row has one value fewer than the table has columns, so Neg is left empty.
            columns.ForEach(Function(x) tabela.Columns.Add(x, GetType(String)))

            tabela.Columns.Add("Media", GetType(String))
            tabela.Columns.Add("Neg", GetType(String))

            Dim innerlist As New List(Of String)

            Dim arrMediaTurma As New List(Of Double)
            For Each disciplina In subList
                Dim disciplinaMedia = alunos.MediaNotasNumericas(disciplina, Me.Periodo)

                innerlist.Add(disciplinaMedia.ToString("0.00"))
                arrMediaTurma.Add(disciplinaMedia)

            Next
            For v = 1 To disciplinasVazias
                innerlist.Add("")
            Next
            Dim mediaTurma = alunos.MediaNotasNumericas(Me.Periodo)
            innerlist.Add(mediaTurma.ToString("0.00"))
            tabela.Rows.Add(innerlist.ToArray())

            ' The class averages are kept for the difference row before the list is cleared and
            ' reused for the year.
            Dim arrMediaTurmaClone = arrMediaTurma.Clone()
            innerlist.Clear()
            arrMediaTurma.Clear()

            For Each disciplina In subList
                Dim disciplinaMedia = alunosAno.MediaNotasNumericas(disciplina, Me.Periodo)
                innerlist.Add(disciplinaMedia.ToString("0.00"))
                arrMediaTurma.Add(disciplinaMedia)
            Next
            For v = 1 To disciplinasVazias
                innerlist.Add("")
            Next
            Dim arrMediaAnoClone = arrMediaTurma.Clone()

            Dim mediaAno = alunosAno.MediaNotasNumericas(Me.Periodo)
            innerlist.Add(mediaAno.ToString("0.00"))
            tabela.Rows.Add(innerlist.ToArray())


            innerlist.Clear()
            arrMediaTurma.Clear()
            'add setema
            For x = 0 To arrMediaTurmaClone.Count - 1
                ' Example: a class average of 3.40 against a year average of 3.10 gives 0.30; a
                ' class below its year shows a negative value.
                Dim setema = arrMediaTurmaClone(x) - arrMediaAnoClone(x)
                innerlist.Add(setema.ToString("0.00"))
                arrMediaTurma.Add(setema)
            Next
            For v = 1 To disciplinasVazias
                innerlist.Add("")
            Next
            ' The overall difference uses the overall averages, not the mean of the per-discipline
            ' differences.
            innerlist.Add((mediaTurma - mediaAno).ToString("0.00"))
            tabela.Rows.Add(innerlist.ToArray())

            list.Add(tabela)

            ' Removes the disciplines just shown so that the next page's Take starts after them.
            listaDeDisciplinas.RemoveRange(0, Math.Min(17, listaDeDisciplinas.Count))
        Next

        Return list


    End Function

    ''' <summary>
    ''' Counts by sex over the class students with grades only.
    ''' </summary>
    Public Function GetTotalAlunosComNotasPorSexoString(turma As String) As String
        Dim alunosTurmaComNotas = GetAlunosTurmaInscritosComNotas(turma)

        Return GetTotalAlunosPorSexoString(alunosTurmaComNotas)
    End Function

End Class
