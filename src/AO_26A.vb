' Builds a multi-page student record report for the student selected in the session. Print checks
' that a student is selected. ImprimeMapa then loads that student's enrolments through
' GetMatriculasParaRegisto and splits them into groups of four. For each group it fills one report
' form with identification data, one column per enrolment and one row per subject, flagging low
' grades through GetENegativa. Each form is added with AddPage, and Publish runs once at the end
' using the _send flag that Print(send) may set beforehand.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.Angola
Imports InovarServices.EnsinoBasico
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALMISI
Imports InovarMais.Core.Extensions
Imports Relatorios.Alunos
Imports System.Runtime.CompilerServices

''' <summary>
''' REGISTO BIOGRÁFICO PRIMÁRIO
''' </summary>
Public Class AO_26A
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed to Publish at the end of ImprimeMapa. It keeps its True default on the plain button
    ''' click and is overwritten only by Print(send).
    ''' </summary>
    Private _send As Boolean = True

#Region " Properties "
    Private _pdf() As Byte
    Private _Tipo As InovarMais.Core.[Shared].DownloadContentType
    Private _Extensao As String

    Public Property HasObservacoes As Boolean

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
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
            ' Derived from the class name and the button text through the same PrintHelper call
            ' the constructor uses to build ButtonText.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' The flag must be stored before the click handler runs, because ImprimeMapa reads it only at
    ''' its final Publish call.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        btPrint_Click()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' A one-element array, so the report is offered for SubsistemaEnsinoGeral only.
            Dim value(0) As InovarServices.EnsinoBasico.NivelEnsino
            value(0) = InovarServices.EnsinoBasico.NivelEnsino.SubsistemaEnsinoGeral

            Return value
        End Get
    End Property

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded member gets a key set to False, and then only Aluno is
            ' switched on. Callers can therefore index any member without a missing-key error.
            Dim controls As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each control In [Enum].GetValues(GetType(ReportDataNeeded))
                controls(control) = False
            Next

            controls(ReportDataNeeded.Aluno) = True

            Return controls
        End Get
    End Property

#End Region

    Public Sub New()
        ' This ButtonText is also copied into each page's IDRelatorio in ImprimeMapa.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "AO26A")
        Me.ButtonToolTip = "Registo biográfico (primário)"
        ' Both the registered click action and Print(send) reach the overridable btPrint_Click, so
        ' a subclass override affects both paths.
        SetActionToPrintClick(AddressOf btPrint_Click)
    End Sub

    Public Overridable Sub btPrint_Click()
        Print()
    End Sub

    ''' <summary>
    ''' A FK_Aluno of 0 in the session report means no student was chosen. In that case the method
    ''' warns and returns before any data is loaded or the cursor is changed.
    ''' </summary>
    Private Sub Print()
        'Context
        Dim session = SessionHelper.GetFromSession

        'checks
        If session.Report.FK_Aluno = 0 Then
            MyMsg.W("Não selecionou o(a) Aluno(a).")
            Exit Sub
        End If

        '1 - Mapa
        ImprimeMapa(session.Report.FK_Aluno)

    End Sub

    ''' <summary>
    ''' Runs on the student key already validated by Print. It builds one report page per group of
    ''' enrolments and then publishes them all together.
    ''' </summary>
    Private Sub ImprimeMapa(pkAluno As Integer)

        ' The wait cursor is reset on both exits: the early return when there is no data, and
        ' after Publish.
        Me.Cursor = Cursors.WaitCursor

        '2 Get data
        Dim regRegistos = GetMatriculasParaRegisto(pkAluno)

        ' An empty list means the student has no enrolment at the accepted levels, so nothing is
        ' added or published.
        If regRegistos.Any() = False Then
            MyMsg.W("Não existem dados para imprimir.")

            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        'Identificação
        Dim ia As New IdentAluno(pkAluno)

        'Morada Escola
        Dim m As New Escola(ApplicationHelper.GetFromApplication.Escola.ID)

        'Split List
        Dim pages = (New UtilService).GetSplittedList(Of Registo)(regRegistos, 4)

        Dim dtoRep As New DtoReport

        Dim count As Integer = 1

        ' Each group feeds four fixed column slots on the form. A group with fewer records leaves
        ' the higher slots blank. For example, a group of 2 fills slots 1 and 2 only.
        For Each lRegistosPage In pages

            ' Rows are the distinct subject names across every record in the group. A subject
            ' graded in only one year still gets a row, with empty cells in the other columns.
            Dim disciplinas As IEnumerable(Of String) = (From x As Registo In lRegistosPage
                                                        From f In x.Avaliacoes
                                                        Select f.Disciplina).Distinct

            Dim lAvaliacoes As New List(Of Relatorios.Alunos.AN26A.Formula.Avaliacao)
            For Each disciplina In disciplinas
                Dim registoAvaliacao As New Relatorios.Alunos.AN26A.Formula.Avaliacao

                registoAvaliacao.Disciplina = disciplina

                'ano 1
                If lRegistosPage.Count >= 1 Then

                    ' Find returns Nothing when that year has no entry for the subject, and the
                    ' year's cells are then left unset. Each negative flag uses that record's own
                    ' idAno, because the threshold depends on the level.
                    Dim rAvaliacao1 = lRegistosPage(0).Avaliacoes.Find(Function(x) x.Disciplina = disciplina)

                    If rAvaliacao1 IsNot Nothing Then
                        registoAvaliacao.CAP1 = rAvaliacao1.CAP
                        registoAvaliacao.CAP1Negativa = GetENegativa(rAvaliacao1.CAP, lRegistosPage(0).idAno)
                        registoAvaliacao.CPE1 = rAvaliacao1.CPE
                        registoAvaliacao.CPE1Negativa = GetENegativa(rAvaliacao1.CPE, lRegistosPage(0).idAno)
                        registoAvaliacao.CF1 = rAvaliacao1.CF
                        registoAvaliacao.CF1Negativa = GetENegativa(rAvaliacao1.CF, lRegistosPage(0).idAno)
                    End If

                End If

                'ano 2
                If lRegistosPage.Count >= 2 Then

                    Dim rAvaliacao2 = lRegistosPage(1).Avaliacoes.Find(Function(x) x.Disciplina = disciplina)

                    If rAvaliacao2 IsNot Nothing Then
                        registoAvaliacao.CAP2 = rAvaliacao2.CAP
                        registoAvaliacao.CAP2Negativa = GetENegativa(rAvaliacao2.CAP, lRegistosPage(1).idAno)
                        registoAvaliacao.CPE2 = rAvaliacao2.CPE
                        registoAvaliacao.CPE2Negativa = GetENegativa(rAvaliacao2.CPE, lRegistosPage(1).idAno)
                        registoAvaliacao.CF2 = rAvaliacao2.CF
                        registoAvaliacao.CF2Negativa = GetENegativa(rAvaliacao2.CF, lRegistosPage(1).idAno)
                    End If

                End If

                'ano 3
                If lRegistosPage.Count >= 3 Then

                    Dim rAvaliacao3 = lRegistosPage(2).Avaliacoes.Find(Function(x) x.Disciplina = disciplina)

                    If rAvaliacao3 IsNot Nothing Then
                        registoAvaliacao.CAP3 = rAvaliacao3.CAP
                        registoAvaliacao.CAP3Negativa = GetENegativa(rAvaliacao3.CAP, lRegistosPage(2).idAno)
                        registoAvaliacao.CPE3 = rAvaliacao3.CPE
                        registoAvaliacao.CPE3Negativa = GetENegativa(rAvaliacao3.CPE, lRegistosPage(2).idAno)
                        registoAvaliacao.CF3 = rAvaliacao3.CF
                        registoAvaliacao.CF3Negativa = GetENegativa(rAvaliacao3.CF, lRegistosPage(2).idAno)
                    End If

                End If

                'ano 4
                If lRegistosPage.Count >= 4 Then

                    Dim rAvaliacao4 = lRegistosPage(3).Avaliacoes.Find(Function(x) x.Disciplina = disciplina)

                    If rAvaliacao4 IsNot Nothing Then
                        registoAvaliacao.CAP4 = rAvaliacao4.CAP
                        registoAvaliacao.CAP4Negativa = GetENegativa(rAvaliacao4.CAP, lRegistosPage(3).idAno)
                        registoAvaliacao.CPE4 = rAvaliacao4.CPE
                        registoAvaliacao.CPE4Negativa = GetENegativa(rAvaliacao4.CPE, lRegistosPage(3).idAno)
                        registoAvaliacao.CF4 = rAvaliacao4.CF
                        registoAvaliacao.CF4Negativa = GetENegativa(rAvaliacao4.CF, lRegistosPage(3).idAno)
                    End If

                End If

                ' One Avaliacao per subject, in the order the distinct subject names were
                ' produced.
                lAvaliacoes.Add(registoAvaliacao)

            Next

            'Relatório
            Dim Form = New Relatorios.Alunos.AN26A.Formula()
            Form.Avaliacoes = lAvaliacoes
            Form.Comuna = New Ao_Comuna(ia.Fk_Comuna).Designacao
            Form.DataEmissao = ""
            ' The birth date is printed as a zero-padded day/month/year string.
            Form.DataNascimento = ia.Nascimento.To_ddmmyyyy_ZeroPadded
            Form.DME = ""
            Form.FotografiaAluno = New ImpressoesService().DaFotoAluno(pkAluno).ToImage
            Form.IDRelatorio = ButtonText
            Form.Legenda = "CAP - Classificação das avaliações do professor; CPE - Classificação da prova escolar; CE - Classificação de exame; CF - Classificação final; E.Rec. - Exame de recurso; a) Apto; Não Apto, Anulou a Matricula, Transferido, Desistente."
            Form.LocalEmissao = ApplicationHelper.GetFromApplication.Escola.LocalidadeImpressao
            ' The two residence lines are joined with a single space, so an empty second line
            ' leaves a trailing space.
            Form.Morada = String.Concat(ia.Residencia, " ", ia.Residencia2)
            Form.Municipio = New Ao_Municipio(ia.Fk_Municipio).Designacao
            Form.Naturalidade = New Nacionalidade_Misi(ia.Id_NaturalidadePais).Nacionalidade
            Form.NomeAluno = ia.Nome
            Form.NomeEscola = ApplicationHelper.GetFromApplication.Escola.NomeImpressao
            Form.NomeMae = ia.Mae
            Form.NomePai = ia.Pai
            Form.NumDocID = ia.OutroDocIdent
            Form.NumProcesso = ia.NumeroProcesso
            Form.Provincia = New Ao_Provincium(ia.Fk_Provincia).Designacao
            Form.ProvinciaMorada = New Ao_Provincium(ia.Fk_ProvinciaResidencia).Designacao
            Form.ProvinciaEscola = New Ao_Provincium(m.Fk_Provincia).Designacao
            Form.Telefones = ia.TELEFONE1
            Form.TipoDocID = New Z_TipoIdentificacao(ia.Id_TipoDocIdent).Designacao

            Dim rLegendas As New List(Of String)

            'ano 1
            If lRegistosPage.Count >= 1 Then
                Form.AnoLectivo1 = lRegistosPage(0).AnoLetivo
                Form.AnoCurricular1 = lRegistosPage(0).Classe
                ' The approval text from the enrolment takes precedence. When it is empty, the
                ' enrolment situation is shown instead. Averbamento is non-empty only for the
                ' approved outcomes chosen in GetMatriculasParaRegisto.
                Form.Situacao1 = If(lRegistosPage(0).Averbamento <> "", lRegistosPage(0).Averbamento, lRegistosPage(0).Situacao)
                Form.Turma1 = lRegistosPage(0).Turma
                Form.NumeroTurma1 = lRegistosPage(0).Numero
            End If

            'ano 2
            If lRegistosPage.Count >= 2 Then
                ' Same mapping as slot 1, reading the second record of the group.
                Form.AnoLectivo2 = lRegistosPage(1).AnoLetivo
                Form.AnoCurricular2 = lRegistosPage(1).Classe
                Form.Situacao2 = If(lRegistosPage(1).Averbamento <> "", lRegistosPage(1).Averbamento, lRegistosPage(1).Situacao)
                Form.Turma2 = lRegistosPage(1).Turma
                Form.NumeroTurma2 = lRegistosPage(1).Numero
            End If

            'ano 3
            If lRegistosPage.Count >= 3 Then
                ' Same mapping, reading the third record.
                Form.AnoLectivo3 = lRegistosPage(2).AnoLetivo
                Form.AnoCurricular3 = lRegistosPage(2).Classe
                Form.Situacao3 = If(lRegistosPage(2).Averbamento <> "", lRegistosPage(2).Averbamento, lRegistosPage(2).Situacao)
                Form.Turma3 = lRegistosPage(2).Turma
                Form.NumeroTurma3 = lRegistosPage(2).Numero
            End If

            'ano 4
            If lRegistosPage.Count >= 4 Then
                ' Same mapping, reading the fourth and last record a group can fill.
                Form.AnoLectivo4 = lRegistosPage(3).AnoLetivo
                Form.AnoCurricular4 = lRegistosPage(3).Classe
                Form.Situacao4 = If(lRegistosPage(3).Averbamento <> "", lRegistosPage(3).Averbamento, lRegistosPage(3).Situacao)
                Form.Turma4 = lRegistosPage(3).Turma
                Form.NumeroTurma4 = lRegistosPage(3).Numero
            End If

            'remove empty strings
            rLegendas.RemoveAll(Function(x) x = "")
            If rLegendas.Any Then
                Form.Legenda &= ", " & String.Join(", ", rLegendas)
            End If

            ' Each group becomes its own report object, added as a separate page in group order.
            Dim rep = New Relatorios.Alunos.AN26A.Relatorio
            rep.SetToReport(Form)

            AddPage(rep)

        Next

        'Result
        Publish(_send)
        ' Restored only after Publish has returned.
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' One enrolment of the student, shown as one column of the report. Grades are kept as strings
    ''' because they may hold placeholders such as "--".
    ''' </summary>
    Public Class Registo

        ''' <summary>
        ''' One subject's grades within one enrolment. Exame is filled when the record is built but
        ''' is not copied into the report form.
        ''' </summary>
        Public Class rAvaliacao
            Public Property CAP As String
            Public Property CPE As String
            Public Property CF As String
            Public Property Exame As String
            Public Property Disciplina As String
        End Class

        Public Property AnoLetivo As String
        Public Property Classe As String
        Public Property Turma As String
        Public Property Numero As String
        Public Property Situacao As String
        Public Property Avaliacoes As List(Of rAvaliacao)
        Public Property temExameRec As Boolean
        ''' <summary>
        ''' Holds the enrolment's Fk_Nivel, not a calendar year. GetENegativa uses it to pick the
        ''' grade threshold.
        ''' </summary>
        Public Property idAno As Integer
        ''' <summary>
        ''' Empty unless the computed outcome is one of the two approved values, in which case it
        ''' holds that outcome's description.
        ''' </summary>
        Public Property Averbamento As String

    End Class

    ''' <summary>
    ''' Loads every enrolment of the student and keeps only those with level ids 69 to 74. For each
    ''' kept enrolment it reads the class, the student's grades for that class and school year, and
    ''' the final-moment outcome. It returns one Registo per enrolment, in the order the collection
    ''' was loaded.
    ''' </summary>
    Private Function GetMatriculasParaRegisto(idAluno As Integer) As List(Of Registo)

        Dim col = (New MatriculaCollection).Where(Matricula.Columns.Fk_Aluno, idAluno).Load

        Dim lRegistos As New List(Of Registo)

        For Each reg In col

            ' Enrolments at any other level are skipped entirely, so they never appear as report
            ' columns.
            If reg.Fk_Nivel.IsIn(69, 70, 71, 72, 73, 74) = False Then
                Continue For
            End If

            ' For level ids 69, 71 and 73, only the final grade is taken, from CT3, and the other
            ' grade fields are set to "--". For 70, 72 and 74, the CAP3, CPE3, CF3 and CR3 values
            ' are used.
            Dim hasTrimestres = reg.Fk_Nivel.IsIn(69, 71, 73)

            'Turma
            Dim t As New Turma(reg.Fk_Turma)

            'Get data
            Dim res As AlunoAvaliar = (New AvaliacaoPorAluno).GetAluno(reg.Fk_Aluno, t.AnoLectivo, reg.Fk_Turma)

            'Averbamento
            Dim avrb = (New CalculoDeAverbamentosAngola).GetAverbamento(reg.Pk_Matricula, reg.Fk_Turma, Angola.MomentoAverbamento.Final, 0)

            'Create
            Dim lAvaliacoes As New List(Of Registo.rAvaliacao)

            'fill regs
            For Each disc In res.Disciplinas

                Dim r As New Registo.rAvaliacao

                ' The "--" placeholder is not numeric, so GetENegativa never marks those cells as
                ' negative.
                If hasTrimestres Then
                    r.CF = disc.CT3
                    r.CAP = "--"
                    r.CPE = "--"
                    r.Exame = "--"
                Else
                    r.CAP = disc.CAP3
                    r.CPE = disc.CPE3
                    r.CF = disc.CF3
                    r.Exame = disc.CR3
                End If

                r.Disciplina = disc.Disciplina

                lAvaliacoes.Add(r)
            Next

            Dim rr As New Registo
            ' The stored school-year value is passed through AngolaHelper before printing, rather
            ' than shown raw.
            rr.AnoLetivo = AngolaHelper.GetRealAnoLetivo(t.AnoLectivo)
            rr.Classe = New NomeAnoEscolar(reg.Fk_Nivel).NomeAbreviadoParaTurma
            rr.Turma = t.Designacao
            rr.Numero = reg.NumeroOrdemTurma
            rr.Situacao = New InovarDal.DALMISI.SituacaoMatricula(reg.Fk_SituacaoDaMatricula).Descricao
            rr.Avaliacoes = lAvaliacoes
            rr.temExameRec = (t.Fk_Ano = 1)
            rr.idAno = reg.Fk_Nivel
            rr.Averbamento = ""

            ' Any other outcome leaves Averbamento empty, which makes ImprimeMapa show the
            ' enrolment situation instead.
            If avrb.IsIn(AverbAngola.Aprovado, AverbAngola.AprovadoComDisciplinasEmFalta) Then
                rr.Averbamento = avrb.GetDescription
            End If

            lRegistos.Add(rr)

        Next

        Return lRegistos
    End Function

    ''' <summary>
    ''' A grade counts as negative only when it is numeric, strictly greater than 0 and below the
    ''' threshold for its level. The threshold is 5 for ids 69 to 74 and 10 for ids 75 to 80. Any
    ''' other level returns False. For example, "3" at 70 gives True, "0" at 70 gives False, "7" at
    ''' 76 gives True and "7" at 70 gives False.
    ''' </summary>
    Private Function GetENegativa(val As String, idAno As Integer) As Boolean
        Dim Ensino1Ciclo() = New Integer() {69, 70, 71, 72, 73, 74}
        Dim Ensino2Ciclo() = New Integer() {75, 76, 77, 78, 79, 80}

        ' Non-numeric values such as "--" or an empty string return False before any numeric
        ' comparison is attempted.
        If Not IsNumeric(val) Then
            Return False
        ElseIf Ensino1Ciclo.Contains(idAno) AndAlso val > 0 And val < 5 Then
            Return True
        ElseIf Ensino2Ciclo.Contains(idAno) AndAlso val > 0 And val < 10 Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
