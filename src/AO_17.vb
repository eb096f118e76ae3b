' Builds an Angola enrolment certificate for each student in the session's matrícula list. Print
' checks that a student is selected and opens an options dialog. The dialog's SelecionouOpcoes
' event calls the six-argument Print overload. For each student, that overload uses the current
' school year, or else the last year the student attended. ImprimeMapa005Angola then fills one
' Formula with names, class, identity, birthplace, course, situation and prior-year attendance,
' and adds it as a page. After the loop, all collected pages are published once, using the _send
' flag set by Print(send).
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarServices.Angola
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports Relatorios.Alunos.AN18
Imports EnsinoBasico._Classes
Imports InovarDal

Public Class AO_17
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Decides whether Publish sends the result. It defaults to True and is overwritten by each
    ''' call of Print(send).
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    Public Sub New()
        ' The report code goes through PrintHelper together with this control's type name, and
        ' NomeReduzidoRelatorio reuses the resulting ButtonText.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO17")
        ButtonToolTip = "Certidão de Matrícula"

        ' A button click goes to the parameterless Print, the same path that Print(send) takes.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.EBasico}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)

            ' Every ReportDataNeeded value starts as False, so callers find a key for each one.
            ' Afterwards only Turma and Aluno are set to True.
            For Each i As Object In System.Enum.GetValues(GetType(ReportDataNeeded))
                dict(CInt(i)) = False
            Next

            dict(ReportDataNeeded.Turma) = True
            dict(ReportDataNeeded.Aluno) = True

            Return dict
        End Get
    End Property


    Private Sub Print()
        Dim Session = SessionHelper.GetFromSession

        ' Without a selected student there is nothing to print, so the options dialog is never
        ' opened.
        If Session.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)

            Return
        End If

        ' The dialog receives the selected student key. Its SelecionouOpcoes event is routed to
        ' the Print overload that takes the chosen options, so printing continues only from that
        ' event.
        Dim opcoes As New JEscolhe_ASE_Observacoes(Session.Report.FK_Aluno) : AddHandler opcoes.SelecionouOpcoes, AddressOf Print
        opcoes.ShowDialog()
    End Sub

    Private Sub Print(sase As Boolean, obs As String, tipo As InovarMais.Core.Shared.DownloadContentType, extensao As String, ComMorada As Boolean, comBI As Boolean)
        Dim Session = SessionHelper.GetFromSession

        ' The school year is read once as a number for lookups and once as text for the
        ' certificate wording, and both are passed to every page.
        Dim anoLectivo = Session.AnoLectivo.Inteiro
        Dim anoLetivoTexto = Session.AnoLectivo.Texto

        Dim jaEnviadoUmalguns As Boolean = False

        Dim alunoService As New InovarServices.GLOBAL_.AlunoService

        ' Each value of Matriculas is used as a student key. A student with no class row in the
        ' current year falls back to the latest year attended. A student with no year at all gets
        ' a message and no page.
        For Each kvp In Session.Report.Matriculas
            If alunoService.DaAnoTurmaAluno(kvp.Value, anoLectivo).Count = 0 Then
                Dim ultimoAnoLectivoDoAluno As Integer = alunoService.DaUltimoAnoLectivoFrequentadoPeloAluno(kvp.Value)
                ' Reset for each student so that the message below depends only on this student's
                ' lookup.
                jaEnviadoUmalguns = False

                If ultimoAnoLectivoDoAluno > 0 Then
                    jaEnviadoUmalguns = True

                    ImprimeMapa005Angola(kvp.Value, ultimoAnoLectivoDoAluno, sase, obs, tipo, extensao, ComMorada, comBI, anoLetivoTexto)
                End If

                If Not jaEnviadoUmalguns Then
                    MyMsg.W("Não foram encontradas matrículas para este(a) aluno(a).")
                End If
            Else
                ImprimeMapa005Angola(kvp.Value, anoLectivo, sase, obs, tipo, extensao, ComMorada, comBI, anoLetivoTexto)
            End If
        Next

        ' Runs once after the loop, so all pages added by ImprimeMapa005Angola go out together in
        ' the format and extension chosen in the dialog.
        Publish(_send, New PrePrintDTO With {.Formato = tipo, .Extensao = extensao})
    End Sub

    Private Sub ImprimeMapa005Angola(pkAluno As Integer, anoLectivo As Integer, ase As Boolean, obs As String, tipo As InovarMais.Core.Shared.DownloadContentType, extensao As String, ComMorada As Boolean, comBI As Boolean, anoLetivoTexto As String)

        ' The default cursor is restored only at the end of the method, after the Using block
        ' closes.
        Me.Cursor = Cursors.WaitCursor

        Dim util As New InovarServices.EnsinoBasico.UtilService
        Dim alunoService As New InovarServices.GLOBAL_.AlunoService
        Dim turmaService As New TurmaServiceNovoLayout
        Dim curriculosService As New CurriculosService
        Dim novoLayoutService As New TurmaServiceNovoLayout

        Dim morada = (New InovarServices.EnsinoBasico.AlunoService).Get_DadosMoradaNaturalidade(pkAluno)

        Dim report As New DTOReport

        ' The POPH check uses the session's class, not the class found for this student, and its
        ' result is passed to the Relatorio constructor.
        Dim isPOPH As Boolean = novoLayoutService.CheckTurmaFinanciadaPOPH(SessionHelper.GetFromSession.Report.FK_Turma)

        Using r As New Global.Relatorios.Alunos.AN18.Relatorio(isPOPH)

            Dim Formulas As New List(Of Formula)

            Dim aluno As New IdentAluno(pkAluno)
            Dim fkMatricula As Integer = 0

            ' Each entry is a '#'-separated row, and the loop below reads fields 0, 1, 2, 3, 5 and
            ' 9 from it.
            Dim strAno As List(Of String) = alunoService.DaAnoTurmaAluno(pkAluno, anoLectivo)

            'preencher dados
            Dim ano As String = ""
            Dim turma As String = ""
            Dim numero As Integer = 0
            Dim fkTurma As Integer = 0
            Dim aseTexto As String = ""

            ' Year and class texts accumulate across rows, joined by ' / '. The class key, number,
            ' ASE text and matrícula key keep the values of the last row. Example: rows starting
            ' '7#A#' and '8#B#' give ano '7 / 8' and turma 'A / B'. With no rows, everything stays
            ' empty or 0, so Turma and Matricula are loaded with key 0.
            For i As Integer = 0 To strAno.Count - 1
                Dim elems = Split(strAno(i), "#")
                If Trim(ano) = "" Then
                    ano = elems(0)
                Else
                    ano = ano & " / " & elems(0)
                End If
                If Trim(turma) = "" Then
                    turma = elems(1)
                Else
                    turma = turma & " / " & elems(1)
                End If
                fkTurma = util.TryGetValue(Of Integer)(elems(2), 0)
                numero = util.CDouble(elems(3))
                aseTexto = util.TryGetValue(Of String)(elems(9), "")
                fkMatricula = util.TryGetValue(Of Integer)(elems(5), 0)
            Next

            Dim NovoFormula As New Formula

            NovoFormula.TextoMatricula = "- Matriculou-se no ano letivo de " & anoLetivoTexto & " neste estabeleciomento de ensino, no(a) " & ano & " turma " & turma
            ' The number clause is added only when the row number is positive. The
            ' NumPautaTurmaProcesso setting swaps in the student's process number instead of the
            ' class number.
            If numero > 0 Then
                If report.MyApp.Config.NumPautaTurmaProcesso Then
                    NovoFormula.TextoMatricula += ", com o número " & aluno.NumeroProcesso
                Else
                    NovoFormula.TextoMatricula += ", com o número " & numero
                End If
            End If

            ' Loaded from the last row's class key. It supplies the school and, for secondary
            ' students without an active record, the course.
            Dim musrtt As New InovarDal.DALENSINOBASICO.Turma(fkTurma)

            Dim musrttEscrocoEncerramento As New InovarDal.DALIDENT.EscolasAgrupamento(musrtt.Fk_Escola)

            Dim muposydt As String = If(musrttEscrocoEncerramento.IsNew, "", musrttEscrocoEncerramento.NomeEscola)

            Dim matri As New InovarDal.DALENSINOBASICO.Matricula(fkMatricula)
            ' erer maps each NivelEnsino to whether the matrícula's level belongs to it. Its
            ' Secundario entry drives both the Secundario flag and the course lookup.
            Dim erer = turmaService.VerificaNivelPeloAno(matri.Fk_Nivel)



            ' The rows from the previous year decide TeveFrequencia and, when present, the
            ' attendance sentence built near the end.
            Dim anoLetivoPassado As Integer = AngolaHelper.GetAnoAnterior(anoLectivo)
            Dim anosLetivosPassados As List(Of String) = alunoService.DaAnoTurmaAluno(pkAluno, anoLetivoPassado)
            Dim tevePass As Boolean = anosLetivosPassados.Count > 0


            ' The NISS clause is empty when SubsidioNumero is empty. With comBI it is replaced
            ' outright by the identity document type and number, even when a NISS exists.
            Dim sdsdsd As String = If(aluno.SubsidioNumero = "", "", ", com o NISS " & aluno.SubsidioNumero)
            If comBI Then
                Dim util3 As New InovarServices.GLOBAL_.UtilService
                sdsdsd = ", com o " & util3.DaTipoIdentificacao(aluno.Id_TipoDocIdent, False) & " " & aluno.OutroDocIdent
            End If

            NovoFormula.NomeChefeSA = report.MyApp.Escola.NomeChefeServicos
            NovoFormula.NomeEscola = report.MyApp.Escola.NomeImpressao
            NovoFormula.NomeAluno = aluno.Nome
            NovoFormula.NISS = sdsdsd
            NovoFormula.NomePai = aluno.Pai
            NovoFormula.NomeMae = aluno.Mae
            NovoFormula.DataNascimento = aluno.Nascimento

            Dim provincia As New Ao_Provincium(aluno.Fk_Provincia)
            ' ToUpper makes the check case-insensitive on the stored designation. Students from
            ' abroad get their country of birth; all others get province and municipality.
            If provincia.Designacao.ToUpper = "ESTRANGEIRO" Then
                NovoFormula.Morada = "natural de " & morada.Naturalidade.NaturalidadePais
            Else
                Dim conceho As New Ao_Municipio(aluno.Fk_Municipio)
                NovoFormula.Morada = "na província de " & provincia.Designacao & ", município de " & conceho.Designacao
            End If


            NovoFormula.AnoLetivoCorrente = anoLetivoTexto

            NovoFormula.Ano = ano
            NovoFormula.Turma = turma
            NovoFormula.Numero = numero
            NovoFormula.NumProcesso = aluno.NumeroProcesso

            NovoFormula.ConcelhoEscola = UtilsNewLayout.GetLocalidadeEscola()
            NovoFormula.DataCertidao = ConstroiDataExtenso(Now, False)

            NovoFormula.ServicoAdmin = report.MyApp.Escola.TipoChefeServicosAdministrativos

            NovoFormula.PrintaASE = ase

            NovoFormula.Ase = aseTexto

            ' With ComMorada, the two residence lines and a line break come first, followed by the
            ' free-text observations from the dialog.
            NovoFormula.Obs = If(ComMorada, aluno.Residencia & " " & aluno.Residencia2 & Environment.NewLine, "")
            NovoFormula.Obs += If(obs.Length > 0, obs, "")
            NovoFormula.Secundario = erer.Item(InovarServices.EnsinoBasico.NivelEnsino.Secundario)
            NovoFormula.IDRelatorio = ButtonText

            Dim cursoSecundario As String = ""
            ' Active HabilitacoesSecundario rows (Activo not 0) take precedence, and the
            ' curriculum of the first one names the course. With no such rows, the course of the
            ' class is used. Non-secondary students get an empty course.
            If erer.Item(InovarServices.EnsinoBasico.NivelEnsino.Secundario) Then
                Dim dsd As HabilitacoesSecundarioCollection = DALIDENT.DB.Select.From(HabilitacoesSecundario.Schema) _
                    .Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                    .And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                    .ExecuteAsCollection(Of HabilitacoesSecundarioCollection)

                If dsd.Count = 0 Then
                    cursoSecundario = curriculosService.DaCursoDaTurma(musrtt.Pk_Turma).Nome
                Else
                    cursoSecundario = (curriculosService.DaCurso(dsd.First.Fk_Curriculo)).Nome
                End If
            End If
            NovoFormula.Curso = cursoSecundario


            ' The placeholder is filled according to the situation code. For example, code 3 gives
            ' ', tendo sido transferido(a) a ' followed by the formatted situation date. Any other
            ' code leaves the text empty.
            Dim sitformat As String = ", tendo {0} a " & matri.DataSituacaoDaMatricula.To_ddmmyyyy_ZeroPadded


            Select Case matri.Fk_SituacaoDaMatricula
                Case 2 'anulacao
                    sitformat = String.Format(sitformat, "anulado a matrícula")
                Case 3 'transferido
                    sitformat = String.Format(sitformat, "sido transferido(a)")
                Case 4 'excluido faltas
                    sitformat = String.Format(sitformat, "sido excluído(a) por faltas")

                Case Else
                    sitformat = ""
            End Select

            NovoFormula.TextoSituacao = sitformat


            NovoFormula.TeveFrequencia = tevePass

            If tevePass Then
                Dim turmaService1 As New TurmaServiceNovoLayout
                Dim utilService As New InovarServices.GLOBAL_.UtilService

                ' Only the last row of the previous year is used. Field 6 holds its situation
                ' code, field 10 the aproveitamento flag, field 8 the level and field 0 the year
                ' text.
                Dim ultimas As String() = Split(anosLetivosPassados.Last, "#")

                Dim sit As Integer = CInt(ultimas(6))

                Dim f = utilService.GetSituacoesMatriculado
                ' The sentence is written only when that situation is among those returned by
                ' GetSituacoesMatriculado. Otherwise TeveFrequencia is True but TextoFrequencia is
                ' not set here.
                If f.Contains(sit) Then
                    Dim anoP = AngolaHelper.GetRealAnteriorAnoLetivo(anoLectivo)
                    Dim texAproveitamento As String = If(CBool(ultimas(10)), "com", "sem")
                    Dim erer1 = turmaService1.VerificaNivelPeloAno(ultimas(8))

                    Dim texNivel As String = If(erer1.Item(InovarServices.EnsinoBasico.NivelEnsino.Curso), "do curso", "de escolaridade")

                    ' Pre-school levels get a short sentence without aproveitamento. Other levels
                    ' read, for example, '- Frequentou, com aproveitamento, no ano letivo <anoP>,
                    ' o(a) <year> de escolaridade', with 'do curso' for course levels.
                    Dim tresF = If(erer1.Item(InovarServices.EnsinoBasico.NivelEnsino.PreEscolar), "- Frequentou, no ano letivo {0}, o Pré escolar".FormatWith(anoP), "- Frequentou, {0} aproveitamento, no ano letivo {1}, o(a) {2} {3}".FormatWith(texAproveitamento, anoP, ultimas(0), texNivel))

                    NovoFormula.TextoFrequencia = tresF
                End If
            End If

            ' The page is built and added inside the Using block, before the report object is
            ' disposed.
            r.AddSource(NovoFormula)

            r.SetToReport()

            AddPage(r, tipo, False)
        End Using

        Me.Cursor = Cursors.Default
    End Sub
End Class
