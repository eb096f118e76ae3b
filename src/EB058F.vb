' Builds a simplified class-list report for one or more classes and exposes it through the
' report-button contract. The constructor registers the parameterless Print as the click action,
' and Print(send) records the send flag and then runs the same flow. Print opens the PrePrint
' dialog with Imprime as the callback. Imprime sends each class either to the professional builder
' or to the regular builder, and each builder adds one Relatorios.Alunos.EB058F page with sorted
' rows. After all pages are added, a single PublishWithFileName call stores the bytes in _pdf.
Imports Relatorios.Alunos
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico.UtilService
Imports InovarMais.Core.Shared

Public Class EB058F
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Defaults to True and is replaced on each Print(send) call; Imprime passes it to
    ''' PublishWithFileName when publishing.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until Imprime publishes, and keeps its previous value when Imprime returns
    ''' early because no class is available.
    ''' </summary>
    Private _pdf As Byte ()
    ''' <summary>
    ''' Set once in the constructor; together with the session's FK_Turma it decides which PrePrint
    ''' options are offered.
    ''' </summary>
    Private _fromMenuRelatorioGeral As Boolean = False


    Public ReadOnly Property PDF As Byte () Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New(Optional nomeMenu As String = "", Optional fromRelatorios As Boolean = False)
        ' When the button is not created from the general reports menu, the session report's class
        ' data is auto-filled before anything else runs.
        If Not fromRelatorios Then SessionHelper.GetFromSession.Report.TurmasAutoFill
        _fromMenuRelatorioGeral = fromRelatorios

        ' An empty or whitespace menu name falls back to the object's ToString before the
        ' certified report name is built.
        If String.IsNullOrWhiteSpace(nomeMenu) Then nomeMenu = Me.ToString

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(nomeMenu, "EB058F")
        ButtonToolTip = "Relação de Turma Simplificado"
        SetActionToPrintClick(AddressOf Print)

    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Recomputed on every read; its value is used both as the report ID in each page
            ' header and as the file name when publishing.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {
               NivelEnsino.Tipo1,
               NivelEnsino.Creche,
               NivelEnsino.Bercario,
               NivelEnsino.Tipo2,
               NivelEnsino.Tipo3,
               NivelEnsino.TurmasCEF,
               NivelEnsino.TurmasVocacional,
               NivelEnsino.CEBTurmasUnecaPorCiclo,
               NivelEnsino.Pre,
               NivelEnsino.Tipo4,
               NivelEnsino.TurmasProfissional}
        End Get
    End Property

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) _
                    Implements IAmReportButton.NeededData
        Get
            ' A new dictionary is built on each read, with every enum value set to False, so only
            ' Turma and Turmas end up marked as needed.
            Dim temp = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each itm As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                temp(itm) = False
            Next

            temp(ReportDataNeeded.Turma) = True
            temp(ReportDataNeeded.Turmas) = True

            Return temp
        End Get
    End Property

    Private Sub Print()
        ' A class already chosen in the session (FK_Turma > 0) skips the class picker unless the
        ' button came from the general menu; in that case the dialog also offers class selection
        ' and abbreviated names.
        If SessionHelper.GetFromSession().Report.FK_Turma > 0 AndAlso
            Not _fromMenuRelatorioGeral Then
            PrePrint.Open(AddressOf Imprime,
                PrePrint.Opcao.PDF_DOC_Excel)
        Else
            PrePrint.Open(AddressOf Imprime,
                PrePrint.Opcao.PDF_DOC_Excel,
                PrePrint.Opcao.EscolheTurmas,
                PrePrint.Opcao.NomeAlunoAbreviado
            )
        End If
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        Dim session = SessionHelper.GetFromSession
        Dim temProfissional As Boolean = SubSistema.TemProfissional(False)

        ' Classes picked in the dialog take precedence over the session class, and each picked
        ' class adds its own page.
        If data.TurmasEscolhidas IsNot Nothing AndAlso data.TurmasEscolhidas.Count > 0 Then
            For Each transf In data.TurmasEscolhidas
                ' The professional layout needs both the subsystem flag and a professional class;
                ' any other combination, including a professional class when the flag is False,
                ' uses the regular layout.
                If temProfissional AndAlso transf.AppItem_ = AppItem.Profissional Then
                    ImprimeRelacaoTurmaProfissional(transf.PK_Turma, data.Formato, data.DiaCalculoIdade, data.NomeAbreviado)
                Else
                    ImprimeRelacaoTurma2Ciclo(transf.PK_Turma, data.Formato, data.DiaCalculoIdade, data.NomeAbreviado)
                End If
            Next
        ElseIf session.Report.FK_Turma > 0 Then

            If temProfissional AndAlso session.Report.AppItemTurma = AppItem.Profissional Then
                ImprimeRelacaoTurmaProfissional(session.Report.FK_Turma, data.Formato, data.DiaCalculoIdade, data.NomeAbreviado)
            Else
                ImprimeRelacaoTurma2Ciclo(session.Report.FK_Turma, data.Formato, data.DiaCalculoIdade, data.NomeAbreviado)
            End If
        Else
            ' With no picked class and no session class, nothing is published and _pdf is left
            ' unchanged.
            Return
        End If

        ' Publishing happens once, after every page for every class has been added.
        _pdf = PublishWithFileName(_send, data, NomeReduzidoRelatorio)
    End Sub

    Private Sub ImprimeRelacaoTurma2Ciclo(pkTurma As Int32, tipo As DownloadContentType, dia As Integer, nomeAbreviado As Boolean)
        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication
        Dim sessionData As SessionHelper = SessionHelper.GetFromSession

        Dim service As New InovarServices.EnsinoBasico.Impressao.EB058
        Dim ts As New TurmaServiceNovoLayout
        Dim es As New GLOBAL_.EscolaService
        Dim ps As New ProfessorService
        Dim tService = New TurmaService()

        Dim dfl As String = ""
        Dim nivelEns As String = ""
        Dim dtProfessores As List(Of DALDTOs.DTOProfessores) = ps.DaListaProfessoresTurma(pkTurma)
        dfl = ts.DaDirectorTurma(pkTurma)
        ' The director name is kept only when some professor in the class's list has exactly that
        ' Nome; otherwise the header shows a blank director.
        Dim query = From professor In dtProfessores Where professor.Nome = dfl
        If query IsNot Nothing AndAlso query.Count = 0 Then
            dfl = ""
        End If

        '####################################COLOCAR SE BERÇÁRIO, CRECHE OU PRE ######################################
        Dim dic As Dictionary(Of NivelEnsino, Boolean) = ts.VerificaAnoTurmaPelaTurma(pkTurma)

        ' The first True flag in this order wins, so a class flagged as both Tipo2 and Tipo3 gets
        ' "2º CICLO". Bercario is not checked, so such a class leaves Ciclo empty, and the indexer
        ' throws if any checked key is missing from the dictionary.
        If True = dic(NivelEnsino.Tipo1) Then
            nivelEns = "1º CICLO"
        ElseIf True = dic(NivelEnsino.Tipo2) Then
            nivelEns = "2º CICLO"
        ElseIf True = dic(NivelEnsino.Tipo3) Then
            nivelEns = "3º CICLO"
        ElseIf True = dic(NivelEnsino.TurmasCEF) Then
            nivelEns = "CEF"
        ElseIf True = dic(NivelEnsino.CEBTurmasUnecaPorCiclo) Then
            nivelEns = "UNECA"
        ElseIf True = dic(NivelEnsino.Tipo4) Then
            nivelEns = "SECUNDÁRIO"
        ElseIf True = dic(NivelEnsino.TurmasProfissional) Then
            nivelEns = "PROFISSIONAL"
        ElseIf True = dic(NivelEnsino.TurmasVocacional) Then
            nivelEns = "VOCACIONAL"
        ElseIf True = dic(NivelEnsino.Creche) Then
            nivelEns = "CRECHE"
        ElseIf True = dic(NivelEnsino.Pre) Then
            nivelEns = "PRE"
        End If
        '##############################################################################################################

        Dim rpt As New Relatorios.Alunos.EB058F(New Relatorios.Alunos.EB058F.Construtor With {
                .IDRelatorio = NomeReduzidoRelatorio,
                .Escola = es.DaNomeEscolaPelaTurma(pkTurma),
                .AnoLetivo = sessionData.AnoLectivo.Texto,
                .Ciclo = nivelEns,
                .Turma = tService.DaNomeTurmaComAno(pkTurma, True),
                .DiretorTurma = dfl,
                .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(tService.GetFKAnoDaTurma(pkTurma)),
                .CursoEcoFinanciado = New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(pkTurma)})

        ' The table is disposed when the Using block ends, so the sorting and AddSource calls must
        ' stay inside it.
        Using dt As DataTable = service.Listar(pkTurma, sessionData.AnoLectivo.Inteiro, appHelper.Config.NumPautaTurmaProcesso, dia, nomeAbreviado, False, True)
            Dim config = New InovarDal.DALENSINOBASICO.Configuracao(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)
            ' The school configuration row with Fk_Escola 1 picks the order: alphabetical first,
            ' then process number, then registration number with unnumbered rows last.
            If config.OrdenarPautasAlfabeticamente Then
                rpt.AddSource(GLOBAL_.UtilService.SortDT(Of Int32)(dt, "Nome", True))
            ElseIf config.NumeroNaPautaProcesso Then
                rpt.AddSource(GLOBAL_.UtilService.SortDT(Of Int32)(dt, "NumProcesso", True))
            Else
                rpt.AddSource(OrdenaComCumulativasNoFim(dt))
            End If

        End Using

        AddPage(rpt, tipo, False)
    End Sub

    Private Sub ImprimeRelacaoTurmaProfissional(pkTurma As Int32, tipo As DownloadContentType, dia As Integer, nomeAbreviado As Boolean)
        Dim dt As DALDTOs.DTODiretorTurmaSecretario
        Dim nome As String = ""

        dt = GLOBAL_.TurmaService.GetProfessorDTSecretarioByIdTurma(True, pkTurma)
        If dt IsNot Nothing Then

            Dim us As New GLOBAL_.UtilService
            ' A blank director name stays empty; otherwise it is shortened and capitalised before
            ' it goes into the header.
            nome = If(String.IsNullOrWhiteSpace(dt.diretorTurmaNome),
                "", us.ReduzNomeEColocaPriLetraMaiuscula(dt.diretorTurmaNome))
        End If

        Dim ts As IDadosExtraTurmaService = New DadosExtraTurmaProfissionalService()
        Dim cti = ts.Get(Of InovarDal.DataStructRegular.ConfigTurmaImpressao)(pkTurma)

        ' A blank DT setting in the class print configuration falls back to the generic director
        ' title.
        Dim tituloDT = If(String.IsNullOrWhiteSpace(cti.DT),
            "O(A) Diretor(a) de Turma", cti.DT)

        Dim cf As Boolean = False

        Dim config = New InovarProfissionalDAL.DAL.Configuracao(InovarProfissionalDAL.DAL.Configuracao.Columns.Fk_Escola, 1)

        ' The curricular-year flag stays False unless the professional configuration actually
        ' holds a value.
        If config.AnoCurricular123HasValue Then cf = config.AnoCurricular123

        Dim profTurmaService = New InovarProfissionalDAL.DAL.TurmaService
        Dim nomeTurma As String = profTurmaService.DaNomeDaTurma(pkTurma, cf)
        Dim nomeEscola As String = profTurmaService.GetEscolaDaTurma(pkTurma)
        Dim sessionData As SessionHelper = SessionHelper.GetFromSession

        Dim rpt As New Relatorios.Alunos.EB058F(New Relatorios.Alunos.EB058F.Construtor With {
                .IDRelatorio = NomeReduzidoRelatorio,
                .Escola = nomeEscola,
                .AnoLetivo = sessionData.AnoLectivoProfissional.AnoLectivoTexto,
                .Ciclo = "PROFISSIONAL",
                .Turma = nomeTurma,
                .DiretorTurma = nome,
                .TituloDocente = tituloDT,
                .CursoEcoFinanciado = False})

        Dim service As New InovarServices.EnsinoBasico.Impressao.EB058
        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication

        Using dt2 As DataTable = service.Listar(pkTurma, sessionData.AnoLectivo.Inteiro, appHelper.Config.NumPautaTurmaProcesso, dia, nomeAbreviado, True, False)
            If config.OrdemPautasAlfabetica Then
                rpt.AddSource(GLOBAL_.UtilService.SortDT(Of Int32)(dt2, "Nome", True))
            ElseIf config.NumeroNaPautaProcesso Then
                rpt.AddSource(GLOBAL_.UtilService.SortDT(Of Int32)(dt2, "NumProcesso", True))
            Else
                ' Unlike the regular layout, the default order here is a plain ascending sort by
                ' NumMatricula, with no special handling for missing values.
                rpt.AddSource(GLOBAL_.UtilService.SortDT(Of Int32)(dt2, "NumMatricula", True))
            End If
        End Using

        AddPage(rpt, tipo, False)

    End Sub

    ''' <summary>
    ''' Rows that have a NumMatricula come first, in ascending number order, and rows where it is
    ''' DBNull follow, ordered by Nome. For example, rows with numbers 3 and 1 and unnumbered rows
    ''' named "B" and "A" come out as 1, 3, A, B.
    ''' </summary>
    Private Shared Function OrdenaComCumulativasNoFim(dt As DataTable) As DataTable


        ' Clone copies only the schema, so ImportRow can copy each row into a table that has the
        ' same columns.
        Dim cumulativas = dt.Clone()
        Dim naoCumulativas = dt.Clone()
        For Each row As DataRow In dt.Rows
            If row("NumMatricula") Is DBNull.Value Then
                naoCumulativas.ImportRow(row)
            Else
                cumulativas.ImportRow(row)
            End If
        Next

        Dim tempDt = GLOBAL_.UtilService.SortDT(Of Int32)(cumulativas, "NumMatricula", True)
        ' The view sort only affects DefaultView, so ToTable is needed to get the rows in sorted
        ' order before they are appended after the numbered ones.
        naoCumulativas.DefaultView.Sort = "Nome"
        For Each row As DataRow In naoCumulativas.DefaultView.ToTable().Rows
            tempDt.ImportRow(row)
        Next
        Return tempDt
    End Function
End Class
