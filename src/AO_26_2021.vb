' Builds a student's biographical record report as pages of a Telerik report button. Print(send)
' or a button click reads the selected student from the session. GetMatriculasParaRegisto turns
' each of that student's enrolments at levels 75, 76 or 77 into a Registo2021 row with per-subject
' marks and an averbamento note. ImprimeMapa splits those rows into groups and fills one page per
' group, with up to three year columns plus the student's identity data. GetENegativa flags marks
' to show as negative, and Publish runs once after all pages, using the send flag stored by
' Print(send).
Imports Telerik.Reporting
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports Gizmox.WebGUI.Forms
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarDal.DALENSINOBASICO
Imports InovarServices.GLOBAL_
Imports InovarServices.EnsinoBasico
Imports InovarServices.Angola

Public Class AO_26_2021
    Inherits ButtonTelerik
    Implements IAmReportButton
    ''' <summary>
    ''' Default True until Print(send) changes it; it is read only when ImprimeMapa calls Publish at
    ''' the very end.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _Tipo As DownloadContentType
    Private _Extensao As String

    Public Property HasObservacoes As Boolean

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' The short name comes from PrintHelper, built from the base type's text and
            ' ButtonText, which the constructor filled from the same helper with the code AO26.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' The flag must be stored before the print path runs, because ImprimeMapa reads _send only
    ''' when it publishes, after all pages are built.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        btPrint_Click()
    End Sub

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Secundario1Ciclo}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value starts at False so the dictionary has a key for each
            ' one; then only Aluno is switched on, the single input this report needs.
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As Object In System.Enum.GetValues(GetType(ReportDataNeeded))
                d.Item(value) = False
            Next
            d.Item(ReportDataNeeded.Aluno) = True
            Return d
        End Get
    End Property


    Public Sub New()

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString(), "AO26")
        ButtonToolTip = "Registo biográfico (1º ciclo secundário)"
        ' A click runs the same path as Print(send), so it publishes with whatever _send last
        ' held.
        SetActionToPrintClick(AddressOf btPrint_Click)
    End Sub

    Public Overridable Sub btPrint_Click()

        Me.Print()
    End Sub

    Private Sub Print()
        Dim helper = SessionHelper.GetFromSession

        ' A zero key means no student is selected; the user gets a warning and nothing is printed.
        If helper.Report.FK_Aluno = 0 Then
            MyMsg.W("Não selecionou o(a) Aluno(a).")
            Exit Sub
        End If

        Me.ImprimeMapa(helper.Report.FK_Aluno)

    End Sub

    Private Sub ImprimeMapa(pkAluno As Integer)
        ' The wait cursor is reset both on the early return for no enrolments and after
        ' publishing.
        Me.Cursor = Cursors.WaitCursor
        Dim lstMatriculas = Me.GetMatriculasParaRegisto(pkAluno)
        If Not lstMatriculas.Any Then
            MyMsg.W("Não existem dados para imprimir.")
            Me.Cursor = Cursors.Default
            Return
        End If

        Dim ialuno As New IdentAluno(pkAluno)
        Dim escola As New Escola(ApplicationHelper.GetFromApplication.Escola.ID)

        ' Each group becomes one page. The code below reads at most the first three rows of a
        ' group and maps them to columns 1, 2 and 3.
        Dim lstSplited = New InovarServices.GLOBAL_.UtilService().GetSplittedList(Of AO_26_2021.Registo2021)(lstMatriculas, 3)
        Dim modelo As New DTOReport

        For Each lst In lstSplited

            Dim lstavaliacao As List(Of Relatorios.Alunos.AN26_2021.Formula.Avaliacao)

            ' Subject lines are the distinct subject names found in any row of the group. A
            ' subject taken in only one year still gets a line, with blank cells in the other
            ' columns.
            Dim distAvaliacao As IEnumerable(Of String) = lst.SelectMany(Function(x) x.Avaliacoes).Select(Function(f) f.Disciplina).Distinct
            lstavaliacao = New List(Of Relatorios.Alunos.AN26_2021.Formula.Avaliacao)
            For Each disc In distAvaliacao
                Dim frm = New Relatorios.Alunos.AN26_2021.Formula.Avaliacao
                frm.Disciplina = disc

                If lst.Count >= 1 Then
                    Dim av = lst(0).Avaliacoes.Find(Function(x) x.Disciplina = disc)
                    If av IsNot Nothing Then
                        ' A numeric MFD is rounded to two decimals away from zero, e.g. "13.456"
                        ' becomes 13.46; non-numeric text is copied as is. MF is written with no
                        ' decimals through N0, e.g. "13.6" becomes "14".
                        frm.MFMFD1 = If(Not IsNumeric(av.MFD), av.MFD, Math.Round(CDbl(av.MFD), 2, MidpointRounding.AwayFromZero).ToString)
                        ' Each negative flag passes the row's idAno, the enrolment level, so
                        ' GetENegativa picks the threshold for that level.
                        frm.MFMFD1Negativa = GetENegativa(av.MFD, lst(0).idAno)
                        frm.EXA1 = av.EXA
                        frm.EXA1Negativa = GetENegativa(av.EXA, lst(0).idAno)
                        frm.MF1 = If(Not IsNumeric(av.MF), av.MF, CDbl(av.MF).ToString("N0"))
                        frm.MF1Negativa = GetENegativa(av.MF, lst(0).idAno)
                    End If
                End If

                ' Same mapping as column 1, applied to the second row of the group.
                If lst.Count >= 2 Then
                    Dim av = lst(1).Avaliacoes.Find(Function(x) x.Disciplina = disc)
                    If av IsNot Nothing Then
                        frm.MFMFD2 = If(Not IsNumeric(av.MFD), av.MFD, Math.Round(CDbl(av.MFD), 2, MidpointRounding.AwayFromZero).ToString)
                        frm.MFMFD2Negativa = GetENegativa(av.MFD, lst(1).idAno)
                        frm.EXA2 = av.EXA
                        frm.EXA2Negativa = GetENegativa(av.EXA, lst(1).idAno)
                        frm.MF2 = If(Not IsNumeric(av.MF), av.MF, CDbl(av.MF).ToString("N0"))
                        frm.MF2Negativa = GetENegativa(av.MF, lst(1).idAno)
                    End If
                End If
                If lst.Count >= 3 Then
                    Dim av = lst(2).Avaliacoes.Find(Function(x) x.Disciplina = disc)
                    If av IsNot Nothing Then
                        frm.MFMFD3 = If(Not IsNumeric(av.MFD), av.MFD, Math.Round(CDbl(av.MFD), 2, MidpointRounding.AwayFromZero).ToString)
                        frm.MFMFD3Negativa = GetENegativa(av.MFD, lst(2).idAno)
                        frm.EXA3 = av.EXA
                        frm.EXA3Negativa = GetENegativa(av.EXA, lst(2).idAno)
                        frm.MF3 = If(Not IsNumeric(av.MF), av.MF, CDbl(av.MF).ToString("N0"))
                        frm.MF3Negativa = GetENegativa(av.MF, lst(2).idAno)
                    End If
                End If
                lstavaliacao.Add(frm)
            Next


            ' The identity fields repeat on every page; the lookups turn the student's codes for
            ' commune, municipality, province and document type into their names.
            Dim frml = New Relatorios.Alunos.AN26_2021.Formula
            frml.Avaliacoes = lstavaliacao
            frml.Comuna = New Ao_Comuna(ialuno.Fk_Comuna).Designacao
            ' The issue date and DME are left blank.
            frml.DataEmissao = ""
            frml.DataNascimento = ialuno.Nascimento.To_ddmmyyyy_ZeroPadded
            frml.DME = ""
            frml.FotografiaAluno = New ImpressoesService().DaFotoAluno(pkAluno).ToImage
            frml.IDRelatorio = ButtonText
            frml.Legenda = $"MFD - Média Final da Disciplina; EXA - Classificação do Exame; MF - Média Final; EXAR - Classificação do Exame de Recurso"
            frml.LocalEmissao = ApplicationHelper.GetFromApplication.Escola.LocalidadeImpressao
            frml.Morada = ialuno.Residencia & " " & ialuno.Residencia2
            frml.Municipio = New Ao_Municipio(ialuno.Fk_Municipio).Designacao
            frml.Naturalidade = New Nacionalidade_Misi(ialuno.Id_NaturalidadePais).Nacionalidade
            frml.NomeAluno = ialuno.Nome
            frml.NomeEscola = ApplicationHelper.GetFromApplication.Escola.NomeImpressao
            frml.NomeMae = ialuno.Mae
            frml.NomePai = ialuno.Pai
            frml.NumDocID = ialuno.OutroDocIdent
            frml.NumProcesso = ialuno.NumeroProcesso
            frml.Provincia = New Ao_Provincium(ialuno.Fk_Provincia).Designacao
            frml.ProvinciaEscola = New Ao_Provincium(escola.Fk_Provincia).Designacao
            frml.Telefones = ialuno.TELEFONE1
            frml.TipoDocID = New Z_TipoIdentificacao(ialuno.Id_TipoDocIdent).Designacao
            frml.ProvinciaMorada = New Ao_Provincium(ialuno.Fk_ProvinciaResidencia).Designacao

            Dim lstAverbamento As New List(Of String)
            ' Each present row overwrites eExame, so the last row of the group decides whether the
            ' page uses "MFD" (exam year) or "MF".
            Dim eExame = ""
            If lst.Count >= 1 Then
                lstAverbamento.Add(lst(0).Averbamento)
                frml.AnoLectivo1 = lst(0).AnoLetivo
                frml.AnoCurricular1 = lst(0).Classe
                ' A non-empty averbamento replaces the enrolment situation in that year's column.
                frml.Situacao1 = If(lst(0).Averbamento <> "", lst(0).Averbamento, lst(0).Situacao)
                frml.Turma1 = lst(0).Turma
                frml.NumeroTurma1 = lst(0).Numero
                eExame = If(lst(0).ComExame, "MFD", "MF")
            End If
            If lst.Count >= 2 Then
                lstAverbamento.Add(lst(1).Averbamento)
                frml.AnoLectivo2 = lst(1).AnoLetivo
                frml.AnoCurricular2 = lst(1).Classe
                frml.Situacao2 = If(lst(1).Averbamento <> "", lst(1).Averbamento, lst(1).Situacao)
                frml.Turma2 = lst(1).Turma
                frml.NumeroTurma2 = lst(1).Numero
                eExame = If(lst(1).ComExame, "MFD", "MF")
            End If
            If lst.Count >= 3 Then
                lstAverbamento.Add(lst(2).Averbamento)
                frml.AnoLectivo3 = lst(2).AnoLetivo
                frml.AnoCurricular3 = lst(2).Classe
                frml.Situacao3 = If(lst(2).Averbamento <> "", lst(2).Averbamento, lst(2).Situacao)
                frml.Turma3 = lst(2).Turma
                frml.NumeroTurma3 = lst(2).Numero
                eExame = If(lst(2).ComExame, "MFD", "MF")
            End If


            ' Empty notes are dropped, so the legend gets a comma-separated tail only when at
            ' least one row has a note.
            lstAverbamento.RemoveAll(Function(x) x = "")

            If lstAverbamento.Any Then
                frml.Legenda &= ", " & String.Join(", ", lstAverbamento)
            End If

            ' Relatorio receives the column mode chosen above, and each group adds one page to the
            ' base report.
            Dim rel = New Relatorios.Alunos.AN26_2021.Relatorio(eExame)
            rel.SetToReport(frml)
            MyBase.AddPage(rel)
        Next
        MyBase.Publish(_send)
        Me.Cursor = Cursors.Default
    End Sub

    Private Function GetMatriculasParaRegisto(idAluno As Integer) As List(Of Registo2021)
        ' All enrolments of the student are loaded, but only levels 75, 76 and 77 are kept. A
        ' student with none of these gets the "no data" warning in ImprimeMapa.
        Dim matrs = (New MatriculaCollection).Where(Matricula.Columns.Fk_Aluno, idAluno).Load
        Dim lstSaida As New List(Of Registo2021)
        For Each matr In matrs
            If matr.Fk_Nivel.IsIn({75, 76, 77}) Then
                Dim turma = New Turma(matr.Fk_Turma)
                ' ComExame is true for turmas whose year is 74, 77 or 80, and it later decides the
                ' MFD versus MF layout.
                Dim eExame = turma.Fk_Ano.IsIn({74, 77, 80})
                ' The marks for this enrolment are fetched for the turma's school year and turma.
                Dim aluno = New AvaliacaoPorAluno().GetAluno2021(matr.Fk_Aluno, turma.AnoLectivo, matr.Fk_Turma)


                Dim lstAvaliacoes As New List(Of Registo2021.rAvaliacao2021)
                For Each av In aluno.Disciplinas
                    Dim mf = av.MF
                    ' When there is no final mark but the third-term value is non-numeric text,
                    ' that text is shown as the final mark. A numeric PT3 is never used here.
                    If String.IsNullOrEmpty(av.MF) AndAlso Not String.IsNullOrEmpty(av.PT3) AndAlso Not IsNumeric(av.PT3) Then
                        mf = av.PT3
                    End If
                    lstAvaliacoes.Add(New Registo2021.rAvaliacao2021 With {.MFD = av.MFD, .MF = mf, .EXA = av.EXA, .EXAR = av.EXAR, .Disciplina = av.Disciplina})
                Next

                Dim averb = New CalculoDeAverbamentosAngola().GetAverbamento(matr.Pk_Matricula, matr.Fk_Turma, MomentoAverbamento.AnoAvaliacao, AverbAngola.Nenhum)
                Dim itm = New Registo2021
                ' AngolaHelper turns the turma's stored year into the label shown in the year
                ' column.
                itm.AnoLetivo = AngolaHelper.GetRealAnoLetivo(turma.AnoLectivo)
                itm.Classe = New NomeAnoEscolar(matr.Fk_Nivel).NomeAbreviadoParaTurma
                itm.Turma = turma.Designacao
                itm.Numero = matr.NumeroOrdemTurma
                itm.Situacao = New InovarDal.DALMISI.SituacaoMatricula(matr.Fk_SituacaoDaMatricula).Descricao
                itm.Avaliacoes = lstAvaliacoes
                itm.temExameRec = turma.Fk_Ano = 1
                itm.ComExame = eExame
                ' Averbamento stays empty unless the calculation returns
                ' Transita_Classe_Exclusao_Faltas. In that case its description is used both in
                ' the situation column and in the legend.
                itm.Averbamento = ""
                If averb.IsIn({AverbAngola.Transita_Classe_Exclusao_Faltas, AverbAngola.Transita_Classe_Exclusao_Faltas}) Then
                    itm.Averbamento = averb.GetDescription()
                End If
                ' idAno holds the enrolment level, not the turma year, and is the value
                ' GetENegativa receives.
                itm.idAno = matr.Fk_Nivel
                lstSaida.Add(itm)
            End If
        Next
        Return lstSaida
    End Function

    ''' <summary>
    ''' Returns True only for a numeric mark strictly between zero and its level's threshold: below
    ''' 5 for levels 69 to 74, below 10 for levels 75 to 80. Non-numeric text, zero and any other
    ''' level give False. Only levels 75 to 77 are kept, so marks here use the below-10 rule: "7"
    ''' gives True, while "10" and "0" give False.
    ''' </summary>
    Private Function GetENegativa(val As String, idAno As Integer) As Boolean
        'Não existem classificações negativas no 3º trimestre nem nas classificações do exc de recurso, que são sempre positivos (entre 10 e 35).
        Dim idAnosMFD As Integer() = {69, 70, 71, 72, 73, 74}
        Dim idAnosMF As Integer() = {75, 76, 77, 78, 79, 80}
        If Not IsNumeric(val) Then Return False

        If idAnosMFD.Contains(idAno) Then
            ' val is a String; it is converted to a number implicitly for these comparisons, after
            ' the IsNumeric check above.
            If val > 0 And val < 5 Then
                Return True
            End If
        ElseIf idAnosMF.Contains(idAno) Then
            If val > 0 And val < 10 Then
                Return True
            End If
        End If

        Return False
    End Function
    ''' <summary>
    ''' One row per kept enrolment, holding the year, class, turma, situation and per-subject marks
    ''' that fill one column of a page.
    ''' </summary>
    Public Class Registo2021
        Public Property AnoLetivo As String
        Public Property Classe As String
        Public Property Turma As String
        Public Property Numero As String
        Public Property Situacao As String
        Public Property Avaliacoes As List(Of rAvaliacao2021)
        Public Property temExameRec As Boolean
        Public Property idAno As Integer
        Public Property ComExame As Boolean
        Public Property Averbamento As String

        ''' <summary>
        ''' The marks for one subject are kept as strings, so text entries pass through unchanged;
        ''' MFD, EXA and MF are the values placed on the page.
        ''' </summary>
        Public Class rAvaliacao2021
            Public Property MFD As String
            Public Property EXA As String
            Public Property MF As String
            Public Property EXAR As String
            Public Property Disciplina As String
        End Class
    End Class

End Class
