' Builds the per-class (turma) parts of the data-warehousing report: subject lists, DataTables
' that compare a class with its whole school year, grade-range percentages, counts of students by
' number of negative grades, and HTML-formatted alínea rows. It extends
' CRViewModelDataWareHousingBase and reads the period, the grade sets (_todasNotas,
' _todasNotasPositivas, _todasNotasNegativas), the period dates and Armazem from it. Each
' comparison table switches on the first-cycle flag between a percentage of positive grades and a
' mean of numeric grades. The alínea methods append (alínea, heading, detail) rows to a DataTable
' the caller owns, and they take their letters from one shared AlineasHelper, so the order of
' calls, as in Alineas_Comum, fixes the lettering.
Imports System.Data
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports DW
Imports DW.Entities
Imports DW.ApoiosWareHouse
Imports InovarAlunos.Relatorios.Crystal
Imports InovarDestaques
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports SubSonic
Imports System.Drawing
Imports Telerik.Reporting
Imports InovarPlanoCurricular.Notificar
Imports Caracterizacao
Imports ModalidadeEnum = DW.ModalidadeEnum
Imports System.Collections
Imports System.Linq
Imports Telerik.Web.UI
Imports InovarServices
Imports InovarServices.DadosBaseService

Public Class CRViewModelDataWareHousingTurmaBase
    Inherits CRViewModelDataWareHousingBase

#Region "Campos"
    ''' <summary>
    ''' Merit threshold. The constructor replaces a zero with the level's minimum, but SetNotaMerito
    ''' stores its value as given, zero included.
    ''' </summary>
    Protected Property notaMerito As Double = 0
    Protected Property moral As Boolean = True
    ''' <summary>
    ''' Chosen once at construction; GetDAD1 passes it on so first-cycle classes are scored by the
    ''' percentage of positive grades.
    ''' </summary>
    Private _isPrimeiroCiclo As Boolean
#End Region

#Region "Construtor"
    Sub New(tipoEnsino As TipoEnsino, l As LevelEnum, anoLetivo As Integer,
            p As PeriodoEB135, escolaAcores As Boolean, nif As String, notaMerito As Double, moral As Boolean, isPrimeiroCiclo As Boolean)
        ' The base class receives the single level twice, once as a one-element array and once as
        ' the current level.
        MyBase.New(tipoEnsino, {l}, l, anoLetivo, p, escolaAcores, nif)

        Me.notaMerito = If(notaMerito = 0, l.MinimoNotaMerito, notaMerito)
        Me.moral = moral
        Me._isPrimeiroCiclo = isPrimeiroCiclo

    End Sub
#End Region

#Region "Métodos"

    ''' <summary>
    ''' Unlike the constructor, this applies no zero-to-minimum fallback.
    ''' </summary>
    Public Sub SetNotaMerito(nota As Double)
        notaMerito = nota
    End Sub

    Public Sub SetVisibilidadeMoral(moral As Boolean)
        Me.moral = moral
    End Sub
#End Region

#Region "Métodos com informação da turma/disciplinas"
    Public Overridable Function GetAno() As String
        Return Level.NomeReduzido
    End Function

    ''' <summary>
    ''' Subject names come from the stored class, not from grades, deduplicated by name. Returns an
    ''' empty list when Armazem has no class for the id, so callers need no null check.
    ''' </summary>
    Public Function GetTodasDisciplinasTurma(turma As String) As List(Of String)
        Dim classe = Armazem.GetClasse(turma)
        If classe Is Nothing Then Return New List(Of String)
        Return classe.Disciplinas.Distinct(Of String)(Function(x) x.Nome).ToList()
    End Function

    ''' <summary>
    ''' This and the next two methods filter the class's enrolled students by the current period and
    ''' _todasNotas; they differ only in returning enrolments, names or abbreviations.
    ''' </summary>
    Public Function GetListaDisciplinasComNotas(turma As String) As List(Of MatriculaDisciplina)
        Return GetAlunosTurmaInscritos(turma).GetDisciplinasComNotas(Periodo, _todasNotas)
    End Function

    Public Function GetListaDeDisciplinas(turma As String) As List(Of String)
        Return GetAlunosTurmaInscritos(turma).GetNomesDisciplinasComNotas(Periodo, _todasNotas)
    End Function

    Public Function GetListaDeSiglasDisciplinas(turma As String) As List(Of String)
        Return GetAlunosTurmaInscritos(turma).GetSiglasDisciplinasComNotas(Periodo, _todasNotas)
    End Function

    Public Overridable Function GetNomeTurma(idTurma As Integer, tipoEnsino As TipoEnsino) As String
        Return Armazem.GetNomeTurma(idTurma, tipoEnsino)
    End Function

#Region "Métodos para relatórios (ver a partir da p. 21 do word)"
    ''' <summary>
    ''' Passes only subjects that have grades, a one-class list and only enrolled students with
    ''' grades, so the gama table covers this single class.
    ''' </summary>
    Public Overridable Function GetDAD1(turma As String) As DataTable
        Dim disciplinas = GetListaDeDisciplinas(turma)
        Return GetAvaliacoesPorGama(disciplinas, New List(Of String) From {turma}, GetAlunosTurmaInscritosComNotas(turma), _isPrimeiroCiclo)
    End Function

    ''' <summary>
    ''' Returns two rows, Masculino then Feminino. Every numeric column is stored as a string, and
    ''' the means and deviation are formatted to two decimals.
    ''' </summary>
    Protected Function GetAvaliacoesPorGenero(alunosTurma As List(Of Student), alunosAno As List(Of Student), isPrimeiroCiclo As Boolean) As DataTable

        Dim result As New DataTable()
        result.Columns.Add("Habilitacao", GetType(String))
        result.Columns.Add("TotalTurma", GetType(String))
        result.Columns.Add("TotalAno", GetType(String))
        result.Columns.Add("MediaTurma", GetType(String))
        result.Columns.Add("MediaAno", GetType(String))
        result.Columns.Add("Desvio", GetType(String))


        Dim alunosFemininos = alunosTurma.DoGenero(GenderEnum.Feminino).ToList()
        Dim alunosMasculinos = alunosTurma.DoGenero(GenderEnum.Masculino).ToList()

        Dim totalTurmaFemininos = alunosFemininos.CountDistinct()
        Dim totalTurmaMasculinos = alunosMasculinos.CountDistinct()

        Dim alunosAnoFemininos = alunosAno.DoGenero(GenderEnum.Feminino).ToList()
        Dim alunosAnoMasculinos = alunosAno.DoGenero(GenderEnum.Masculino).ToList()

        Dim totalAnoFemininos = alunosAnoFemininos.CountDistinct()
        Dim totalAnoMasculinos = alunosAnoMasculinos.CountDistinct()

        Dim mediaAlunosTurmaMasculinos As Double
        Dim mediaAlunosTurmaFemininos As Double

        Dim mediaAlunosAnoMasculinos As Double
        Dim mediaAlunosAnoFemininos As Double

        ' First-cycle classes are scored by the share of positive grades among all grades; the
        ' other cycles use the mean of numeric grades for the period.
        If isPrimeiroCiclo Then
            mediaAlunosTurmaMasculinos = alunosFemininos.PercentagemNotas(Periodo, _todasNotasPositivas, _todasNotas)
            mediaAlunosTurmaFemininos = alunosMasculinos.PercentagemNotas(Periodo, _todasNotasPositivas, _todasNotas)

            mediaAlunosAnoMasculinos = alunosAnoFemininos.PercentagemNotas(Periodo, _todasNotasPositivas, _todasNotas)
            mediaAlunosAnoFemininos = alunosAnoMasculinos.PercentagemNotas(Periodo, _todasNotasPositivas, _todasNotas)
        Else
            mediaAlunosTurmaMasculinos = alunosFemininos.MediaNotasNumericas(Periodo)
            mediaAlunosTurmaFemininos = alunosMasculinos.MediaNotasNumericas(Periodo)

            mediaAlunosAnoMasculinos = alunosAnoFemininos.MediaNotasNumericas(Periodo)
            mediaAlunosAnoFemininos = alunosAnoMasculinos.MediaNotasNumericas(Periodo)
        End If


        Dim mediaTotalTurma As Double = (mediaAlunosTurmaMasculinos + mediaAlunosTurmaFemininos) / 2
        Dim mediaTotalAno As Double = (mediaAlunosAnoMasculinos + mediaAlunosAnoFemininos) / 2

        Dim desvioTurmaFemininos As Double = mediaAlunosTurmaFemininos - mediaAlunosAnoFemininos
        Dim desvioAnoMasculinos As Double = mediaAlunosTurmaMasculinos - mediaAlunosAnoMasculinos

        result.Rows.Add("Masculino", totalTurmaFemininos, totalAnoFemininos, mediaAlunosTurmaMasculinos.ToString("0.00"), mediaAlunosAnoMasculinos.ToString("0.00"), desvioAnoMasculinos.ToString("0.00"))
        result.Rows.Add("Feminino", totalTurmaMasculinos, totalAnoMasculinos, mediaAlunosTurmaFemininos.ToString("0.00"), mediaAlunosAnoFemininos.ToString("0.00"), desvioTurmaFemininos.ToString("0.00"))

        Return result
    End Function

    ''' <summary>
    ''' Returns one row per entry of escaloes, in the given order, even when no student holds that
    ''' escalão. Totals use Count() rather than CountDistinct, and Desvio is the class value minus
    ''' the year value.
    ''' </summary>
    Protected Function GetAvaliacoesPorEscalaoASE(alunosTurma As List(Of Student), alunosAno As List(Of Student), escaloes As List(Of String), isPrimeiroCiclo As Boolean) As DataTable

        Dim result As New DataTable()
        result.Columns.Add("Habilitacao", GetType(String))
        result.Columns.Add("TotalTurma", GetType(Integer))
        result.Columns.Add("TotalAno", GetType(Integer))
        result.Columns.Add("MediaTurma", GetType(String))
        result.Columns.Add("MediaAno", GetType(String))
        result.Columns.Add("Desvio", GetType(String))

        For Each escalao As String In escaloes

            ' The same escalão filter runs on the class list and on the year list, so both columns
            ' describe the same group.
            Dim alunosTurmaComEscalao = alunosTurma.ComASE(escalao)
            Dim alunosAnoComEscalao = alunosAno.ComASE(escalao)

            Dim mediaAlunosTurmaComEscalao As Double
            Dim mediaAlunosAnoComEscalao As Double
            If isPrimeiroCiclo Then
                mediaAlunosTurmaComEscalao = alunosTurmaComEscalao.PercentagemNotas(Periodo, _todasNotasPositivas, _todasNotas)
                mediaAlunosAnoComEscalao = alunosAnoComEscalao.PercentagemNotas(Periodo, _todasNotasPositivas, _todasNotas)
            Else
                mediaAlunosTurmaComEscalao = alunosTurmaComEscalao.MediaNotasNumericas(Periodo)
                mediaAlunosAnoComEscalao = alunosAnoComEscalao.MediaNotasNumericas(Periodo)
            End If

            Dim desvio As Double = (mediaAlunosTurmaComEscalao - mediaAlunosAnoComEscalao)

            result.Rows.Add(escalao, alunosTurmaComEscalao.Count(), alunosAnoComEscalao.Count(), mediaAlunosTurmaComEscalao.ToString("0.00"), mediaAlunosAnoComEscalao.ToString("0.00"), desvio.ToString("0.00"))
        Next

        Return result
    End Function

    ''' <summary>
    ''' Builds a single-row table. idTurma is passed to every range percentage. With no numeric
    ''' grades the Media column reads 0.00, because Mean is only called on a non-empty array.
    ''' </summary>
    Protected Function GetPercentagemNotas(alunos As List(Of Student), idTurma As String) As DataTable
        Dim result As New DataTable()
        result.Columns.Add("NotaUm", GetType(String))
        result.Columns.Add("NotaUDois", GetType(String))
        result.Columns.Add("NotaTres", GetType(String))
        result.Columns.Add("NotaQuatro", GetType(String))
        result.Columns.Add("NotaCinco", GetType(String))
        result.Columns.Add("Media", GetType(String))

        ' Requires at least five grade ranges. Ranges 0 to 4 fill NotaUm to NotaCinco in that
        ' order. The last column is the mean of all numeric grades for the period.
        result.Rows.Add(alunos.PercentagemNotas(Periodo, intervalosNotas(0).Gama.ToArray(), _todasNotas, idTurma).ToString("0.00"),
                        alunos.PercentagemNotas(Periodo, intervalosNotas(1).Gama.ToArray(), _todasNotas, idTurma).ToString("0.00"),
                        alunos.PercentagemNotas(Periodo, intervalosNotas(2).Gama.ToArray(), _todasNotas, idTurma).ToString("0.00"),
                        alunos.PercentagemNotas(Periodo, intervalosNotas(3).Gama.ToArray(), _todasNotas, idTurma).ToString("0.00"),
                        alunos.PercentagemNotas(Periodo, intervalosNotas(4).Gama.ToArray(), _todasNotas, idTurma).ToString("0.00"),
                        If(alunos.GetNotasNumericasToArray(Periodo).Any, Statistical.Average.Mean(alunos.GetNotasNumericasToArray(Periodo)), New Double).ToString("0.00"))

        Return result
    End Function

    ''' <summary>
    ''' Returns seven rows. The first six count students with exactly 0, 1, 2, 3, 4 and 5 negatives
    ''' in the period, and a final "&gt;5" row counts those above five.
    ''' </summary>
    Protected Overridable Function GetPercentagemNegativasPorGenero(alunos As List(Of Student), apenasNegativasNumericas As Boolean) As DataTable

        Dim result As New DataTable()
        result.Columns.Add("NumNegativas", GetType(String))
        result.Columns.Add("NumAlunos", GetType(String))
        result.Columns.Add("PercentagemAlunos", GetType(String))

        Dim alunosFemininos = alunos.DoGenero(GenderEnum.Feminino)
        Dim alunosMasculinos = alunos.DoGenero(GenderEnum.Masculino)
        Dim valorMaisCincoNegativasFem As Double
        Dim valorMaisCincoNegativasMasc As Double

        Dim The5 As Integer
        The5 = 0
        ' The bound is inclusive, so the value 5 gets its own row before the ">5" row.
        While (The5 <= 5)

            Dim alunosFemininosComNotas = alunosFemininos.ComTotalNotasIgualA(Periodo, The5, _todasNotasNegativas)
            Dim alunosMasculinosComNotas = alunosMasculinos.ComTotalNotasIgualA(Periodo, The5, _todasNotasNegativas)

            Dim numAlunosFem As Double = alunosFemininosComNotas.CountDistinct()
            Dim numAlunosMasc As Double = alunosMasculinosComNotas.CountDistinct()

            ' NumAlunos reads "female - male". For example, 3 girls and 2 boys with exactly one
            ' negative give "3 - 2", and the percentage uses their sum, 5, against the distinct
            ' count of the whole list.
            result.Rows.Add(The5.ToString(), numAlunosFem & " - " & numAlunosMasc, DW.Utils.Percent(numAlunosFem + numAlunosMasc, alunos.CountDistinct()).ToString("0.0"))
            The5 += 1
        End While

        ' The strictly-greater-than-5 filter keeps this row separate from the exactly-5 row above.
        valorMaisCincoNegativasFem = alunosFemininos.ComTotalNotasSuperiorA(Periodo, 5, _todasNotasNegativas).CountDistinct()
        valorMaisCincoNegativasMasc = alunosMasculinos.ComTotalNotasSuperiorA(Periodo, 5, _todasNotasNegativas).CountDistinct()

        result.Rows.Add(">5", valorMaisCincoNegativasFem & " - " & valorMaisCincoNegativasMasc, DW.Utils.Percent(valorMaisCincoNegativasFem + valorMaisCincoNegativasMasc, alunos.CountDistinct()).ToString("0.0"))

        Return result

    End Function

#End Region

#End Region

#Region "Métodos para iniciar as alíneas (ver a partir da p. 37 do word)"

#Region "Faltas"

    ''' <summary>
    ''' Uses two consecutive alíneas, half limit first and then full limit. Absences are counted
    ''' from the start of the first period to the end of the current one, so the totals accumulate
    ''' across periods.
    ''' </summary>
    Protected Sub Alineas_AtingiramFaltas(ByRef result As DataTable, idTurma As String, alunos As List(Of Student), disciplinas As String(), limitesDisciplina As Dictionary(Of String, Integer),
                                          alineasHelper As AlineasHelper, tiposFaltas As AbsenceTypeEnum(), Optional ByVal idsRecuperadas As List(Of Integer) = Nothing)

        ' The heading notes "only unjustified and disciplinary" when the absence types exclude the
        ' justified FADM/FINJ type.
        Dim apenasFI_FD As Boolean = Not tiposFaltas.Contains(AbsenceTypeEnum.FaltasJustificadasFADM_FINJ_PorParteDoAluno) 'Apenas FI e FD

        Dim alinea As String = alineasHelper.GetNextAlinea()
        Dim alunosMetadeLimiteFaltas = alunos.QueAtingiramMetadeLimiteDeFaltas(limitesDisciplina, tiposFaltas, disciplinas, _inicioPrimeiroPeriodo, _fimPeriodo, idsRecuperadas)
        Alineas_AtingiramFaltasFill(result, alinea, alunosMetadeLimiteFaltas, True, apenasFI_FD)

        alinea = alineasHelper.GetNextAlinea()
        Dim alunosLimiteFaltas = alunos.QueAtingiramLimiteDeFaltas(limitesDisciplina, tiposFaltas, disciplinas, _inicioPrimeiroPeriodo, _fimPeriodo, idsRecuperadas)
        Alineas_AtingiramFaltasFill(result, alinea, alunosLimiteFaltas, False, apenasFI_FD)

    End Sub

    ''' <summary>
    ''' Rows are ordered by student name. Each row carries the alínea letter and the heading, and
    ''' its detail column lists the student followed by the affected subjects in small italic HTML.
    ''' </summary>
    Private Sub Alineas_AtingiramFaltasFill(ByRef result As DataTable, alinea As String, alunos As IEnumerable(Of AtingiuLimitesFaltasAluno), isMetade As Boolean, apenasFI_FD As Boolean)

        Dim noFI_FD As String = If(apenasFI_FD, " (apenas faltas injustificadas e disciplinares)", "")
        Dim linha1 As String = String.Format(If(isMetade, "Alunos que atingiram ou ultrapassaram metade do limite de faltas{0}: ", "Alunos que atingiram ou ultrapassaram o limite de faltas{0}: "), noFI_FD)
        ' An empty result still adds one row with a blank detail, so the heading appears in the
        ' report.
        If alunos.Count = 0 Then result.Rows.Add(alinea, linha1, "")

        For Each a As AtingiuLimitesFaltasAluno In alunos.OrderBy(Of String)(Function(x) x.Aluno.Nome)
            result.Rows.Add(alinea, linha1, AlineasGetAlunoAsString(a.Aluno) + ", " + StringToSmallItalycHTML(String.Join(", ", a.Faltas.Select(Of String)(Function(x) x.DescricaoDisciplina()))))
        Next

    End Sub

#End Region

#Region "Comportamento"

    ''' <summary>
    ''' With a behaviour configuration the class gets two alíneas, positive then negative; without
    ''' one it gets a single combined alínea. The heading shows the number of students, and entries
    ''' are sorted by Item2, the name passed to AlineasGetAlunoAsString.
    ''' </summary>
    Protected Sub Alineas_Comportamentos(ByRef result As DataTable, alineasHelper As AlineasHelper, alunos As IEnumerable(Of Student), turmaTemConfigComportamento As Boolean)

        Dim alinea As String
        If turmaTemConfigComportamento Then
            alinea = alineasHelper.GetNextAlinea
            Dim aux = alunos.ComComportamentosPositivosAsTuple(_inicioPeriodo, _fimPeriodo).OrderBy(Function(x) x.Item2)
            ' An empty list adds only the heading with a count of 0, and the loop below then adds
            ' nothing.
            If Not aux.Any Then result.Rows.Add(alinea, "Alunos para os quais foram feitos registos de comportamento positivo: " & aux.Count, "")
            For Each al In aux
                result.Rows.Add(alinea, "Alunos para os quais foram feitos registos de comportamento positivo: " & aux.Count, AlineasGetAlunoAsString(al.Item1, al.Item2) + AddWithSpacesHTML(StringToSmallItalycHTML("(" & String.Join(", ", al.Item3) & ")"), 2))
            Next

            alinea = alineasHelper.GetNextAlinea
            Dim aux2 = alunos.ComComportamentosNegativosAsTuple(_inicioPeriodo, _fimPeriodo).OrderBy(Function(x) x.Item2)
            ' Exit Sub only ends the method early; the negative alínea is the last step of this
            ' branch anyway.
            If Not aux2.Any Then result.Rows.Add(alinea, "Alunos para os quais foram feitos registos de comportamento negativo: " & aux2.Count, "") : Exit Sub
            For Each ad In aux2
                result.Rows.Add(alinea, "Alunos para os quais foram feitos registos de comportamento negativo: " & aux2.Count, AlineasGetAlunoAsString(ad.Item1, ad.Item2) + AddWithSpacesHTML(StringToSmallItalycHTML("(" & String.Join(", ", ad.Item3) & ")"), 2))
            Next
        Else
            alinea = alineasHelper.GetNextAlinea
            Dim aux3 = alunos.ComComportamentosAsTuple(_inicioPeriodo, _fimPeriodo).OrderBy(Function(x) x.Item2)
            ' As above, this is the last step of the else branch, so leaving here skips only the
            ' empty loop.
            If Not aux3.Any Then result.Rows.Add(alinea, "Alunos para os quais foram feitos registos de comportamento: " & aux3.Count, "") : Exit Sub
            For Each ad In aux3
                result.Rows.Add(alinea, "Alunos para os quais foram feitos registos de comportamento: " & aux3.Count, AlineasGetAlunoAsString(ad.Item1, ad.Item2) + AddWithSpacesHTML(StringToSmallItalycHTML("(" & String.Join(", ", ad.Item3) & ")"), 2))
            Next
        End If

    End Sub

#End Region

#Region "Disciplinares"

    ''' <summary>
    ''' Unlike the absence-limit alíneas, this counts disciplinary absences only within the current
    ''' period. Students with no such absence are left out, and the heading count is the number of
    ''' students listed.
    ''' </summary>
    Protected Sub Alineas_FaltasFD(ByRef result As DataTable, alinea As String, alunos As IEnumerable(Of Student))

        Dim aux As New List(Of Alineas_AlunoLinhas)
        For Each a As Student In alunos.OrderBy(Of String)(Function(x) x.Nome)
            Dim totalFaltas As Integer = 0
            Dim collAlinhas As New Alineas_AlunoLinhas()
            ' Subjects are visited in name order and only those with a non-zero count become
            ' sub-lines. A student with 2 in one subject and 1 in another gets a line ending in ":
            ' 3", then "Subject: 2" and "Subject: 1".
            For Each Dis As MatriculaDisciplina In a.Disciplinas.OrderBy(Of String)(Function(x) x.Nome)
                Dim countTiposFaltas As Integer = a.CountAbsences(Dis, _inicioPeriodo, _fimPeriodo, {AbsenceTypeEnum.FaltasDisciplinares_FD_PorParteDoAluno}, Nothing)
                If countTiposFaltas <> 0 Then
                    totalFaltas += countTiposFaltas
                    collAlinhas.Linhas.Add(Dis.Nome & ": " & countTiposFaltas)
                End If
            Next
            If totalFaltas <> 0 Then
                collAlinhas.Aluno = AlineasGetAlunoAsString(a.Number, a.Nome) & ": " & totalFaltas
                aux.Add(collAlinhas)
            End If
        Next
        If aux.Count = 0 Then result.Rows.Add(alinea, "Alunos com faltas disciplinares: " & aux.Count, "")
        ' Each student's summary row comes before that student's per-subject rows, and all of them
        ' repeat the same alínea and heading.
        For Each a As Alineas_AlunoLinhas In aux
            result.Rows.Add(alinea, "Alunos com faltas disciplinares: " & aux.Count, a.Aluno)
            For Each Linha As String In a.Linhas
                result.Rows.Add(alinea, "Alunos com faltas disciplinares: " & aux.Count, Linha)
            Next
        Next
    End Sub

#End Region

#Region "Outros"
    Protected Function AlineasGetAlunoAsString(aluno As Student) As String
        Return AlineasGetAlunoAsString(aluno.Number, aluno.Nome)
    End Function

    ''' <summary>
    ''' The number and the name are each wrapped in bold HTML and joined by " - "; the name first
    ''' goes through su.ReduzNomeEColocaPriLetraMaiuscula.
    ''' </summary>
    Protected Function AlineasGetAlunoAsString(number As String, name As String) As String
        Return StringToBoldHTML(number) + " - " + StringToBoldHTML(su.ReduzNomeEColocaPriLetraMaiuscula(name))
    End Function

    ''' <summary>
    ''' Collects one student's summary line and detail lines, so students with no disciplinary
    ''' absences can be dropped before any row is written.
    ''' </summary>
    Friend Class Alineas_AlunoLinhas
        Public Property Aluno As String
        Public Property Linhas As New List(Of String)
    End Class
#End Region

#End Region

#Region "Percentagem de notas por disciplina"
    ''' <summary>
    ''' Combines the subjects that have grades with the enrolled students that have grades, and
    ''' returns the byte array produced by GetGraficoIntervaloNotasPorDisciplina.
    ''' </summary>
    Public Function GetGraficoIntervaloNotas(ByVal turma As String) As Byte()
        Dim alunos = GetAlunosTurmaInscritosComNotas(turma)
        Return GetGraficoIntervaloNotasPorDisciplina(GetListaDeDisciplinas(turma), alunos)
    End Function
#End Region

#Region "Site"
    ''' <summary>
    ''' Fixed limit of 17 that subclasses may override.
    ''' </summary>
    Public Overridable Function GetNumeroMaximoDeDisciplinasNew() As Integer
        Return 17
    End Function
#End Region

#Region "Total Alunos Por Sexo"

    Protected Function GetTotalAlunosPorSexoString(alunos As List(Of Student)) As String
        Return "(" & alunos.DoGenero(GenderEnum.Feminino).CountDistinct() & "M - " & alunos.DoGenero(GenderEnum.Masculino).CountDistinct() & "F)"
    End Function

#End Region

#Region "Acessos"

#Region "PassagemAnos"
    ''' <summary>
    ''' CalculoAverbamentoEstatistico returns a map from student numbers to a flag. Only the keys
    ''' flagged True are kept, and the class students whose Number, converted with su.CInteger, is
    ''' among them are returned as (number, name) pairs.
    ''' </summary>
    Private Function DaPrevisaoAlunosQueReprovamSecundario(turma As String) As List(Of Tuple(Of String, String))
        Dim alunosReprovam = New CalculoAverbamentoEstatistico().Calcular(CInt(turma), Periodo, True)
        Dim alunosReprovamSecundario = alunosReprovam.Where(Function(x) x.Value = True).Select(Function(x) x.Key).ToList()
        Dim alunosComReprovacaoSecundario = New List(Of Tuple(Of String, String))
        For Each al As Student In GetAlunosTurma(turma, TIPO_ENSINO).Where(Function(x) alunosReprovamSecundario.Contains(su.CInteger(x.Number)))
            alunosComReprovacaoSecundario.Add(Tuple.Create(al.Number.ToString(), al.Nome))
        Next
        Return alunosComReprovacaoSecundario
    End Function
#End Region

#End Region

#Region "Métodos estáticos"
    ''' <summary>
    ''' Intersect keeps the order of the first list and drops duplicates. A class with two or more
    ''' of these subjects gets its own subjects back. Otherwise the year-wide list is used, and when
    ''' that list has exactly one or none the result is topped up.
    ''' </summary>
    Friend Shared Function GetDisciplinasPT_MAT(ByVal listaDisciplinasTurma As List(Of String), ByVal listaTodasDisciplinasTurma As List(Of String)) As List(Of String)
        Dim disciplinasPT_MAT = {"Português", "Matemática", "Língua Portuguesa", "Português Língua Não Materna", "Matemática A", "Matemática B"}
        Dim da = listaDisciplinasTurma.Intersect(disciplinasPT_MAT).ToList()

        'Se não tiver mais do que um PT_MAT nas disciplinas da turma, vai verificar se, noutra turma do Ano, existe apenas um
        If da.Count <= 1 Then
            da = listaTodasDisciplinasTurma.Intersect(disciplinasPT_MAT).ToList()

            'Se, noutra turma do Ano, existir apenas 1: vai ver se é de Matemática.
            '   Se for, mostra a de Português
            '   Se não for, mostra a de Matemática
            If da.Count = 1 Then
                ' Example: if the year only has "Matemática A", it starts with "Matem", so
                ' "Português" is added and the result is {"Matemática A", "Português"}.
                If da.Any(Function(x) x.StartsWith("Matem")) Then 'Matemática; Matemática A; Matemática B
                    da.Add("Português")
                Else
                    da.Add("Matemática")
                End If

                '...ou, se não existir nenhuma noutra turma, adiciona Português e Matemática
            ElseIf da.Count = 0 Then
                da.AddRange(New String() {"Português", "Matemática"})
            End If
        End If

        Return da
    End Function
#End Region

#Region "Habilitações e alíneas comuns"

    ''' <summary>
    ''' Builds one row per schooling level (habilitação literária) of the students' mothers
    ''' (porMae), fathers, or with porEncarregado their guardians, in the levels' order, with class
    ''' and year totals and values formatted "0.00"; students without a level are left out.
    ''' First-cycle classes use the percentage of positive grades instead of a numeric average.
    ''' Desvio is the class value minus the year value.
    ''' </summary>
    Protected Function GetAvaliacoesPorHabilitacao(alunosTurma As List(Of Student), alunosAno As List(Of Student), porEncarregado As Boolean, porMae As Boolean, isPrimeiroCiclo As Boolean) As DataTable

        Dim result As New DataTable()
        result.Columns.Add("Habilitacao", GetType(String))
        result.Columns.Add("TotalTurma", GetType(Integer))
        result.Columns.Add("TotalAno", GetType(Integer))
        result.Columns.Add("MediaTurma", GetType(String))
        result.Columns.Add("MediaAno", GetType(String))
        result.Columns.Add("Desvio", GetType(String))

        ' Guardian takes precedence; porMae only matters when porEncarregado is False, and False
        ' selects the father.
        Dim parente = If(porEncarregado, ParenteHabilitacao.EncarregadoEducacao, If(porMae, ParenteHabilitacao.Mae, ParenteHabilitacao.Pai))
        ' The lookup is built from year and class students together, so the levels of either group
        ' produce rows.
        Dim habilitacoes = alunosAno.Union(alunosTurma).HabilitacoesDe(parente)

        ' Levels are sorted by Item2 and then by name, and Distinct keeps each level name once, in
        ' its first sorted position.
        For Each hab As String In habilitacoes.Values.OrderBy(Function(x) x.Item2).ThenBy(Function(x) x.Item1).Select(Function(x) x.Item1).Distinct()

            ' The loop value is copied into a local before the lambdas below capture it.
            Dim h = hab
            ' Students without an entry for the chosen parent fail ContainsKey and are counted
            ' under no level.
            Dim alunosTurmaComHabilitacao = alunosTurma.Where(Function(x) habilitacoes.ContainsKey(x.Id) AndAlso habilitacoes(x.Id).Item1 = h).ToList()
            Dim alunosAnoComHabilitacao = alunosAno.Where(Function(x) habilitacoes.ContainsKey(x.Id) AndAlso habilitacoes(x.Id).Item1 = h).ToList()

            Dim mediaTurma As Double
            Dim mediaAno As Double
            If isPrimeiroCiclo Then
                mediaTurma = alunosTurmaComHabilitacao.PercentagemNotas(Periodo, _todasNotasPositivas, _todasNotas)
                mediaAno = alunosAnoComHabilitacao.PercentagemNotas(Periodo, _todasNotasPositivas, _todasNotas)
            Else
                mediaTurma = alunosTurmaComHabilitacao.MediaNotasNumericas(Periodo)
                mediaAno = alunosAnoComHabilitacao.MediaNotasNumericas(Periodo)
            End If

            result.Rows.Add(h, alunosTurmaComHabilitacao.CountDistinct(), alunosAnoComHabilitacao.CountDistinct(), mediaTurma.ToString("0.00"), mediaAno.ToString("0.00"), (mediaTurma - mediaAno).ToString("0.00"))
        Next

        Return result
    End Function

    ''' <summary>
    ''' The alíneas every class report shares, in this order: half and full absence limit
    ''' (unjustified and disciplinary absences, by the class's per-subject limits of the period),
    ''' disciplinary absences, behaviour records and the DL 54 measures.
    ''' </summary>
    Protected Sub Alineas_Comum(ByRef result As DataTable, idTurma As String, alunos As List(Of Student), turmaTemConfigComportamento As Boolean, alineasHelper As AlineasHelper)
        ' The subject names and the per-subject absence limits for this period feed only the two
        ' absence-limit alíneas.
        Dim disciplinas = GetTodasDisciplinasTurma(idTurma).ToArray()
        Dim limites = Armazem.GetLimitesFaltasPorDisciplina(idTurma, Periodo, TIPO_ENSINO)
        Alineas_AtingiramFaltas(result, idTurma, alunos, disciplinas, limites, alineasHelper, {AbsenceTypeEnum.Injustificada, AbsenceTypeEnum.FaltasDisciplinares_FD_PorParteDoAluno})
        ' The disciplinary-absence alínea takes its letter here, after the two absence-limit
        ' letters and before the behaviour ones, so reordering these calls changes the letters.
        Alineas_FaltasFD(result, alineasHelper.GetNextAlinea(), alunos)
        Alineas_Comportamentos(result, alineasHelper, alunos, turmaTemConfigComportamento)
        GetDetalhesDL54(result, alineasHelper)
    End Sub

#End Region

End Class
