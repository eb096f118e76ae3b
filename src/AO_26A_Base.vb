' Abstract report button that builds a student's record for the "Registo biográfico (primário)"
' report and leaves the actual printing to subclasses. A click, or a call to Print, reads the
' selected student from the session. If no student is selected, it warns and stops; otherwise it
' passes the id to ImprimeMapa, which subclasses implement. Subclasses can call
' GetMatriculasParaRegisto to turn the student's enrolments into per-year rows with formatted
' grades, and GetENegativa to flag low marks. Print stores its flag in _send before running the
' click path, so ImprimeMapa can read it.
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarServices.Angola
Imports InovarDal

Public MustInherit Class AO_26A_Base
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Starts True and only Print changes it, so after Print(False) later direct clicks also see
    ''' False until Print is called again.
    ''' </summary>
    Protected _send As Boolean = True

#Region "Properties"
    Public Property HasObservacoes As Boolean

    Private _pdf As Byte()
    Private _Tipo As InovarMais.Core.[Shared].DownloadContentType
    Private _Extensao As String
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' The short name is built from Me.ToString() and the button text, which the
            ' constructor already passed through the same helper.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property
#End Region 'Properties

#Region "Interface"
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' The flag must be stored before the click runs, because the click ends in ImprimeMapa,
        ' which may read _send.
        _send = send
        Me.btPrint_Click()
    End Sub
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.EnsinoBasico}
        End Get
    End Property
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every enum value is first added as False, so callers find every key present; only
            ' Aluno is then switched to True.
            For Each Item In System.Enum.GetValues(GetType(ReportDataNeeded))
                ret(CType(CInt(Item), ReportDataNeeded)) = False
            Next
            ret(ReportDataNeeded.Aluno) = True
            Return ret
        End Get
    End Property
#End Region 'Interface

    Public Sub New()
        MyBase.New

        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO26A")
        Me.ButtonToolTip = "Registo biográfico (primário)"
        Me.SetActionToPrintClick(AddressOf btPrint_Click)
    End Sub

    Public Overridable Sub btPrint_Click()
        PrintInternal()
    End Sub
    Private Sub PrintInternal()
        Dim sessao = SessionHelper.GetFromSession
        ' A zero FK_Aluno means no student is selected, so the user gets a warning and ImprimeMapa
        ' is never called.
        If sessao.Report.FK_Aluno = 0 Then
            MyMsg.W("Não selecionou o(a) Aluno(a).")
            Return
        End If
        ImprimeMapa(sessao.Report.FK_Aluno)
    End Sub

    Protected MustOverride Sub ImprimeMapa(pkAluno As Integer)

    ''' <summary>
    ''' One row per qualifying enrolment. Grades are kept as display strings, already rounded or
    ''' replaced by "--".
    ''' </summary>
    Public Class RegistoAO26A
        Public Property AnoLetivo As String
        Public Property Classe As String
        Public Property Turma As String
        Public Property Numero As String
        Public Property Situacao As String
        Public Property Avaliacoes As List(Of rAvaliacaoAO26A)
        Public Property temExameRec As Boolean
        Public Property idAno As Integer
        Public Property ComExame As Boolean
        Public Property Averbamento As String

        Public Class rAvaliacaoAO26A
            Public Property MFD As String
            Public Property EXA As String
            Public Property MF As String
            Public Property EXAR As String
            Public Property Disciplina As String
        End Class
    End Class

    Protected Function GetMatriculasParaRegisto(idAluno As Integer) As List(Of RegistoAO26A)
        Dim mtrCol As New InovarDal.DALENSINOBASICO.MatriculaCollection
        mtrCol.Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno, idAluno).Load()
        Dim registos As New List(Of RegistoAO26A)
        Dim avalService As AvaliacaoPorAlunoBase = New AvaliacaoPorAluno2021
        ' Cache keyed by (subject, class, level) holding (matrix id, evaluation type id), so the
        ' services are queried once per combination across all enrolments.
        Dim infoDisciplinas As New Dictionary(Of Tuple(Of Integer, Integer, Integer), Tuple(Of Integer, Integer))
        ' Cache keyed by (class, subject, group) holding the result of avalService.Oficial.
        Dim disciplinaOficial As New Dictionary(Of Tuple(Of Integer, Integer, Integer), Boolean)
        For Each mtr As InovarDal.DALENSINOBASICO.Matricula In mtrCol
            ' Only enrolments whose Fk_Nivel is one of 69–74 produce a row; others are skipped.
            ' Rows follow the order in which the collection was loaded.
            If {69, 70, 71, 72, 73, 74}.IsIn(mtr.Fk_Nivel) Then
                ' For CEI or NEE students every subject is blanked without consulting either
                ' cache.
                Dim CEI As Boolean = mtr.Cei OrElse mtr.AlunoComNEE
                Dim turma As New InovarDal.DALENSINOBASICO.Turma(mtr.Fk_Turma)
                ' Decided by the class's Fk_Ano; it only changes how MFD is rounded below.
                Dim ComExame As Boolean = {74, 77, 80}.IsIn(turma.Fk_Ano)
                Dim aluno As AlunoAvaliar
                aluno = New AvaliacaoPorAluno().GetAluno2021(mtr.Fk_Aluno, turma.AnoLectivo, mtr.Fk_Turma)
                Dim averb = New InovarServices.Angola.CalculoDeAverbamentosAngola().GetAverbamento(mtr.Pk_Matricula, mtr.Fk_Turma, MomentoAverbamento.FinalAno)
                Dim l_Disc As New List(Of RegistoAO26A.rAvaliacaoAO26A)
                For Each disc As DisciplinaAvaliar In aluno.Disciplinas
                    Dim D As New RegistoAO26A.rAvaliacaoAO26A
                    Dim disciplinaVazio As Boolean = False
                    If CEI Then
                        disciplinaVazio = True
                    Else
                        Dim mapaKey As Tuple(Of Integer, Integer, Integer) = Tuple.Create(disc.DisciplinaId, mtr.Fk_Turma, mtr.Fk_Nivel)
                        Dim infoCR As Tuple(Of Integer, Integer) = Nothing
                        If Not infoDisciplinas.TryGetValue(mapaKey, infoCR) Then
                            Dim idCR As Integer = avalService.GetIdMatriz(disc.DisciplinaId, mtr.Fk_Turma, mtr.Fk_Nivel)
                            ' A matrix id of 0 yields type 0 without calling the curriculum
                            ' service.
                            Dim idTipoAvalDisc As Integer = If(idCR <> 0, New InovarServices.EnsinoBasico.CurriculosService().DaIDTipoAvaliacaoDisciplina(idCR, mtr.Fk_Nivel), 0)
                            infoCR = Tuple.Create(idCR, idTipoAvalDisc)
                            infoDisciplinas(mapaKey) = infoCR
                        End If
                        Dim curTpAval As Integer = If(infoCR IsNot Nothing, infoCR.Item2, 0)
                        Dim keyOficial As Tuple(Of Integer, Integer, Integer) = Tuple.Create(mtr.Fk_Turma, disc.DisciplinaId, disc.GrupoId)
                        Dim isOficial As Boolean = False
                        If Not disciplinaOficial.TryGetValue(keyOficial, isOficial) Then
                            isOficial = avalService.Oficial(mtr.Fk_Turma, disc.DisciplinaId, disc.GrupoId)
                            disciplinaOficial(keyOficial) = isOficial
                        End If
                        ' Blank only when the type is 5 and the subject is not official. For
                        ' example, type 5 with Oficial False is blank, while type 5 with Oficial
                        ' True shows grades.
                        disciplinaVazio = (curTpAval = 5 AndAlso Not isOficial)
                    End If
                    If disciplinaVazio Then
                        ' A blank subject keeps CT in MF and shows "--" in the other three
                        ' columns.
                        D.MF = disc.CT
                        D.MFD = "--"
                        D.EXA = "--"
                        D.EXAR = "--"
                    Else
                        ' Non-numeric MFD passes through unchanged. With exams it is rounded to
                        ' two decimals away from zero (9.125 becomes "9.13"); otherwise "N0" gives
                        ' a whole number (12.7 becomes "13").
                        If Not IsNumeric(disc.MFD) Then
                            D.MFD = disc.MFD
                        ElseIf ComExame Then
                            D.MFD = Math.Round(CDbl(disc.MFD), 2, MidpointRounding.AwayFromZero).ToString
                        Else
                            D.MFD = CDbl(disc.MFD).ToString("N0")
                        End If
                        D.EXA = disc.EXA
                        ' MF follows the same rule as MFD without exams: non-numeric text is kept,
                        ' numbers are shown with no decimals.
                        D.MF = If(Not IsNumeric(disc.MF), disc.MF, CDbl(disc.MF).ToString("N0"))
                        D.EXAR = disc.EXAR
                    End If
                    D.Disciplina = disc.Disciplina
                    l_Disc.Add(D)
                Next
                Dim r As New RegistoAO26A
                r.AnoLetivo = AngolaHelper.GetRealAnoLetivo(turma.AnoLectivo)
                r.Classe = New InovarDal.DALIDENT.NomeAnoEscolar(mtr.Fk_Nivel).NomeAbreviadoParaTurma
                r.Turma = turma.Designacao
                r.Numero = CStr(mtr.NumeroOrdemTurma)
                r.Situacao = New InovarDal.DALMISI.SituacaoMatricula(mtr.Fk_SituacaoDaMatricula).Descricao
                r.Avaliacoes = l_Disc
                ' True only when the class's Fk_Ano equals 1.
                r.temExameRec = turma.Fk_Ano = 1
                r.idAno = mtr.Fk_Nivel
                r.ComExame = ComExame
                r.Averbamento = ""
                ' The description is filled only for the two SemTransição outcomes; any other
                ' result leaves an empty string.
                If {AverbAngola.SemTransição, AverbAngola.SemTransición}.IsIn(averb) Then
                    r.Averbamento = averb.GetDescription
                End If

                registos.Add(r)
            End If
        Next
        Return registos
    End Function

    ''' <summary>
    ''' Returns True only for a numeric value strictly between 0 and the limit for idAno: 5 for the
    ''' first set, 10 for the second. For example, "4" with 70 is True, "7" with 70 is False, "7"
    ''' with 76 is True, and "0", text, or an unlisted idAno all give False.
    ''' </summary>
    Protected Function GetENegativa(val As String, idAno As Integer) As Boolean
        Dim cpAno As Integer() = {69, 70, 71, 72, 73, 74}
        Dim canoAno As Integer() = {75, 76, 77, 78, 79, 80} 'cano (2º ciclo)
        If Not IsNumeric(val) Then Return False
        If cpAno.Contains(idAno) AndAlso ((CDbl(val) > 0) And (CDbl(val) < 5)) Then Return True
        If canoAno.Contains(idAno) AndAlso ((CDbl(val) > 0) And (CDbl(val) < 10)) Then Return True
        Return False
    End Function
End Class
