' Builds a biographical-record report for the student selected in the session, with one page for
' each group of up to three enrolments. A click or Print(send) reaches Print, which checks the
' session and calls ImprimeMapa. ImprimeMapa gets enrolment rows from GetMatriculasParaRegisto and
' splits them into groups. For each group it lines the per-subject marks up into numbered columns,
' flags them through GetENegativa, fills a Formula object with student and school details and adds
' a page. All pages are published together at the end, using the _send flag that Print(send) set
' beforehand.
Imports InovarServices.EnsinoBasico
Imports InovarServices.Angola
Imports InovarServices.GLOBAL_
Imports InovarMais.Core.Shared
Imports Relatorios.Alunos.AN26_2025
Imports InovarMais.Core
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarDal.DALENSINOBASICO
Imports InovarMais.Core.Diagnostics
Imports i9.Services.Reports
Imports InovarMais.Core.Extensions
Imports InovarMais.Reporting.Conversion
Imports Telerik.Reporting

Public Class AO_26_2025
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Defaults to True, so a plain button click publishes with sending on. Print(send) overwrites
    ''' it before the click path runs, and only Publish reads it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private _Tipo As DownloadContentType
    Private _Extensao As String

    Public Property HasObservacoes As Boolean

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Uses the same helper and inputs as the constructor's ButtonText, so the short name
            ' matches the button label.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property 


    ''' <summary>
    ''' Interface entry point. It stores the send flag and then follows the exact click route, so
    ''' any override of btPrint_Click also applies here.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        btPrint_Click()
    End Sub

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.ENIND_EI_AO}
        End Get
    End Property

    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every enum value starts as False, so callers can index any key without a missing-key
            ' error. Only Aluno is then set, meaning this report needs nothing but a selected
            ' student.
            Dim needs As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value In [Enum].GetValues(GetType(ReportDataNeeded))
                needs(value) = False
            Next

            needs(ReportDataNeeded.Aluno) = True

            Return needs
        End Get
    End Property

    Public Sub New()
        ' ButtonText is set first because NomeReduzidoRelatorio and each page's IDRelatorio reuse
        ' it.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO26")
        ButtonToolTip = "Registo biográfico (1º ciclo secundário)"
        Me.SetActionToPrintClick(AddressOf Me.btPrint_Click)
    End Sub

    ''' <summary>
    ''' Overridable, so subclasses can change both the click and the Print(send) behaviour at once.
    ''' </summary>
    Public Overridable Sub btPrint_Click()
        Me.Print()
    End Sub

    Private Sub Print()

        Dim sess = SessionHelper.GetFromSession()

        ' A zero id means no student is selected, so it warns and stops before any data loads or
        ' the cursor changes.
        If sess.Report.FK_Aluno = 0 Then
            MyMsg.W("Não selecionou o(a) Aluno(a).")
            Exit Sub
        End If
        ImprimeMapa(sess.Report.FK_Aluno)

    End Sub

    Private Sub ImprimeMapa(pkAluno As Integer)

        ' The wait cursor stays until Publish completes. The empty-data branch below resets it
        ' itself because it exits early.
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        Dim ListObjAlunosMatricula As List(Of Registo2025) = GetMatriculasParaRegisto(pkAluno)

        If Not ListObjAlunosMatricula.Any Then
            MyMsg.W("Não existem dados para imprimir.")
            Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            Exit Sub
        End If

        Dim objALuno As New IdentAluno(pkAluno)
        Dim objEscola As New Escola(ApplicationHelper.GetFromApplication().Escola.ID)

        ' The chunk size of 3 matches the three column blocks below. A group with fewer rows
        ' leaves its later columns and year headers unset.
        Dim listOfLists = (New InovarServices.GLOBAL_.UtilService).GetSplittedList(Of Registo2025)(ListObjAlunosMatricula, 3)
        Dim listOfConfigs As New DTOReport
        For Each grupo In listOfLists

            ' Takes the distinct union of subjects across the group's enrolments. A subject taken
            ' in only one year still gets a row, with blank cells for the other years.
            Dim disciplinas = (From x In grupo
                               From f In x.Avaliacoes
                               Select f.Disciplina).Distinct

            Dim Avaliacoes As New List(Of Formula.Avaliacao)()

            For Each disciplina In disciplinas
                Dim a As New Formula.Avaliacao With {.Disciplina = disciplina}

                ' Column n is filled from the nth enrolment of the group. Find returns Nothing
                ' when that year has no entry for the subject, which leaves the column empty.
                If grupo.Count >= 1 Then
                    Dim Avaliacao = grupo.Item(0).Avaliacoes.Find(Function(x) x.Disciplina = disciplina)
                    If Avaliacao IsNot Nothing Then
                        ' Non-numeric text passes through unchanged. Numbers are rounded to two
                        ' decimals with halves away from zero, so 9.125 becomes 9.13.
                        a.MFMFD1 = If(Not IsNumeric(Avaliacao.MFD), Avaliacao.MFD, Math.Round(CDbl(Avaliacao.MFD), 2, MidpointRounding.AwayFromZero).ToString)
                        ' The threshold depends on the enrolment's idAno, which is its level, and
                        ' not on the column position.
                        a.MFMFD1Negativa = GetENegativa(Avaliacao.MFD, grupo(0).idAno)

                        ' The exam mark is copied unformatted, unlike MFD and MF.
                        a.EXA1 = Avaliacao.EXA
                        a.EXA1Negativa = GetENegativa(Avaliacao.EXA, grupo(0).idAno)

                        ' Numeric final marks are shown with no decimals, so 13.6 becomes 14,
                        ' while non-numeric text is kept as is.
                        a.MF1 = If(Not IsNumeric(Avaliacao.MF), Avaliacao.MF, CDbl(Avaliacao.MF).ToString("N0"))
                        a.MF1Negativa = GetENegativa(Avaliacao.MF, grupo(0).idAno)
                    End If
                End If

                If grupo.Count >= 2 Then
                    Dim Avaliacao = grupo.Item(1).Avaliacoes.Find(Function(x) x.Disciplina = disciplina)
                    If Avaliacao IsNot Nothing Then
                        a.MFMFD2 = If(Not IsNumeric(Avaliacao.MFD), Avaliacao.MFD, Math.Round(CDbl(Avaliacao.MFD), 2, MidpointRounding.AwayFromZero).ToString)
                        a.MFMFD2Negativa = GetENegativa(Avaliacao.MFD, grupo(1).idAno)

                        a.EXA2 = Avaliacao.EXA
                        a.EXA2Negativa = GetENegativa(Avaliacao.EXA, grupo(1).idAno)

                        a.MF2 = If(Not IsNumeric(Avaliacao.MF), Avaliacao.MF, CDbl(Avaliacao.MF).ToString("N0"))
                        a.MF2Negativa = GetENegativa(Avaliacao.MF, grupo(1).idAno)
                    End If
                End If

                If grupo.Count >= 3 Then
                    Dim Avaliacao = grupo.Item(2).Avaliacoes.Find(Function(x) x.Disciplina = disciplina)
                    If Avaliacao IsNot Nothing Then
                        a.MFMFD3 = If(Not IsNumeric(Avaliacao.MFD), Avaliacao.MFD, Math.Round(CDbl(Avaliacao.MFD), 2, MidpointRounding.AwayFromZero).ToString)
                        a.MFMFD3Negativa = GetENegativa(Avaliacao.MFD, grupo(2).idAno)

                        a.EXA3 = Avaliacao.EXA
                        a.EXA3Negativa = GetENegativa(Avaliacao.EXA, grupo(2).idAno)

                        a.MF3 = If(Not IsNumeric(Avaliacao.MF), Avaliacao.MF, CDbl(Avaliacao.MF).ToString("N0"))
                        a.MF3Negativa = GetENegativa(Avaliacao.MF, grupo(2).idAno)
                    End If
                End If

                ' One row is added per subject even when no column was filled for it.
                Avaliacoes.Add(a)
            Next

            Dim ObjFormulaDeCalculoDto As New Formula
            ObjFormulaDeCalculoDto.Avaliacoes = Avaliacoes
            ObjFormulaDeCalculoDto.Comuna = New Ao_Comuna(objALuno.Fk_Comuna).Designacao
            ObjFormulaDeCalculoDto.DataEmissao = ""
            ObjFormulaDeCalculoDto.DataNascimento = objALuno.Nascimento.To_ddmmyyyy_ZeroPadded
            ObjFormulaDeCalculoDto.DME = ""
            ObjFormulaDeCalculoDto.FotografiaAluno = New ImpressoesService().DaFotoAluno(pkAluno).ToImage()
            ObjFormulaDeCalculoDto.IDRelatorio = ButtonText
            ' Explains the abbreviations used in the columns. This group's non-empty averbamentos
            ' are appended further down.
            ObjFormulaDeCalculoDto.Legenda = $"{"MFD - Média Final da Disciplina"}; {"EXA - Classificação do Exame"}; {"MF - Média Final"}; {"EXAR - Classificação do Exame de Recurso"}"
            ObjFormulaDeCalculoDto.LocalEmissao = ApplicationHelper.GetFromApplication.Escola.LocalidadeImpressao
            ObjFormulaDeCalculoDto.Morada = $"{objALuno.Residencia} {objALuno.Residencia2}"
            ObjFormulaDeCalculoDto.Municipio = New Ao_Municipio(objALuno.Fk_Municipio).Designacao

            ObjFormulaDeCalculoDto.Naturalidade = New Nacionalidade_Misi(objALuno.Id_NaturalidadePais).Nacionalidade
            ObjFormulaDeCalculoDto.NomeAluno = objALuno.Nome
            ObjFormulaDeCalculoDto.NomeEscola = ApplicationHelper.GetFromApplication.Escola.NomeImpressao
            ObjFormulaDeCalculoDto.NomeMae = objALuno.Mae
            ObjFormulaDeCalculoDto.NomePai = objALuno.Pai
            ObjFormulaDeCalculoDto.NumDocID = objALuno.OutroDocIdent
            ObjFormulaDeCalculoDto.NumProcesso = objALuno.NumeroProcesso
            ObjFormulaDeCalculoDto.Provincia = New Ao_Provincium(objALuno.Fk_Provincia).Designacao
            ObjFormulaDeCalculoDto.ProvinciaEscola = New Ao_Provincium(objEscola.Fk_Provincia).Designacao
            ObjFormulaDeCalculoDto.Telefones = objALuno.TELEFONE1
            ObjFormulaDeCalculoDto.TipoDocID = New Z_TipoIdentificacao(objALuno.Id_TipoDocIdent).Designacao
            ObjFormulaDeCalculoDto.ProvinciaMorada = New Ao_Provincium(objALuno.Fk_ProvinciaResidencia).Designacao

            Dim Averbamentos As New List(Of String)

            ' Each present enrolment overwrites this, so the last row of the group picks the
            ' template. For example, ComExame False then True gives "MFD".
            Dim tipoRel = ""

            If grupo.Count >= 1 Then
                Averbamentos.Add(grupo(0).Averbamento)
                ObjFormulaDeCalculoDto.AnoLectivo1 = grupo(0).AnoLetivo
                ObjFormulaDeCalculoDto.AnoCurricular1 = grupo(0).Classe
                ' The situation column shows a non-empty averbamento in place of the enrolment
                ' status.
                ObjFormulaDeCalculoDto.Situacao1 = If(grupo(0).Averbamento <> "", grupo(0).Averbamento, grupo(0).Situacao)
                ObjFormulaDeCalculoDto.Turma1 = grupo(0).Turma
                ObjFormulaDeCalculoDto.NumeroTurma1 = grupo(0).Numero

                tipoRel = If(grupo(0).ComExame, "MFD", "MF")
            End If
            If grupo.Count >= 2 Then
                Averbamentos.Add(grupo(1).Averbamento)
                ObjFormulaDeCalculoDto.AnoLectivo2 = grupo(1).AnoLetivo
                ObjFormulaDeCalculoDto.AnoCurricular2 = grupo(1).Classe
                ObjFormulaDeCalculoDto.Situacao2 = If(grupo(1).Averbamento <> "", grupo(1).Averbamento, grupo(1).Situacao)
                ObjFormulaDeCalculoDto.Turma2 = grupo(1).Turma
                ObjFormulaDeCalculoDto.NumeroTurma2 = grupo(1).Numero

                tipoRel = If(grupo(1).ComExame, "MFD", "MF")
            End If
            If grupo.Count >= 3 Then
                Averbamentos.Add(grupo(2).Averbamento)
                ObjFormulaDeCalculoDto.AnoLectivo3 = grupo(2).AnoLetivo
                ObjFormulaDeCalculoDto.AnoCurricular3 = grupo(2).Classe
                ObjFormulaDeCalculoDto.Situacao3 = If(grupo(2).Averbamento <> "", grupo(2).Averbamento, grupo(2).Situacao)
                ObjFormulaDeCalculoDto.Turma3 = grupo(2).Turma
                ObjFormulaDeCalculoDto.NumeroTurma3 = grupo(2).Numero

                tipoRel = If(grupo(2).ComExame, "MFD", "MF")
            End If

            ' Blank entries are dropped so the join adds no empty items. For example, {"", "X"}
            ' appends ", X" to the legend, and an all-blank list leaves the legend unchanged.
            Averbamentos.RemoveAll(Function(x) x = "")

            If Averbamentos.Any Then
                ObjFormulaDeCalculoDto.Legenda += ", " + $"{String.Join(", ", Averbamentos)}"
            End If

            ' The template chosen by tipoRel decides which mark layout the page uses.
            Dim rpt As New Global.Relatorios.Alunos.AN26_2025.Relatorio(tipoRel)
            rpt.SetToReport(ObjFormulaDeCalculoDto)

            ' Pages build up across the loop and are sent out together by the single Publish call
            ' after it.
            Me.AddPage(rpt)

        Next

        Me.Publish(_send)
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default

    End Sub

    Private Function GetMatriculasParaRegisto(idAluno As Integer) As List(Of Registo2025)

        ' Loads every enrolment of the student. The level check below decides which ones become
        ' rows.
        Dim listAlunosPorTurma As MatriculaCollection = (New MatriculaCollection).Where(Matricula.Columns.Fk_Aluno, idAluno).Load()
        Dim listToReturn As New List(Of Registo2025)

        For Each item In listAlunosPorTurma
            ' Enrolments at any other level are skipped. A student with none of these gets an
            ' empty list, and the caller warns about it.
            If item.Fk_Nivel.IsIn({75, 76, 77}) Then

                Dim objTurma As New Turma(item.Fk_Turma)
                ' Decided by the class's year id, not the enrolment level. It later chooses the
                ' MFD or MF template.
                Dim ComExame = objTurma.Fk_Ano.IsIn({74, 77, 80})
                ' Marks are fetched for this enrolment's school year and class, then copied into
                ' plain rows so the page code depends only on Registo2025.
                Dim alunoAvaliar As AlunoAvaliar = New AvaliacaoPorAluno().GetAluno2021(item.Fk_Aluno, objTurma.AnoLectivo, item.Fk_Turma)

                Dim ListObjAvaliacoes = New List(Of Registo2025.rAvaliacao2025)

                For Each disp In alunoAvaliar.Disciplinas
                    ListObjAvaliacoes.Add(New Registo2025.rAvaliacao2025 With {
                                            .MFD = disp.MFD,
                                            .MF = disp.MF,
                                            .EXA = disp.EXA,
                                            .EXAR = disp.EXAR,
                                            .Disciplina = disp.Disciplina
                                          })
                Next

                ' The averbamento is calculated for the biographical-record emission moment. Only
                ' the value checked below is shown.
                Dim tm As AverbAngola = New CalculoDeAverbamentosAngola().GetAverbamento(item.Pk_Matricula, item.Fk_Turma, MomentoAverbamento.EMISSAO_REGISTO_BIOGRAFICO, Nothing)
                Dim newLines = New Registo2025 With {
                    .AnoLetivo = objTurma.AnoLectivo.GetRealAnoLetivo,
                    .Classe = New NomeAnoEscolar(item.Fk_Nivel).NomeAbreviadoParaTurma,
                    .Turma = objTurma.Designacao,
                    .Numero = item.NumeroOrdemTurma,
                    .Situacao = New InovarDal.DALMISI.SituacaoMatricula(item.Fk_SituacaoDaMatricula).Descricao,
                    .Avaliacoes = ListObjAvaliacoes,
                    .temExameRec = (objTurma.Fk_Ano = 1),
                    .ComExame = ComExame,
                    .Averbamento = ""
                }

                ' Only TRANSITA_SEM_EXAME_DE_RECURSO gets its description. Any other result keeps
                ' Averbamento empty, so the enrolment situation is printed instead.
                If tm.IsIn(New AverbAngola() {AverbAngola.TRANSITA_SEM_EXAME_DE_RECURSO, AverbAngola.TRANSITA_SEM_EXAME_DE_RECURSO}) Then
                    newLines.Averbamento = tm.GetDescription
                End If

                ' idAno stores the enrolment level, which GetENegativa matches against its two id
                ' lists.
                newLines.idAno = item.Fk_Nivel

                listToReturn.Add(newLines)
            End If
        Next

        Return listToReturn

    End Function

    ''' <summary>
    ''' Non-numeric marks are never negative. In the first list, values strictly between 0 and 5 are
    ''' negative, and in the second, values strictly between 0 and 10. A mark of 0, or any other id,
    ''' gives False. With idAno 76, "9" gives True while "10" and "0" give False. Rows built here
    ''' carry only levels 75 to 77, so the limit of 10 is the one that applies.
    ''' </summary>
    Private Function GetENegativa(val As String, idAno As Integer) As Boolean

        Dim anos2022 = {69, 70, 71, 72, 73, 74}
        Dim anos2023 = {75, 76, 77, 78, 79, 80}


        If Not IsNumeric(val) Then
            Return False
        ElseIf anos2022.Contains(idAno) AndAlso CDbl(val) > 0 And CDbl(val) < 5 Then
            Return True
        ElseIf anos2023.Contains(idAno) AndAlso CDbl(val) > 0 And CDbl(val) < 10 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' One enrolment year, with its text already formatted for display and its per-subject marks.
    ''' </summary>
    Public Class Registo2025
        Public Property AnoLetivo As String
        Public Property Classe As String
        Public Property Turma As String
        Public Property Numero As String
        Public Property Situacao As String
        Public Property Avaliacoes As List(Of rAvaliacao2025)
        Public Property temExameRec As Boolean
        Public Property idAno As Integer
        Public Property ComExame As Boolean
        Public Property Averbamento As String

        ''' <summary>
        ''' Marks are kept as strings because they may be non-numeric, and callers check with
        ''' IsNumeric before converting.
        ''' </summary>
        Public Class rAvaliacao2025
            Public Property MFD As String
            Public Property EXA As String
            Public Property MF As String
            Public Property EXAR As String
            Public Property Disciplina As String
        End Class
    End Class
End Class
