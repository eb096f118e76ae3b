' Produces a multi-page biographical record for one student from their enrolments at levels 75, 76
' and 77, with their evaluations and personal data. Both entry points, a button click and
' IAmReportButton.Print, reach Print, which reads the selected student from the session and calls
' ImprimeMapa. ImprimeMapa gets per-year records from GetMatriculasParaRegisto, splits them into
' groups and fills one report page from each group. GetENegativa flags failing grades along the
' way, and Publish runs once at the end. The _send flag, set only through Print(send), decides
' what Publish receives.
Imports InovarDal.DALENSINOBASICO
Imports InovarMais.Core.Extensions
Imports Gizmox.WebGUI.Forms

Public Class AO_26


    Inherits ButtonTelerik
    Implements IAmReportButton
    'propriedades
    Private _send As Boolean = True
    Private _pdf() As Byte
    Private _Tipo As InovarMais.Core.Shared.DownloadContentType
    Private _Extensao As String
    Private _HasObservacoes As Boolean
    'propriedades


    Property HasObservacoes As Boolean
        Get
            Return _HasObservacoes
        End Get
        Set(value As Boolean)
            _HasObservacoes = value
        End Set
    End Property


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
            ' Built from the base ToString and the button text by the same helper the constructor
            ' uses, so it follows any later change to ButtonText.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString, Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' The flag is stored before the shared click path runs because ImprimeMapa reads it only at
    ''' the final Publish call.
    ''' </summary>
    Sub Print(send As Boolean) Implements IAmReportButton.Print

        _send = send
        Me.btPrint_Click()

    End Sub

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Limits where this report is offered to the EnsinoMedio level.
            Return {InovarServices.EnsinoBasico.NivelEnsino.EnsinoMedio}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Built fresh on each read. Every ReportDataNeeded value starts False so callers find
            ' a key for each one, and then only Aluno is switched on.
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each v In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(v) = False
            Next
            dic(ReportDataNeeded.Aluno) = True
            Return dic
        End Get
    End Property

    Public Sub New()
        ' The tooltip set below also serves as NomeExtensoRelatorio, and the button text is
        ' stamped into each page as IDRelatorio.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString, "AO26")
        Me.ButtonToolTip = "Registo biográfico (1º ciclo secundário)"
        Me.SetActionToPrintClick(AddressOf btPrint_Click)
    End Sub

    ''' <summary>
    ''' Being Overridable, this lets a derived button change what a click does. Print(send) also
    ''' goes through here.
    ''' </summary>
    Overridable Sub btPrint_Click()
        Print()
    End Sub

    Private Sub Print()

        Dim sel = SessionHelper.GetFromSession()
        ' A zero key means no student is selected, so the user is warned and nothing is built or
        ' published.
        If sel.Report.FK_Aluno = 0 Then
            MyMsg.W("Não selecionou o(a) Aluno(a).")
            Exit Sub
        End If
        ImprimeMapa(sel.Report.FK_Aluno)

    End Sub

    Private Sub ImprimeMapa(pkAluno As Integer)

        ' The Finally block restores the cursor on every exit, including the early Exit Sub when
        ' there are no records.
        Cursor = Cursors.WaitCursor
        Try

        Dim avaliacaoes = GetMatriculasParaRegisto(pkAluno)

        ' An empty list means the student has no enrolment at levels 75 to 77, so there is no page
        ' to build.
        If Not avaliacaoes.Any() Then
            MyMsg.W("Não existem dados para imprimir.")
            Exit Sub
        End If

        Dim aluno As New InovarDal.DALIDENT.IdentAluno(pkAluno)
        Dim escolaInfo As New InovarDal.DALIDENT.Escola(ApplicationHelper.GetFromApplication.Escola.ID)
        ' Each group becomes one page. Only the first three records of a group are read below, and
        ' they fill columns 1, 2 and 3 in list order.
        Dim partidoAvaliacoes = New InovarServices.GLOBAL_.UtilService().GetSplittedList(Of Registo)(avaliacaoes, 3)

        Dim dto As New DTOReport

        For Each partido In partidoAvaliacoes

            ' Distinct subject names across all records of the group, so a subject taken in any of
            ' those years gets a row. Years that lack it leave their columns unset.
            Dim disciplinas = (From x In partido
                               From f In x.Avaliacoes
                               Select f.Disciplina).Distinct()

            Dim AvaliacoesDisciplina As New List(Of Relatorios.Alunos.AN26.Formula.Avaliacao)

            For Each disciplina In disciplinas

                Dim av As New Relatorios.Alunos.AN26.Formula.Avaliacao
                av.Disciplina = disciplina

                ' The record at index 0 fills the *1 columns, index 1 the *2 columns and index 2
                ' the *3 columns. Each negative flag is judged with that record's own idAno.
                If partido.Count >= 1 Then
                    Dim avaliacaoDisciplina = partido(0).Avaliacoes.Find(Function(x) x.Disciplina = disciplina)
                    If avaliacaoDisciplina IsNot Nothing Then
                        av.CAP1 = avaliacaoDisciplina.CAP
                        av.CAP1Negativa = GetENegativa(avaliacaoDisciplina.CAP, partido(0).idAno)

                        av.CPE1 = avaliacaoDisciplina.CPE
                        av.CPE1Negativa = GetENegativa(avaliacaoDisciplina.CPE, partido(0).idAno)

                        av.CF1 = avaliacaoDisciplina.CF
                        av.CF1Negativa = GetENegativa(avaliacaoDisciplina.CF, partido(0).idAno)
                    End If

                End If

                If partido.Count >= 2 Then
                    Dim avaliacaoDisciplina = partido(1).Avaliacoes.Find(Function(x) x.Disciplina = disciplina)

                    If avaliacaoDisciplina IsNot Nothing Then

                        av.CAP2 = avaliacaoDisciplina.CAP
                        av.CAP2Negativa = GetENegativa(avaliacaoDisciplina.CAP, partido(1).idAno)


                        av.CPE2 = avaliacaoDisciplina.CPE
                        av.CPE2Negativa = GetENegativa(avaliacaoDisciplina.CPE, partido(1).idAno)

                        av.CF2 = avaliacaoDisciplina.CF
                        av.CF2Negativa = GetENegativa(avaliacaoDisciplina.CF, partido(1).idAno)
                    End If
                End If

                If partido.Count >= 3 Then
                    Dim avaliacaoDisciplina = partido(2).Avaliacoes.Find(Function(x) x.Disciplina = disciplina)

                    If avaliacaoDisciplina IsNot Nothing Then

                        av.CAP3 = avaliacaoDisciplina.CAP
                        av.CAP3Negativa = GetENegativa(avaliacaoDisciplina.CAP, partido(2).idAno)


                        av.CPE3 = avaliacaoDisciplina.CPE
                        av.CPE3Negativa = GetENegativa(avaliacaoDisciplina.CPE, partido(2).idAno)


                        av.CF3 = avaliacaoDisciplina.CF
                        av.CF3Negativa = GetENegativa(avaliacaoDisciplina.CF, partido(2).idAno)

                    End If
                End If

                AvaliacoesDisciplina.Add(av)
            Next

            Dim relEntity As New Relatorios.Alunos.AN26.Formula

            relEntity.Avaliacoes = AvaliacoesDisciplina
            relEntity.Comuna = New InovarDal.DALMISI.Ao_Comuna(aluno.Fk_Comuna).Designacao
            ' The issue date and DME are deliberately printed empty.
            relEntity.DataEmissao = ""
            relEntity.DataNascimento = aluno.Nascimento.To_ddmmyyyy_ZeroPadded
            relEntity.DME = ""
            relEntity.FotografiaAluno = New InovarServices.EnsinoBasico.ImpressoesService().DaFotoAluno(pkAluno).ToImage()
            relEntity.IDRelatorio = Me.ButtonText
            relEntity.Legenda = "CAP - Classificação das avaliações do professor; CPE - Classificação da prova escolar; CE - Classificação de exame; CF - Classificação final; E.Rec. - Exame de recurso; a) Apto; Não Apto, Anulou a Matricula, Transferido, Desistente"
            relEntity.LocalEmissao = ApplicationHelper.GetFromApplication.Escola.LocalidadeImpressao
            ' Joined with a single space, so the result ends in a trailing space when the second
            ' line is empty.
            relEntity.Morada = aluno.Residencia & " " & aluno.Residencia2
            relEntity.Municipio = New InovarDal.DALMISI.Ao_Municipio(aluno.Fk_Municipio).Designacao
            relEntity.Naturalidade = New InovarDal.DALMISI.Nacionalidade_Misi(aluno.Id_NaturalidadePais).Nacionalidade
            relEntity.NomeAluno = aluno.Nome
            relEntity.NomeEscola = ApplicationHelper.GetFromApplication.Escola.NomeImpressao
            relEntity.NomeMae = aluno.Mae
            relEntity.NomePai = aluno.Pai
            relEntity.NumDocID = aluno.OutroDocIdent
            relEntity.NumProcesso = aluno.NumeroProcesso
            relEntity.Provincia = New InovarDal.DALMISI.Ao_Provincium(aluno.Fk_Provincia).Designacao
            relEntity.ProvinciaEscola = New InovarDal.DALMISI.Ao_Provincium(escolaInfo.Fk_Provincia).Designacao
            relEntity.Telefones = aluno.TELEFONE1
            relEntity.TipoDocID = New InovarDal.DALENSINOBASICO.Z_TipoIdentificacao(aluno.Id_TipoDocIdent).Designacao
            relEntity.ProvinciaMorada = New InovarDal.DALMISI.Ao_Provincium(aluno.Fk_ProvinciaResidencia).Designacao

            Dim averbamentos As New List(Of String)

            If partido.Count >= 1 Then
                averbamentos.Add(partido.Item(0).Averbamento)

                relEntity.AnoLectivo1 = partido.Item(0).AnoLetivo
                relEntity.AnoCurricular1 = partido.Item(0).Classe
                ' A non-empty averbamento replaces the enrolment situation for that year.
                relEntity.Situacao1 = If(partido.Item(0).Averbamento <> "", partido.Item(0).Averbamento, partido.Item(0).Situacao)
                relEntity.Turma1 = partido.Item(0).Turma
                relEntity.NumeroTurma1 = partido.Item(0).Numero
            End If

            If partido.Count >= 2 Then
                averbamentos.Add(partido.Item(1).Averbamento)
                relEntity.AnoLectivo2 = partido.Item(1).AnoLetivo
                relEntity.AnoCurricular2 = partido.Item(1).Classe
                relEntity.Situacao2 = If(partido.Item(1).Averbamento <> "", partido.Item(1).Averbamento, partido.Item(1).Situacao)
                relEntity.Turma2 = partido.Item(1).Turma
                relEntity.NumeroTurma2 = partido.Item(1).Numero
            End If

            If partido.Count >= 3 Then
                averbamentos.Add(partido.Item(2).Averbamento)
                relEntity.AnoLectivo3 = partido.Item(2).AnoLetivo
                relEntity.AnoCurricular3 = partido.Item(2).Classe
                relEntity.Situacao3 = If(partido.Item(2).Averbamento <> "", partido.Item(2).Averbamento, partido.Item(2).Situacao)
                relEntity.Turma3 = partido.Item(2).Turma
                relEntity.NumeroTurma3 = partido.Item(2).Numero
            End If

            ' Empty averbamentos are dropped so the legend only gains real entries. For example,
            ' with "", X and "" for the three years, the legend ends with ", X".
            averbamentos.RemoveAll(Function(x) x = "")

            If averbamentos.Any() Then
                relEntity.Legenda &= ", " & String.Join(", ", averbamentos)
            End If

            Dim rel As New Relatorios.Alunos.AN26.Relatorio
            rel.SetToReport(relEntity)
            ' Pages accumulate in the base button and are sent together by Publish after the loop.
            MyBase.AddPage(rel)

        Next

        MyBase.Publish(_send)

        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' One enrolment year prepared for the report. idAno holds the enrolment level id, which is
    ''' what GetENegativa tests against its level lists.
    ''' </summary>
    Public Class Registo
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
        Public Property idAno As Integer
        Public Property Averbamento As String
    End Class

    Private Function GetMatriculasParaRegisto(idAluno As Integer) As List(Of Registo)


        ' Loads all of the student's enrolments. The order the collection returns them in decides
        ' which year lands in slot 1, 2 or 3 of a page.
        Dim matriculas = New InovarDal.DALENSINOBASICO.MatriculaCollection().Where(Matricula.Columns.Fk_Aluno, idAluno).Load()

        Dim avaliacoes As New List(Of Registo)

        For Each mat In matriculas

            ' Only levels 75, 76 and 77 are kept. These ids fall in GetENegativa's secondary list,
            ' so a grade counts as failing when it lies between 0 and 10.
            If mat.Fk_Nivel.IsIn({75, 76, 77}) Then

                Dim turma As New InovarDal.DALENSINOBASICO.Turma(mat.Fk_Turma)
                Dim estudante = New InovarServices.Angola.AvaliacaoPorAluno().GetAluno(mat.Fk_Aluno, turma.AnoLectivo, mat.Fk_Turma)
                Dim lst As New List(Of Registo.rAvaliacao)

                For Each est In estudante.Disciplinas
                    Dim CF3 As String = est.CF3

                    ' When CF3 is empty and CT3 holds non-numeric text, that text is shown as the
                    ' final grade. A numeric CT3 is never substituted.
                    If String.IsNullOrEmpty(est.CF3) AndAlso Not String.IsNullOrEmpty(est.CT3) AndAlso Not IsNumeric(est.CT3) Then
                        CF3 = est.CT3
                    End If

                    ' Only the fields ending in 3 (CAP3, CPE3, CR3 and the chosen CF3) are copied
                    ' into the record.
                    lst.Add(New Registo.rAvaliacao With {
                        .CAP = est.CAP3,
                        .CF = CF3,
                        .CPE = est.CPE3,
                        .Exame = est.CR3,
                        .Disciplina = est.Disciplina
                    })
                Next

                ' Asks for the averbamento at the transition moment, passing 0 as the enum's last
                ' argument.
                Dim Averbamento As InovarServices.Angola.AverbAngola = New InovarServices.Angola.CalculoDeAverbamentosAngola().GetAverbamento(mat.Pk_Matricula, mat.Fk_Turma, InovarServices.Angola.MomentoAverbamento.Transicao, CType(0, InovarServices.Angola.AverbAngola))

                Dim reg As New Registo

                reg.AnoLetivo = InovarServices.Angola.AngolaHelper.GetRealAnoLetivo(turma.AnoLectivo)
                reg.Classe = New InovarDal.DALIDENT.NomeAnoEscolar(mat.Fk_Nivel).NomeAbreviadoParaTurma
                reg.Turma = turma.Designacao
                reg.Numero = mat.NumeroOrdemTurma
                reg.Situacao = New InovarDal.DALMISI.SituacaoMatricula(mat.Fk_SituacaoDaMatricula).Descricao
                reg.Avaliacoes = lst
                ' True only when the class's Fk_Ano is 1.
                reg.temExameRec = turma.Fk_Ano = 1
                reg.Averbamento = ""
                ' Only an Admitido result is written. Any other value leaves Averbamento empty, so
                ' the page falls back to Situacao.
                If Averbamento.IsIn({InovarServices.Angola.AverbAngola.Admitido, InovarServices.Angola.AverbAngola.Admitido}) Then
                    reg.Averbamento = Averbamento.GetDescription()
                End If
                ' Stores the enrolment level, not the class year, because GetENegativa expects
                ' level ids.
                reg.idAno = mat.Fk_Nivel

                avaliacoes.Add(reg)
            End If
        Next

        Return avaliacoes

    End Function

    ''' <summary>
    ''' Returns True only for a numeric grade above zero and below the pass mark of its level group.
    ''' A non-numeric or empty value, zero, or an idAno in neither list gives False.
    ''' </summary>
    Private Function GetENegativa(val As String, idAno As Integer) As Boolean
        Dim ePrimaria() As Integer = {69, 70, 71, 72, 73, 74}
        Dim eSecundario() As Integer = {75, 76, 77, 78, 79, 80}

        ' This check runs first because the comparisons below convert the string to a number and
        ' need it to be numeric.
        If Not (IsNumeric(val)) Then
            Return False
        End If

        ' Levels 69 to 74 fail below 5. For example, "4" at level 70 is True, while "8" at level
        ' 70 is False.
        If ePrimaria.Contains(idAno) AndAlso val > 0 And val < 5 Then
            Return True
        End If

        ' Levels 75 to 80 fail below 10. For example, "8" at level 76 is True, while "12" and "0"
        ' are False.
        If eSecundario.Contains(idAno) AndAlso val > 0 And val < 10 Then
            Return True
        End If

        Return False

    End Function

End Class
