' Produces an Angola attendance certificate for the one student selected in the session. Print
' checks that a student is chosen and opens the pre-print dialog with the PDF_DOC option. The
' dialog's callback, Imprime, passes that student and the dialog's choices to ImprimeMapa022.
' ImprimeMapa022 reads the student's last class row for the current school year, fills the AN24
' formula, and publishes the result into _pdf.
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports EnsinoBasico._Classes
Imports InovarDal

Public Class AO_18
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()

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

            For Each i As Object In System.Enum.GetValues(GetType(ReportDataNeeded))
                dict(CInt(i)) = False
            Next

            ' Every key is present and False except Aluno, so only a student has to be chosen
            ' before printing.
            dict(ReportDataNeeded.Aluno) = True

            Return dict
        End Get
    End Property
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO18")
        ButtonToolTip = "Certidão de Frequência"

        SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "Angola"

    Private Sub Imprime(data As PrePrintDTO)
        Dim Session = SessionHelper.GetFromSession

        Me.Cursor = Cursors.WaitCursor

        ImprimeMapa022(Session.Report.FK_Aluno, data)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Print()
        If SessionHelper.GetFromSession.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)

            Return
        End If

        ' Imprime runs with the PrePrintDTO produced by the dialog, which is opened with the
        ' PDF_DOC option.
        PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.PDF_DOC)
    End Sub

    Private Sub ImprimeMapa022(pkAluno As Integer, data As PrePrintDTO)
        Dim alunoService As New InovarServices.GLOBAL_.AlunoService
        Dim curriculosService As New CurriculosService

        Dim report As New DTOReport

        ' Only the current school year is searched. With no row, the method returns before any
        ' page is added or anything is published.
        Dim strAno As List(Of String) = alunoService.DaAnoTurmaAluno(pkAluno, report.MySession.AnoLectivo.Inteiro)

        If strAno.Count = 0 Then
            MyMsg.W("Não foi encontrada matricula para este(a) aluno(a) neste Ano Letivo.")

            Return
        End If

        Dim util As New InovarServices.GLOBAL_.UtilService

        Dim morada = (New InovarServices.EnsinoBasico.AlunoService).Get_DadosMoradaNaturalidade(pkAluno)

        Using r As New Relatorios.Alunos.AN24
            Dim aluno As New IdentAluno(pkAluno)
            ' When several rows exist, the last one is used. Field 0 is the year, 1 the class, 3
            ' the student number, 6 the situation code and 7 the date placed in the situation
            ' clause.
            Dim ultimo As String() = Split(strAno(strAno.Count - 1), "#")

            Dim fkTurma As Integer = CInt(ultimo(5))
            Dim fkCurso As Integer = CInt(ultimo(2))
            Dim isCurso As Boolean = CBool(ultimo(11))

            Dim cursoid As String = ultimo(4)

            Dim textFreq As String = "frequenta"

            Dim textoSituacao As String = ", tendo solicitado a {0} da matricula a " & ultimo(7)

            Dim mostraTexto As Boolean = True

            ' When field 11 is true, the text from field 4 is replaced by the course name looked
            ' up with field 2.
            If isCurso Then
                cursoid = curriculosService.DaNomeCursoDaTurma(fkCurso)
            End If

            ' Codes 2 and 3 switch to the past tense and clear mostraTexto, which is what makes
            ' the situation clause appear. Any other code keeps 'frequenta' and a situation of
            ' just '.'. Example: code 3 with a destination X gives ', tendo solicitado a
            ' transferência da matricula a <field 7> para: X.'
            Select Case ultimo(6)
                Case 2 'anulacao
                    textFreq = "frequentou"
                    textoSituacao = String.Format(textoSituacao, "anulação")
                    mostraTexto = False
                Case 3 'transferido
                    ' The second entry of the returned list is the school named after ' para: '.
                    ' An empty entry omits that part.
                    Dim escolas As List(Of String) = New MatriculasNovoLayoutService().DaEscolaAntesEDepoisDaTransferencia(fkTurma)

                    textFreq = "frequentou"
                    textoSituacao = String.Format(textoSituacao, "transferência") & If(escolas(1) = "", "", " para: " & escolas(1))
                    mostraTexto = False

            End Select

            Dim NovoFormula As New Relatorios.Alunos.AN24.Formula

            NovoFormula.NomeChefeSA = report.MyApp.Escola.NomeChefeServicos
            NovoFormula.NomeEscola = report.MyApp.Escola.NomeImpressao
            NovoFormula.NomeAluno = aluno.Nome
            NovoFormula.NomePai = aluno.Pai
            NovoFormula.NomeMae = aluno.Mae
            NovoFormula.DataNascimento = aluno.Nascimento.To_ddmmyyyy_ZeroPadded
            NovoFormula.CicloEnsino = cursoid
            NovoFormula.NumProcesso = aluno.NumeroProcesso
            NovoFormula.Local = UtilsNewLayout.GetLocalidadeEscola()
            NovoFormula.Data = Now.ToLongStringPortuguese

            NovoFormula.frequenta = textFreq
            NovoFormula.Situacao = If(mostraTexto, "", textoSituacao) & "."

            NovoFormula.ServicoAdmin = report.MyApp.Escola.TipoChefeServicosAdministrativos

            NovoFormula.Ano = ultimo(0)
            NovoFormula.Turma = ultimo(1)


            ' The student-number clause is added only when field 3 is numeric and positive.
            If IsNumeric(ultimo(3)) AndAlso CInt(ultimo(3)) > 0 Then

                NovoFormula.NumAluno = ", com o nº de aluno " & ultimo(3)

            End If
            NovoFormula.Estrangeiro = morada.Naturalidade.Estrangeiro
            NovoFormula.Naturalidade = morada.Naturalidade.NaturalidadePais

            Dim provincia As New Ao_Provincium(aluno.Fk_Provincia)
            ' The check is case-insensitive on the stored designation. Students from abroad get
            ' their country of birth; others get province and municipality.
            If provincia.Designacao.ToUpper = "ESTRANGEIRO" Then
                NovoFormula.Morada = "natural de " & morada.Naturalidade.NaturalidadePais
            Else
                Dim conceho As New Ao_Municipio(aluno.Fk_Municipio)
                NovoFormula.Morada = "na província de " & provincia.Designacao & ", município de " & conceho.Designacao
            End If

            Dim numeroDoc As String = aluno.OutroDocIdent

            NovoFormula.TipoDocID = (New InovarServices.GLOBAL_.UtilService).DaTipoIdentificacao(aluno.Id_TipoDocIdent, False)
            NovoFormula.NumDocID = numeroDoc

            NovoFormula.IDRelatorio = NomeReduzidoRelatorio


            r.AddSource(NovoFormula)
            AddPage(r, data.Formato, False)

            ' Publish runs inside the Using block, and its result is what the PDF property returns
            ' afterwards.
            _pdf = Publish(_send, data)
        End Using
    End Sub

#End Region

End Class
