' Supplies the data that Crystal Reports printing code needs, using the application and session
' helpers held by the instance. The header methods build a logo DataTable, which for CEF may first
' gain or lose the FSE logo. They pass it through AjustaLogotiposAoRelatorio, bind it to the
' subreport's first table and set NomeEscola. The footer methods set the school contact formulas.
' The pauta footers first assemble a FooterDataPautaFrequencia from the class print configuration,
' then copy its fields into a subreport with a fixed name. Nearly all methods dereference the
' helpers, so a constructor must give them values.
Imports InovarMais.Core
Imports InovarMais.Core.Web
Imports InovarServices
Imports InovarServices.GLOBAL_
Imports InovarServices.CrystalReportsExtensions
Imports CrystalDecisions.CrystalReports.Engine
Imports Relatorios.Alunos.ParametroAvaliacao
Imports InovarServices.EnsinoBasico.ParametroAvaliacao

Public Class DTOReport


#Region "Props"
    ''' <summary>
    ''' The session and application helpers are assigned only in the constructors. The read-only
    ''' MySession and MyApp properties expose them.
    ''' </summary>
    Private _MySession As SessionHelper
    Private _MyApp As ApplicationHelper
    Private _IP As String
    Private _PrePrintConfis As PrePrintDTO
#End Region

#Region "Set & Get"
    Public Property IP As String
        Get
            Return _IP
        End Get
        Set(value As String)
            _IP = value
        End Set
    End Property
    Public Property PrePrintConfis As PrePrintDTO
        Get
        Return _PrePrintConfis

        End Get
        Set(value As PrePrintDTO)
            _PrePrintConfis = value
        End Set
    End Property

    Public ReadOnly Property MySession As SessionHelper
        Get
            Return _MySession
        End Get
    End Property

    Public ReadOnly Property MyApp As ApplicationHelper
        Get
            Return _MyApp
        End Get
    End Property

    ''' <summary>
    ''' Resolves the RGPD log entity for the user of the held session, so _MySession must not be
    ''' Nothing.
    ''' </summary>
    Public Function GetEntidadeUtilizador() As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
        Return RGPD_Helper.GetEntidadeUtilizador(_MySession.User)
    End Function

#End Region

#Region "Funções Auxiliares"

    ''' <summary>
    ''' Returns six dates in fixed order from the session's active school year: start and end of
    ''' period 1, then of period 2, then of period 3. Period p starts at index 2*(p-1) and ends at
    ''' the next index. For example, period 2 uses indices 2 and 3.
    ''' </summary>
    Public Function DaListaDatasPeriodos() As List(Of Date)
        Dim list As New List(Of Date)
        Dim AnoActivo As SessionHelperAnoLectivo = _MySession.AnoLectivo
        list.Add(AnoActivo.Inicio1PGlobal)
        list.Add(AnoActivo.Fim1PGlobal)
        list.Add(AnoActivo.Inicio2PGlobal)
        list.Add(AnoActivo.Fim2PGlobal)
        list.Add(AnoActivo.Inicio3PGlobal)
        list.Add(AnoActivo.Fim3PGlobal)
        Return list
    End Function
    ''' <summary>
    ''' Has the same six-date layout as the overload above, but reads the class-specific
    ''' ConfigTurmaAvaliacao for idTurma, so a class can have dates that differ from the global
    ''' school-year ones.
    ''' </summary>
    Public Function DaListaDatasPeriodos(idTurma As Integer) As List(Of Date)
        Dim list As New List(Of Date)
        Dim dadosAnoT As IDadosExtraTurmaService = New DadosExtraTurmaService
        Dim AnoActivo As InovarDal.DataStructRegular.ConfigTurmaAvaliacao = dadosAnoT.Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(idTurma)
        list.Add(AnoActivo.Inicio1P)
        list.Add(AnoActivo.Fim1P)
        list.Add(AnoActivo.Inicio2P)
        list.Add(AnoActivo.Fim2P)
        list.Add(AnoActivo.Inicio3P)
        list.Add(AnoActivo.Fim3P)
        Return list
    End Function

    ''' <summary>
    ''' Keeps the start-of-period slots, but puts each period's intercalar date where the end date
    ''' would be. Index 1 is Intercalar1P and index 3 is Intercalar2P.
    ''' </summary>
    Public Function DaListaDatasPeriodosIntercalares(idTurma As Integer) As List(Of Date)
        Dim list As New List(Of Date)
        Dim AnoActivo As SessionHelperAnoLectivo = _MySession.AnoLectivo
        Dim dadosAnoT As IDadosExtraTurmaService = New DadosExtraTurmaService
        Dim dadosT As InovarDal.DataStructRegular.ConfigTurmaAvaliacao = dadosAnoT.Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(idTurma)

        list.Add(dadosT.Inicio1P)
        list.Add(dadosT.Intercalar1P)
        list.Add(dadosT.Inicio2P)
        list.Add(dadosT.Intercalar2P)
        list.Add(dadosT.Inicio3P)
        list.Add(dadosT.Intercalar3P)
        Return list
    End Function
#End Region

#Region "Constructores"
    ''' <summary>
    ''' Takes both helpers from the current application and session. The overload below lets a
    ''' caller supply them directly.
    ''' </summary>
    Public Sub New()
        _MyApp = ApplicationHelper.GetFromApplication
        _MySession = SessionHelper.GetFromSession
    End Sub

    Public Sub New(app As ApplicationHelper, session As SessionHelper)
        _MyApp = app
        _MySession = session
    End Sub
#End Region

#Region "FillHeader"
    ''' <summary>
    ''' Gets the logo set for the class from CheckLogotiposTurmaFinanciadaPOPH, which receives the
    ''' school logo, the class and the school id. That set is then adjusted to the subreport like
    ''' any other header.
    ''' </summary>
    Public Sub FillHeaderSecundario(ByRef subRPT As ReportDocument, idTurma As Integer)
        Dim idEscola As Integer = _MyApp.Escola.ID
        Dim ckFSE As DataTable = InovarServices.EnsinoBasico.ImagensServiceNovoLayout.CheckLogotiposTurmaFinanciadaPOPH(_MyApp.Logo, idTurma, idEscola)
        Dim dt As DataTable = InovarServices.EnsinoBasico.Impressao.Helper.AjustaLogotiposAoRelatorio(subRPT, ckFSE)

        ' Binds to Tables(0), so the subreport's first table must be the one that takes the logo
        ' row.
        subRPT.Database.Tables(0).SetDataSource(dt)

        subRPT.SetFormula("NomeEscola", _MyApp.Escola.NomeImpressao)
    End Sub

    ''' <summary>
    ''' The plain header uses the application's logo table as it is, with no FSE handling.
    ''' </summary>
    Public Sub FillHeader(ByRef subRPT As ReportDocument)
        Dim dt As DataTable = InovarServices.EnsinoBasico.Impressao.Helper.AjustaLogotiposAoRelatorio(subRPT, _MyApp.Logo)

        subRPT.Database.Tables(0).SetDataSource(dt)

        subRPT.SetFormula("NomeEscola", _MyApp.Escola.NomeImpressao)
    End Sub

    ''' <summary>
    ''' FILL HEADER PARA CASOS ESPECIFICOS
    ''' POSSIVEL ADICIONAR O LOGO DO FSE PARA SER USADO POR EXEMPLO NA PRE
    ''' </summary>
    ''' <param name="subRPT"></param>
    ''' <remarks></remarks>
    Public Sub FillHeaderCEF(ByRef subRPT As ReportDocument)
        ' Works on a copy, so writing into row 0 leaves _MyApp.Logo unchanged for other reports.
        ' Using disposes the copy at the end.
        Using logos As DataTable = _MyApp.Logo.Copy
            Dim RelatorioService As New InovarServices.EnsinoBasico.ImagensService
            Dim myDto As DALDTOs.DTOLogotiposRelatoriosByte = RelatorioService.DaLogotiposRelatoriosByte(_MyApp.Escola.ID)
            ' Runs only when the school's configuration asks for the FSE logo in print. Position
            ' "E" maps to column Esquerda, "D" to Direita, and any other value to Centro. For
            ' example, "D" puts the FSE image bytes into the Direita cell of the first row.
            If myDto.LogotipoFundoSocialEuropeuNaImpressao Then
                Dim ColumnsName As String = "Centro"
                Select Case myDto.Logotipo_FundoSocialEuropeu_Posicao
                    Case "E"
                        ColumnsName = "Esquerda"
                    Case "D"
                        ColumnsName = "Direita"
                End Select
                ' If the logo table is empty, no FSE logo is placed and the header is filled with
                ' no rows.
                If logos.Rows.Count > 0 Then
                    logos.Rows(0)(ColumnsName) = myDto.Logotipo_FundoSocialEuropeu
                End If
            End If

            Dim dt As DataTable = InovarServices.EnsinoBasico.Impressao.Helper.AjustaLogotiposAoRelatorio(subRPT, logos)

            subRPT.Database.Tables(0).SetDataSource(dt)

            subRPT.SetFormula("NomeEscola", _MyApp.Escola.NomeImpressao)
        End Using
    End Sub

    ''' <summary>
    ''' HEADERFILL PARA CASOS ESPECIFICOS
    ''' SEM POPH NO CEF
    ''' </summary>
    ''' <param name="subRPT"></param>
    Public Sub FillHeaderCEFSemPOPH(ByRef subRPT As ReportDocument)
        Using logos As DataTable = _MyApp.Logo.Copy
            Dim RelatorioService As New InovarServices.EnsinoBasico.ImagensService
            Dim myDto As DALDTOs.DTOLogotiposRelatoriosByte = RelatorioService.DaLogotiposRelatoriosByte(_MyApp.Escola.ID)
            ' Chooses the column the same way as FillHeaderCEF, but blanks it instead of filling
            ' it. Whatever logo sat in that position is therefore removed from this report.
            If myDto.LogotipoFundoSocialEuropeuNaImpressao Then
                Dim ColumnsName As String = "Centro"
                Select Case myDto.Logotipo_FundoSocialEuropeu_Posicao
                    Case "E"
                        ColumnsName = "Esquerda"
                    Case "D"
                        ColumnsName = "Direita"
                End Select
                If logos.Rows.Count > 0 Then
                    logos.Rows(0)(ColumnsName) = Nothing
                End If
            End If

            Dim dt As DataTable = InovarServices.EnsinoBasico.Impressao.Helper.AjustaLogotiposAoRelatorio(subRPT, logos)

            subRPT.Database.Tables(0).SetDataSource(dt)

            subRPT.SetFormula("NomeEscola", _MyApp.Escola.NomeImpressao)
        End Using
    End Sub

#End Region

#Region "FillFooter"

    ''' <summary>
    ''' Sets footer formulas only. The address formula joins Morada and CodigoPostal with " - ".
    ''' This sub never touches the subreport's data source.
    ''' </summary>
    Public Sub FillFooter(ByRef subRPT As ReportDocument, ByVal modname As String)
        subRPT.SetFormula("NomeMod", modname)
        subRPT.SetFormula("MoradaEscola", _MyApp.Escola.Morada & " - " & _MyApp.Escola.CodigoPostal)
        subRPT.SetFormula("TelEscola", _MyApp.Escola.Telefone)
        subRPT.SetFormula("FaxEscola", _MyApp.Escola.Fax)
        subRPT.SetFormula("EmailEscola", _MyApp.Escola.Email)
    End Sub
    ''' <summary>
    ''' Binds the application logo table itself (not a copy) to the first table, then sets the usual
    ''' footer formulas.
    ''' </summary>
    Public Sub FillFooterCEF(ByRef subRPT As ReportDocument, ByVal modname As String)
        subRPT.Database.Tables(0).SetDataSource(_MyApp.Logo)
        FillFooter(subRPT, modname)
    End Sub

    ''' <summary>
    ''' Adds a Certificacao formula after the standard footer, using the text that
    ''' BotaoImpressaoService builds from fullname.
    ''' </summary>
    Public Sub FillFooterWithCertificacao(ByRef subRPT As ReportDocument, ByVal modname As String, fullname As String)
        FillFooter(subRPT, modname)
        Dim fullnamecertfied As String = New InovarServices.EnsinoBasico.BotaoImpressaoService().Get_ButtonCertified(fullname)
        subRPT.SetFormula("Certificacao", fullnamecertfied)
    End Sub

#Region "Pautas"

    ''' <summary>
    ''' Holds the names, titles and visibility flags for the pauta footers. Each Esconde flag is
    ''' True when its element should be hidden.
    ''' </summary>
    Public Class FooterDataPautaFrequencia

        Public Property Secretario As String
        Public Property TituloSecretario As String
        Public Property TituloDocente As String
        Public Property DT As String
        Public Property OrgaoGestao As String
        Public Property NomeOrgaoGestao As String
        Public Property EscondeData As Boolean
        Public Property EscondeDiretor As Boolean
        Public Property EscondeDT As Boolean
        Public Property EscondeSecretario As Boolean
        Public Property MostraLogoFSE As Boolean

    End Class

    ''' <summary>
    ''' If pkTurma is 0, returns an object with every string Nothing and every flag False.
    ''' Otherwise, titles come from the class print configuration when it is non-blank. If not, they
    ''' default to text that starts with "O(A) ". The person names are passed through
    ''' ReduzNomeEColocaPriLetraMaiuscula.
    ''' </summary>
    Public Function GetFooterDataPautaFrequencia(pkTurma As Integer) As FooterDataPautaFrequencia
        Dim rtn As New FooterDataPautaFrequencia

        If pkTurma = 0 Then Return rtn

        Dim TurmaService As New InovarServices.EnsinoBasico.TurmaService
        Dim TurmaServiceNovo As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim UtilService As New GLOBAL_.UtilService
        Dim dTSecretarioService As IDadosExtraTurmaService = New DadosExtraTurmaService

        Dim dadosT As InovarDal.DataStructRegular.ConfigTurmaImpressao = dTSecretarioService.Get(Of InovarDal.DataStructRegular.ConfigTurmaImpressao)(pkTurma)

        '----------------------------------------
        Dim DTSecretario As DALDTOs.DTODiretorTurmaSecretario = GLOBAL_.TurmaService.GetProfessorDTSecretarioByIdTurma(False, pkTurma)
        ' When no director/secretary record exists, DT and Secretario stay Nothing. A blank name
        ' becomes "".
        If DTSecretario IsNot Nothing Then
            rtn.DT = If(Not String.IsNullOrWhiteSpace(DTSecretario.diretorTurmaNome), UtilService.ReduzNomeEColocaPriLetraMaiuscula(DTSecretario.diretorTurmaNome), "")
            rtn.Secretario = If(Not String.IsNullOrWhiteSpace(DTSecretario.secretarioNome), UtilService.ReduzNomeEColocaPriLetraMaiuscula(DTSecretario.secretarioNome), "")
        End If

        ' A configured DT title takes priority. Otherwise the designation is derived from the
        ' class's year.
        rtn.TituloDocente = If(Not String.IsNullOrWhiteSpace(dadosT.DT), dadosT.DT, InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(TurmaService.GetFKAnoDaTurma(pkTurma)))
        rtn.TituloSecretario = If(Not String.IsNullOrWhiteSpace(dadosT.Secretario), String.Concat("O(A) ", dadosT.Secretario), "O(A) Secretário(a)")
        rtn.OrgaoGestao = If(Not String.IsNullOrWhiteSpace(dadosT.Diretor), dadosT.Diretor, String.Concat("O(A) ", MyApp.Escola.TipoOrgaoGestao))
        rtn.NomeOrgaoGestao = UtilService.ReduzNomeEColocaPriLetraMaiuscula(MyApp.Escola.NomeOrgaoGestao)

        ' Each Esconde flag is the negation of the matching Ativo setting in the class print
        ' configuration.
        rtn.EscondeData = Not dadosT.DataAtiva
        rtn.EscondeDiretor = Not dadosT.DiretorAtivo
        rtn.EscondeDT = Not dadosT.DTAtivo
        rtn.EscondeSecretario = Not dadosT.SecretarioAtivo
        '----------------------------------------
        rtn.MostraLogoFSE = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(pkTurma)
        Return rtn
    End Function

    ''' <summary>
    ''' Differs from GetFooterDataPautaFrequency in several ways. Titles carry no "O(A) " prefix and
    ''' Secretario is always empty. DT comes from DaNomeDT, and NomeOrgaoGestao is not shortened.
    ''' There is no pkTurma 0 shortcut. The &lt;&gt; String.Empty tests treat Nothing as empty, so a
    ''' missing value also falls back, but a whitespace-only value is kept.
    ''' </summary>
    Public Function GetFooterDataPautaFrequenciaSemOA(pkTurma As Integer) As FooterDataPautaFrequencia
        Dim TurmaService As New InovarServices.EnsinoBasico.TurmaService
        Dim TurmaServiceNovo As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim UtilService As New GLOBAL_.UtilService
        Dim dTSecretarioService As IDadosExtraTurmaService = New DadosExtraTurmaService

        Dim dadosT As InovarDal.DataStructRegular.ConfigTurmaImpressao = dTSecretarioService.Get(Of InovarDal.DataStructRegular.ConfigTurmaImpressao)(pkTurma)

        '----------------------------------------
        Dim rtn As New FooterDataPautaFrequencia()

        rtn.Secretario = String.Empty
        rtn.TituloSecretario = If(dadosT.Secretario <> String.Empty, dadosT.Secretario, "Secretário(a)")
        rtn.TituloDocente = If(dadosT.DT <> String.Empty, dadosT.DT, InovarServices.EnsinoBasico.UtilService.GetDirectorDesignationSemOA(TurmaService.GetFKAnoDaTurma(pkTurma)))
        rtn.DT = UtilService.ReduzNomeEColocaPriLetraMaiuscula(TurmaServiceNovo.DaNomeDT(pkTurma))
        rtn.OrgaoGestao = If(dadosT.Diretor <> String.Empty, dadosT.Diretor, MyApp.Escola.TipoOrgaoGestao)
        rtn.NomeOrgaoGestao = MyApp.Escola.NomeOrgaoGestao
        rtn.EscondeData = Not dadosT.DataAtiva
        rtn.EscondeDiretor = Not dadosT.DiretorAtivo
        rtn.EscondeDT = Not dadosT.DTAtivo
        rtn.EscondeSecretario = Not dadosT.SecretarioAtivo
        '----------------------------------------
        rtn.MostraLogoFSE = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(pkTurma)
        Return rtn
    End Function

    ''' <summary>
    ''' Uses the variant without "O(A)" and writes to the subreport named Sub_Rodape_PautaAvaliacao,
    ''' which the report must contain.
    ''' </summary>
    Public Sub FillFooterPautaFrequencia(ByRef rpt As ReportDocument, legenda As String, ByVal pkTurma As Integer, ByVal modname As String)
        Dim footProp As FooterDataPautaFrequencia = GetFooterDataPautaFrequenciaSemOA(pkTurma)

        Dim subReport As ReportDocument = rpt.Subreports("Sub_Rodape_PautaAvaliacao")

        subReport.SetFormula("Legenda", legenda)
        subReport.SetFormula("Secretario", footProp.Secretario)
        subReport.SetFormula("TituloSecretario", footProp.TituloSecretario)
        subReport.SetFormula("TituloDocente", footProp.TituloDocente)
        subReport.SetFormula("DT", footProp.DT)
        subReport.SetFormula("OrgaoGestao", footProp.OrgaoGestao)
        subReport.SetFormula("NomeOrgaoGestao", footProp.NomeOrgaoGestao)
        subReport.SetFormula("NomeMod", modname)
        subReport.SetFormula("EscondeData", footProp.EscondeData)
        subReport.SetFormula("EscondeDiretor", footProp.EscondeDiretor)
        subReport.SetFormula("EscondeDT", footProp.EscondeDT)
        subReport.SetFormula("EscondeSecretario", footProp.EscondeSecretario)
    End Sub

    ''' <summary>
    ''' Uses the variant with "O(A)". TituloDocente goes into a formula named ProfessorTitular, and
    ''' no secretary formulas are set.
    ''' </summary>
    Public Sub FillFooterPautaFrequenciaSemSecretario(ByRef rpt As ReportDocument, ByVal pkTurma As Integer, ByVal modname As String)
        Dim footProp As FooterDataPautaFrequencia = GetFooterDataPautaFrequencia(pkTurma)
        Dim subReport As ReportDocument = rpt.Subreports("Sub_Rodape_PautaAvaliacao_Sem_Secretario")

        subReport.SetFormula("DT", footProp.DT)
        subReport.SetFormula("OrgaoGestao", footProp.OrgaoGestao)
        subReport.SetFormula("ProfessorTitular", footProp.TituloDocente)
        subReport.SetFormula("NomeMod", modname)
        subReport.SetFormula("EscondeData", footProp.EscondeData)
        subReport.SetFormula("EscondeDiretor", footProp.EscondeDiretor)
        subReport.SetFormula("EscondeDT", footProp.EscondeDT)
    End Sub

    ''' <summary>
    ''' The legend text goes into the Alineas formula of the technological secondary footer
    ''' subreport.
    ''' </summary>
    Public Sub FillFooterPautaFrequenciaTecnologico(ByRef rpt As ReportDocument, legenda As String, ByVal pkTurma As Integer, ByVal modname As String)
        Dim footProp As FooterDataPautaFrequencia = GetFooterDataPautaFrequencia(pkTurma)

        Dim subReport As ReportDocument = rpt.Subreports("Sub_Rodape_PautaAvaliacao_SecundarioTecnologico")
        subReport.SetFormula("Alineas", legenda)
        subReport.SetFormula("TituloDocente", footProp.TituloDocente)
        subReport.SetFormula("DT", footProp.DT)
        subReport.SetFormula("OrgaoGestao", footProp.OrgaoGestao)
        subReport.SetFormula("NomeMod", modname)
        subReport.SetFormula("EscondeData", footProp.EscondeData)
        subReport.SetFormula("EscondeDiretor", footProp.EscondeDiretor)
        subReport.SetFormula("EscondeDT", footProp.EscondeDT)
        subReport.SetFormula("EscondeSecretario", footProp.EscondeSecretario)
    End Sub

#End Region

#End Region

#Region "Avaliação Global"

    ''' <summary>
    ''' Global evaluation applies only when the active school year's Inteiro is above 2013. For
    ''' example, 2014 qualifies and 2013 does not.
    ''' </summary>
    Public Function CanFillAvaliacaoGlobal() As Boolean
        Return _MySession.AnoLectivo.Inteiro > 2013
    End Function

    ''' <summary>
    ''' Returns an empty list when the year doesn't qualify. Otherwise it maps each possible
    ''' parameter for the enrolment and period to a Formula holding its note description and
    ''' parameter. The call passes 0, 0 and TipoParametro.Nenhum.
    ''' </summary>
    Public Function GetAvaliacaoGlobal(pkMatricula As Integer, periodo As Integer, isIntercalar As Boolean) As List(Of Formula)
        Dim list As New List(Of Formula)
        If Not CanFillAvaliacaoGlobal() Then Return list

        Dim myService As New InovarServices.EnsinoBasico.ParametroAvaliacaoService

        For Each dto As DTOParametroAvaliacaoNota In myService.DaListaParametrosPossiveisMatricula(isIntercalar, pkMatricula, 0, 0, TipoParametro.Nenhum, periodo)
            Dim myItem As New Formula

            myItem.Nota = dto.NotaDescricao
            myItem.Parametro = dto.Parametro

            list.Add(myItem)
        Next

        Return list

    End Function

    ''' <summary>
    ''' Unhides the subreport (IsToSuppressMe False) and binds the parameter listing for the
    ''' enrolment and period to its first table. By default the subreport is Sub_ParametroAvaliacao.
    ''' </summary>
    Public Sub FillSubReportParametroAvaliacao(ByRef rpt As ReportDocument, pkMatricula As Integer, periodo As Integer, Optional subReportName As String = "Sub_ParametroAvaliacao")

        Dim MyService As New InovarServices.EnsinoBasico.Impressao.Sub_ParametroAvaliacao()

        Dim subreport As ReportDocument = rpt.Subreports(subReportName)
        subreport.SetFormula("IsToSuppressMe", False)
        subreport.Database.Tables(0).SetDataSource(MyService.Listar(pkMatricula, periodo))

    End Sub


#End Region

End Class
