' Produces a secondary-education certidão as a report button, one page per enrolment in the report
' session. A click runs a chain: Print asks whether to add a component column, Comp or SemComp
' stores that choice and calls OnPrint, and OnPrint checks a student is selected, captures the
' RGPD logging context and opens the pre-print dialog. Its callback reaches ImprimeMapaS01Telerik,
' which fills a Formula per student, adds a page, publishes the PDF and logs each student. Fields
' set early in this chain are read later, so the steps must run in this order.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALIMAGENS
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.UI
Imports Relatorios.Alunos
Imports InovarMais.Core.Web.Extensions.UI.General
Imports InovarMais.Core.Extensions.Data
Imports InovarServices
Imports InovarServices.EnsinoSecundario
Imports InovarServices.EnsinoBasico
Imports InovarServices.DALDTOs

Public Class S01
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

#Region "Constructor"
    Public Sub New()
        ' The button caption comes from the certification helper, given this instance's ToString
        ' and the code "S01".
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "S01")
        ButtonToolTip = "Certidão"

        ' Clicking the button only starts the prompt chain; it does not print directly.
        SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region

#Region "Outside properties and methods"

    ''' <summary>
    ''' Starts as True, so a click on the button publishes with send on; only Print(send) changes it
    ''' before publishing reads it.
    ''' </summary>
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
            ' Derived from ButtonText, which already came from the same helper in the constructor.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Only stores the flag and opens the same prompt; the flag is read much later, in
    ''' PublishWithFileName.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array: this report names no teaching level.
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every member of ReportDataNeeded starts as False, so the dictionary always has a key
            ' for each value; only Turma and Aluno are then turned on.
            For Each d As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(d) = False
            Next
            ret(ReportDataNeeded.Turma) = True
            ret(ReportDataNeeded.Aluno) = True

            Return ret
        End Get
    End Property

#End Region

#Region "Print click"
    ''' <summary>
    ''' Read by ImprimeMapaS01Telerik both to pick the data-table query and to set
    ''' ComColunaComponente on the report.
    ''' </summary>
    Private comComponente As Boolean

    ''' <summary>
    ''' These three values are captured in OnPrint and later used by SaveRGPDLog, so OnPrint must
    ''' run before the log is written.
    ''' </summary>
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    Private Sub Comp()
        comComponente = True
        OnPrint()
    End Sub
    Private Sub SemComp()
        comComponente = False
        OnPrint()
    End Sub

#End Region

    Private Sub Print()

        ' The answer decides which of the two handlers runs; both end in OnPrint, differing only
        ' in comComponente.
        MyMsg.YN("Imprimir com coluna para componente?", AddressOf Comp, AddressOf SemComp)
    End Sub

    Private Sub OnPrint()

        ' Stops when no student is selected (FK_Aluno = 0), showing the warning text used as the
        ' dictionary key.
        If Utils.BadDataOn(New Dictionary(Of String, Boolean) From {
             {MyMsg.MyWarnings.NaoSelecionouOAluno.GetDescription(), (SessionHelper.GetFromSession.Report.FK_Aluno = 0)}
            }) Then Return


        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.UI.General.GetCallerIP(Me)
        ' The view name logged for RGPD is the short and long report names joined by a space.
        _vista = String.Concat(Me.NomeReduzidoRelatorio, " ", Me.NomeExtensoRelatorio)

        ' The dialog offers PDF/DOC format and a yes/no option whose lambda copies the answer into
        ' AssinaturaPeloOrgaoGestao on the options passed to Imprime.
        PrePrint.Open(AddressOf Imprime, New Tuple(Of PrePrint.Opcao, Object())() {
                      Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {}),
                      Tuple.Create(PrePrint.Opcao.SimNao, New Object() {"Assinatura pelo orgão de gestão", New Action(Of Boolean, PrePrintDTO)(Sub(x As Boolean, opcoes As PrePrintDTO)
                                                                                                                                             opcoes.AssinaturaPeloOrgaoGestao = x
                                                                                                                                         End Sub)})})
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        ImprimeMapaS01Telerik(data)
    End Sub


    Private Sub ImprimeMapaS01Telerik(data As PrePrintDTO)
        Dim servicoUtil As New InovarServices.GLOBAL_.UtilService()
        Dim curriculoServ As New EnsinoSecundario.CurriculosService()
        Dim car As New InovarServices.GLOBAL_.AlunoService
        Dim ensinoService As New EnsinoSecundario.SecundarioService()


        Dim session As SessionHelper = SessionHelper.GetFromSession()
        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()

        ' With no enrolment list but a selected student, the current enrolment/student pair is
        ' added so the loop below has one entry; the key is the enrolment and the value the
        ' student.
        If Not session.Report.Matriculas.Any AndAlso session.Report.FK_Aluno <> 0 Then
            session.Report.MatriculasAdd(session.Report.FK_Matricula, session.Report.FK_Aluno)
        End If

        Dim alunosRGPD As New List(Of IdentAluno)

        For Each ent In session.Report.Matriculas

            Dim aluno As New IdentAluno(ent.Value)
            ' Takes the student's active habilitation record (Activo not 0); it supplies the
            ' curriculum and the internal course code used below.
            Dim hab As HabilitacoesSecundario = DALIDENT.DB.Select() _
            .From(HabilitacoesSecundario.Schema) _
            .Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno) _
            .And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
            .ExecuteSingle(Of HabilitacoesSecundario)()

            If hab Is Nothing Then
                MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
                ' Exit Sub leaves the whole method, so for every student, earlier ones included,
                ' no page is published and no RGPD log is written.
                Exit Sub
            End If

            Dim lista As DTOHabilitacoesSecundario = car.DaHabilitacoesSecundario(aluno.Pk_IdentAluno, hab.Fk_Curriculo)

            If lista Is Nothing Then
                MyMsg.W("O(a) aluno(a) selecionado(a) não tem habilitações.")
                Exit Sub
            End If

            Dim Dt As DataTable
            If comComponente Then
                ' With the component column chosen, the complement query is used; the row loop
                ' below reads a Componente column only if the table has one.
                Dt = New EnsinoSecundario.ImpressoesService().ImprimirMapa001Complemento(lista)
            Else
                Dt = New EnsinoSecundario.ImpressoesService().ImprimirMapa001(lista)
            End If


            ' Averages are formatted as the number followed by its wording in brackets, e.g. 15
            ' becomes "15(" plus the DaNotaPorExtenso text plus ")"; a zero average is replaced by
            ' "--".
            Dim MediaGeralfinal As String = CStr(lista.Nota_MediaComEF) & "(" & servicoUtil.DaNotaPorExtenso(lista.Nota_MediaComEF) & ")"

            If lista.Nota_MediaComEF = 0 Then
                MediaGeralfinal = "--"
            End If

            Dim MediaGeralfinalAcesso As String = CStr(lista.NotaMediaAcessoComEF) & "(" & servicoUtil.DaNotaPorExtenso(lista.NotaMediaAcessoComEF) & ")"

            If lista.NotaMediaAcessoComEF = 0 Then
                MediaGeralfinalAcesso = "--"
            End If

            Dim MediaGeralfinalSemEF As String = CStr(lista.NotaMediaSemEF) & "(" & servicoUtil.DaNotaPorExtenso(lista.NotaMediaSemEF) & ")"

            If lista.NotaMediaSemEF = 0 Then
                MediaGeralfinalSemEF = "--"
            End If

            Dim MediaGeralfinalAcessoSemEF As String = CStr(lista.NotaMediaAcessoSemEF) & "(" & servicoUtil.DaNotaPorExtenso(lista.NotaMediaAcessoSemEF) & ")"

            If lista.NotaMediaAcessoSemEF = 0 Then
                MediaGeralfinalAcessoSemEF = "--"
            End If

            ' Status text: with no enrolment key it stays "Frequentou"; with a key it becomes
            ' "Frequenta" unless the enrolment situation is 2, 3 or 4; any non-zero average with
            ' EF then overrides it with "Concluiu".
            Dim concluiu As String = "Frequentou"
            If ent.Key <> Nothing Then
                Dim matriculaAluno = New Matricula(ent.Key)
                concluiu = "Frequenta"
                If {2, 3, 4}.Contains(matriculaAluno.Fk_SituacaoDaMatricula) Then
                    concluiu = "Frequentou"
                End If
            End If


            If lista.Nota_MediaComEF <> 0 Then
                concluiu = "Concluiu"
            End If

            If lista.AnoLectivo12Ano_Texto Is Nothing Then
                ' An empty string keeps the Length check for AnoConclusao from failing on Nothing.
                lista.AnoLectivo12Ano_Texto = ""
            End If

            Dim svcAluno As New InovarServices.EnsinoBasico.AlunoService(), _
                mn As DTOMoradaNaturalidadeAluno = svcAluno.Get_DadosMoradaNaturalidade(aluno.Pk_IdentAluno)


            ' Membership of the internal course code in this list sets tecnologico, which selects
            ' "PAT" over "PAA" and, together with isArtistico, sets the Tecnologico flag.
            Dim tecnologico As Boolean = hab.CodigoInternoCurso.IsIn(204, 205, 206, 207, 208, 209, 210, _
                                                                     211, 212, 213, 479, 488, 489, 490, _
                                                                     491, 492, 493, 494, 495, 496, 497, _
                                                                     498, 499, 500, 623, 624, 629, 659)
            Dim isArtistico As Boolean = InovarServices.EnsinoSecundario.CodigosCursoSecundario.IsArtistico(hab.CodigoInternoCurso)
            ' Lists the classes of all the student's enrolments, most recent school year first, so
            ' row 0 is the latest class.
            Dim dtT As DataTable = DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma) _
                                     .From(Matricula.Schema) _
                                     .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                                     .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno) _
                                     .OrderDesc(Turma.Columns.AnoLectivo) _
                                     .ExecuteDataSet().Tables(0)

            Dim finac As Boolean = False
            If dtT.Rows.Count > 0 Then
                ' Only that latest class is checked for financing; without rows finac stays False.
                ' The result goes to the Relatorio constructor.
                Dim _pkT As Integer = dtT.Rows(0).Try(Turma.Columns.Pk_Turma, 0)
                finac = (New TurmaServiceNovoLayout).CheckTurmaFinanciadaPOPH(_pkT)
            End If

            Dim rel As New RelatorioSEC001_SEC001_CC.Relatorio(finac, "S01")
            Dim appHelperRel = ApplicationHelper.GetFromApplication()
            Dim _dalLogotipo As New LogotiposRelatoriosEnsinoBasico(LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola, 1)

            Dim Certidao As New RelatorioSEC001_SEC001_CC.Formula()

            ' A school-year text of six characters or fewer is left out of the certidão.
            Certidao.AnoConclusao = If(lista.AnoLectivo12Ano_Texto.Length > 6, lista.AnoLectivo12Ano_Texto, "")

            ' The pre-print yes/no answer chooses who signs: the management body or the head of
            ' administrative services.
            If data.AssinaturaPeloOrgaoGestao Then

                Certidao.CargoServicosAdmin = Trim(appHelper.Escola.TipoOrgaoGestao)
                Certidao.ChefeSAe = Trim(appHelper.Escola.NomeOrgaoGestao)

            Else

                Certidao.CargoServicosAdmin = Trim(appHelper.Escola.TipoChefeServicosAdministrativos)
                Certidao.ChefeSAe = Trim(appHelper.Escola.NomeChefeServicos)
            End If


            Certidao.Ciclo = "Curso " + lista.Nome_Curriculo.Replace("Curso", "")
            Certidao.ComColunaComponente = comComponente
            Certidao.Concelho = mn.Naturalidade.Concelho
            Certidao.ConcelhoEscola = UtilsNewLayout.GetLocalidadeEscola()
            Certidao.Concluiu_Frequenta = concluiu
            Certidao.DataDiploma = If(
            (Utils.CData(lista.Data_Diploma) = New DateTime(1900, 1, 1)), [String].Empty, lista.Data_Diploma)
            Certidao.DataNascimento = aluno.Nascimento.To_ddmmyyyy_ZeroPadded()
            Certidao.Estrangeiro = mn.Naturalidade.Estrangeiro
            Certidao.Freguesia = mn.Naturalidade.Freguesia
            Certidao.MediaFinalCurso = String.Concat(MediaGeralfinal, " Valores")
            Certidao.MediaFinalAcessoSuperior = String.Concat(MediaGeralfinalAcesso, " Pontos")

            ' Course code at least 635 without PAFC: the without-EF values are blanked and plain
            ' labels used. With PAFC they are blanked only when the EF average is higher, e.g. 16
            ' against 15 hides them and 14 against 15 shows both. Otherwise both appear with the
            ' EF wording.
            If hab.CodigoInternoCurso >= 635 AndAlso Not lista.PAFC Then

                Certidao.MediaFinalAcessoSuperiorCursoSemEF = ""
                Certidao.MediaFinalCursoSemEF = ""
                Certidao.TextoMediaFinal = "Média Final:"
                Certidao.TextoMediaFinalEnsinoSuperior = "Média de Acesso ao Ensino Superior:"

            ElseIf lista.PAFC Then

                'Se a média com EF for maior que a média geral sem EF, nao é para esconder os resultados sem a EF
                If lista.Nota_MediaComEF > lista.NotaMediaSemEF Then

                    Certidao.MediaFinalAcessoSuperiorCursoSemEF = ""
                    Certidao.MediaFinalCursoSemEF = ""
                    Certidao.TextoMediaFinal = "Média Final:"
                    Certidao.TextoMediaFinalEnsinoSuperior = "Média de Acesso ao Ensino Superior:"

                Else
                    Certidao.MediaFinalAcessoSuperiorCursoSemEF = String.Concat(MediaGeralfinalAcessoSemEF, " Pontos")
                    Certidao.MediaFinalCursoSemEF = String.Concat(MediaGeralfinalSemEF, " Valores")
                    Certidao.TextoMediaFinal = "Média Final (com o contributo de Educação Física):"
                    Certidao.TextoMediaFinalEnsinoSuperior = "Média de Acesso ao Ensino Superior (com o contributo de Educação Física):"
                End If

            Else

                Certidao.MediaFinalAcessoSuperiorCursoSemEF = String.Concat(MediaGeralfinalAcessoSemEF, " Pontos")
                Certidao.MediaFinalCursoSemEF = String.Concat(MediaGeralfinalSemEF, " Valores")
                Certidao.TextoMediaFinal = "Média Final (com o contributo de Educação Física):"
                Certidao.TextoMediaFinalEnsinoSuperior = "Média de Acesso ao Ensino Superior (com o contributo de Educação Física):"

            End If

            Certidao.Naturalidade = mn.Naturalidade.NaturalidadePais
            Certidao.NomeAluno = aluno.Nome
            Certidao.NomeCurso = "Curso " + lista.Nome_Curriculo.Replace("Curso", "")
            Certidao.NomeEscola = appHelperRel.Escola.NomeImpressao
            Certidao.NomeMae = aluno.Mae
            Certidao.NomePai = aluno.Pai
            Certidao.NomePat = lista.Projecto
            Certidao.NProcesso = aluno.NumeroProcesso.ToString()
            Certidao.Tecnologico = tecnologico Or isArtistico
            ' The PAT grade is converted with CDouble before formatting, so it shows as number
            ' plus wording; unlike the averages, zero is not replaced by "--".
            Certidao.NotaPat = CStr(servicoUtil.CDouble(lista.PAT)) & "(" & servicoUtil.DaNotaPorExtenso(servicoUtil.CDouble(lista.PAT)) & ")"
            Certidao.DescricaoPat = If(tecnologico, "PAT", "PAA")

            Dim Dados As New List(Of RelatorioSEC001_SEC001_CC.Formula.Dados)

            ' Each row of the grade table becomes one Dados line, values read by column name as
            ' strings.
            For Each row As DataRow In Dt.Rows
                Dim Disciplina As String = row.Try("Disciplina")
                Dim Componente As String = ""

                If Dt.Columns.Contains("Componente") Then
                    Componente = row.Try("Componente")
                End If

                Dim Nota10Ano As String = row.Try("Nota10Ano")
                Dim Nota11Ano As String = row.Try("Nota11Ano")
                Dim Nota12Ano As String = row.Try("Nota12Ano")
                Dim NotaExame As String = row.Try("NotaExame")
                Dim NotaFinal As String = row.Try("NotaFinal")

                Dim X As New RelatorioSEC001_SEC001_CC.Formula.Dados()

                X.Componente = Componente
                X.Disciplina = Disciplina
                X.Nota10Ano = Nota10Ano
                X.Nota11Ano = Nota11Ano
                X.Nota12Ano = Nota12Ano
                X.NotaExame = NotaExame
                X.NotaFinal = NotaFinal

                Dados.Add(X)

            Next

            Certidao.ListaDados = Dados

            ' The curso is loaded from the curriculum in lista, not in hab; its internal code
            ' drives the two checks below.
            Dim cursoAluno = New Curso(lista.FK_Curriculo)

            If CodigosCursoSecundario.IsDecretoLei55(cursoAluno.Codigo_Interno) Then


                ' Decree-Law 55 courses drop the without-EF access average even if the branch
                ' above set it.
                Certidao.MediaFinalAcessoSuperiorCursoSemEF = ""

            End If

            ' The access average stays only for courses that are neither scientific-humanistic nor
            ' in the qualitative-assessment list, and only when PAT is non-zero; e.g. a
            ' non-scientific-humanistic course with PAT 0 gets a blank access average.
            Dim AddPageMediaFinalAcesso As Boolean = (Not CodigosCursoSecundario.IsCientificoHumanistico(cursoAluno.Codigo_Interno) AndAlso
                                                      Not InovarServices.MacauService.GetCodigosInternosAvaliacaoQualitativa().Contains(cursoAluno.Codigo_Interno))

            If AddPageMediaFinalAcesso AndAlso servicoUtil.CDouble(lista.PAT) = 0 Then
                AddPageMediaFinalAcesso = False
            End If

            If Not AddPageMediaFinalAcesso Then
                Certidao.MediaFinalAcessoSuperior = ""
            End If


            rel.SetToReport(Certidao)

            ' Each student adds a page to the same report; nothing is published until the loop
            ' ends.
            AddPage(rel, data.Formato, False)


            alunosRGPD.Add(aluno)

        Next


        ' _send decides whether the result is sent; the bytes are kept for the PDF property.
        _pdf = PublishWithFileName(_send, data, Me.NomeReduzidoRelatorio)

        SaveRGPDLog(alunosRGPD)

    End Sub


#Region "IHaveDadosSensiveis"

    Private Sub SaveRGPDLog(alunos As List(Of IdentAluno))
        If alunos IsNot Nothing Then
            ' The only field recorded as viewed is the date of birth, which this report prints.
            Dim cmps As List(Of String) = {"Data de nascimento"}.ToList()
            For Each al As IdentAluno In alunos
                ' Students that were not loaded (IsNew) are not logged.
                If Not al.IsNew Then
                    RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.BuildEntidadeFromAluno(al), cmps, _entUtilizador))
                End If
            Next
        End If
    End Sub
#End Region


End Class
