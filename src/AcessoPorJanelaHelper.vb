' Builds, caches and queries per-profile access rules for configurable screens. Initialize
' collects default entries from the IConfigureAccess implementors in the given assemblies and runs
' migrations. Init then merges those defaults with the profile list and the persisted
' "ConfigMenuAlunos" model, writes the merged list back, and publishes a lookup keyed by
' lowercased profile name in the ASP.NET Application state. GetFromAppState reuses that cached
' instance or rebuilds it through Init, which reads the shared defaults, so Initialize is expected
' to run first. The query methods resolve the current session user's selected profile and match
' entries by parent and child description.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarServices.AcessoMenusAlunos
Imports InovarDAL
Imports System.Web
Imports Newtonsoft.Json
Imports System.Reflection
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Reporting
Imports EnsinoBasico.Vars

Public Class AcessoPorJanelaHelper
    ''' <summary>
    ''' Application-state key, so one instance is shared by every session of the web application.
    ''' </summary>
    Const APPKEY As String = "Current_Application_LandaRia_AcessoPorJanelaHelper"

    Public Property AcessoMenuVM As AcessoMenusAlunos.AcessoMenusViewModel

    ''' <summary>
    ''' Defaults from the last Initialize call, shared across instances and read by every Init.
    ''' </summary>
    Private Shared _MenusConfiguraveis As List(Of ConfiguracaoDeAcesso)

    Public Shared Function GetFromAppState() As AcessoPorJanelaHelper
        Dim appObj As AcessoPorJanelaHelper = CType(HttpContext.Current.Application(APPKEY), AcessoPorJanelaHelper)
        If appObj Is Nothing Then
            appObj = New AcessoPorJanelaHelper()
            AcessoPorJanelaHelper.Init(appObj)
        End If
        Return appObj
    End Function

    Private Shared Function CarregarAcessosConfiguraveis(assemblies As IEnumerable(Of Assembly), nifEscola as string) As List(Of ConfiguracaoDeAcesso)
        Dim Lista As List(Of ConfiguracaoDeAcesso) = New List(Of ConfiguracaoDeAcesso)
        For Each asm As Assembly In assemblies
            Lista.AddRange(CarregarAcessosConfiguraveisPorAssembly(asm, nifEscola))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Types carrying any of the three marker interfaces are removed from the base set, and only
    ''' the matching group is added back. For example, a Portugal-marked type is included only when
    ''' Licenciatura is false and the country is PT.
    ''' </summary>
    Private Shared Function CarregarAcessosConfiguraveisPorAssembly(myAssembly As Assembly, nifEscola as string) As List(Of ConfiguracaoDeAcesso)
        Dim Lista As List(Of ConfiguracaoDeAcesso) = New List(Of ConfiguracaoDeAcesso)
        Dim ListaNomes As New List(Of String)

        Dim allConfigureAccessTypes As IEnumerable(Of Type) =
            myAssembly.GetImplementors(GetType(IConfigureAccess))

        Dim ensinoSuperiorTypes As IEnumerable(Of Type) = myAssembly.GetImplementors(GetType(ImAvaliableInEnsinoSuperior))
        Dim angolaTypes As IEnumerable(Of Type) = myAssembly.GetImplementors(GetType(ImAvaliableInAngola))
        Dim portugalTypes As IEnumerable(Of Type) = myAssembly.GetImplementors(GetType(ImAvaliableInPortugal))

        Dim relevantTypes As List(Of Type) =
            allConfigureAccessTypes _
            .Except(ensinoSuperiorTypes) _
            .Except(angolaTypes) _
            .Except(portugalTypes) _
            .ToList()

        ' Licenciatura takes precedence over country, and countries other than PT and AGO receive
        ' only unmarked types.
        If SingularCases.Licenciatura() Then
            relevantTypes.AddRange(ensinoSuperiorTypes)
        Else
            Select Case Culture.GetCountry()
                Case Culture.Country.PT
                    relevantTypes.AddRange(portugalTypes)
                    Exit Select
                Case Culture.Country.AGO
                    relevantTypes.AddRange(angolaTypes)
                    Exit Select
            End Select
        End If


        For Each configureAccessType As Type In relevantTypes
            ' Each type needs a parameterless constructor; the instance is only read for its two
            ' names and then disposed.
            Dim configureAccessInstance As IConfigureAccess = DirectCast(Activator.CreateInstance(configureAccessType), IConfigureAccess)

            Dim hash As String = configureAccessInstance.NomeDescritivo & configureAccessInstance.Grupo
            ' NomeDescritivo concatenated with Grupo acts as the key, so a repeated pair keeps the
            ' first entry. New entries start with flags True, True, True, False.
            If Not ListaNomes.Contains(hash) Then
                Lista.Add(New ConfiguracaoDeAcesso(configureAccessInstance.NomeDescritivo, configureAccessInstance.Grupo, "", True, True, True, False))
                ListaNomes.Add(hash)
            End If
            configureAccessInstance.TryDispose()
        Next


        Return Lista
    End Function

    Private Shared Sub CorreMigracoesNosAcessos()
        Dim acesso As New AcessoMenusAlunos.AcessoMenus
        acesso.RunMigrations()
    End Sub

    ''' <summary>
    ''' Defaults are loaded before Init because Init reads _MenusConfiguraveis. Migrations also run
    ''' before the persisted model is read.
    ''' </summary>
    Public Shared Function Initialize(ByVal assembliesWithMenus As IEnumerable(Of Assembly), nifEscola as string) As List(Of ConfiguracaoDeAcesso)
        'Inicliza os acessos que são configuráveis
        _MenusConfiguraveis = CarregarAcessosConfiguraveis(assembliesWithMenus, nifEscola)

        CorreMigracoesNosAcessos()
        Dim obj As New AcessoPorJanelaHelper()
        Return AcessoPorJanelaHelper.Init(obj)
    End Function

    Private Shared Function Init(ByVal obj As AcessoPorJanelaHelper) As List(Of ConfiguracaoDeAcesso)
        Dim perfis As Dictionary(Of Integer, String) = obj.AcessoMenuVM.CarregaDcPerfis()
        Dim listasSerializadas As List(Of ConfiguracaoDeAcesso) = NewModelPersistence.DeSerializeModel(Of List(Of ConfiguracaoDeAcesso))("ConfigMenuAlunos")
        Dim listaCodFixed = _MenusConfiguraveis
        ' Writing the merged list back means the next Init starts from the already merged
        ' configuration.
        Dim listaFinal As List(Of ConfiguracaoDeAcesso) = obj.AcessoMenuVM.ReuneListadeAcessos(perfis, listaCodFixed, listasSerializadas)
        NewModelPersistence.SerializeModel(listaFinal, "ConfigMenuAlunos")

        obj.AcessoMenuVM.GuardaAcessosPorDefeitoNoVMParaTransporte(listaCodFixed)
        ' Keys are lowercased to match the lowercased PerfilSelecionado used by the queries. A
        ' missing key yields an empty sequence rather than an exception.
        obj.LPerfis_Acesso_ = listaFinal.ToLookup(Function(a) a.NomePerfil.ToLower)
        obj.SaveToAppState()

        Return listaFinal
    End Function

    Private Property LPerfis_Acesso_ As ILookup(Of String, ConfiguracaoDeAcesso)

    ''' <summary>
    ''' Replaces the rules on this instance and republishes it, but does not write them to the
    ''' persisted model.
    ''' </summary>
    Public Sub SaveToAppState(ByVal newRules As List(Of ConfiguracaoDeAcesso))
        LPerfis_Acesso_ = newRules.ToLookup(Function(a) a.NomePerfil.ToLower)
        HttpContext.Current.Application(APPKEY) = Me
    End Sub

    Private Sub SaveToAppState()
        HttpContext.Current.Application(APPKEY) = Me
    End Sub

    Private Sub New()
        AcessoMenuVM = New AcessoMenusAlunos.AcessoMenusViewModel()
    End Sub

    Public Function DaTabEditavel(pai As String, filho As String) As Boolean
        Dim minhaSessao As SessionHelperUser = SessionHelper.GetFromSession().User

        ' E_GALMELIO users bypass the rules entirely.
        If (minhaSessao.E_INOVAR()) Then
            ' Procedimento rápido para aceder = sempre
            Return True
        End If

        ' Any match with PEditar set grants editing. No matching entry, or an unknown profile,
        ' gives False.
        Return LPerfis_Acesso_(minhaSessao.PerfilSelecionado.ToLower) _
            .Where(Function(x) x.DescMenuPai = pai AndAlso x.DescSubMenu = filho) _
            .Any(Function(x) x.PEditar)


    End Function

    Public Function DaTabEditavel(controlo As IConfigureAccess) As Boolean
        ' Grupo is passed as the parent description and NomeDescritivo as the child.
        Return DaTabEditavel(controlo.Grupo, controlo.NomeDescritivo)
    End Function

    Public Function DaVisibilidadeTab(pai As String, filho As String) As Boolean
        Dim minhaSessao As SessionHelperUser = SessionHelper.GetFromSession().User

        ' Same bypass as in DaTabEditavel, checked before any lookup.
        If (minhaSessao.E_INOVAR()) Then
            ' Procedimento rápido para aceder = sempre
            Return True
        End If

        ' Visibility needs at least one matching entry with Visivel set; otherwise the result is
        ' False.
        Return LPerfis_Acesso_(minhaSessao.PerfilSelecionado.ToLower) _
            .Where(Function(x) x.DescMenuPai = pai AndAlso x.DescSubMenu = filho) _
            .Any(Function(x) x.Visivel)
    End Function

    Public Function DaVisibilidadeTab(controlo As IConfigureAccess) As Boolean
        Return DaVisibilidadeTab(controlo.Grupo, controlo.NomeDescritivo)
    End Function

    Public Function DaConfiguracao(pai As String, filho As String) As ConfiguracaoDeAcesso
        Dim minhaSessao As SessionHelperUser = SessionHelper.GetFromSession().User
        ' Only the first matching entry is used, unlike the Any checks above, so duplicates after
        ' it are ignored.
        Dim configuracao As ConfiguracaoDeAcesso = LPerfis_Acesso_(minhaSessao.PerfilSelecionado.ToLower).FirstOrDefault(Function(x) x.DescMenuPai = pai AndAlso x.DescSubMenu = filho)
        If configuracao Is Nothing Then
            Dim eGalmelio As Boolean = minhaSessao.E_INOVAR()
            ' With no matching rule, the fallback's first three flags equal E_GALMELIO() and the
            ' last is False.
            configuracao = New ConfiguracaoDeAcesso("", "", "", eGalmelio, eGalmelio, eGalmelio, False)
        End If
        Return configuracao
    End Function

    ''' <summary>
    ''' The profile name is lowercased to fit the lookup key, and an unknown profile returns an
    ''' empty list.
    ''' </summary>
    Public Function DaConfiguracaoPerfil(perfil As String) As List(Of ConfiguracaoDeAcesso)
        Return LPerfis_Acesso_(perfil.ToLower).ToList()
    End Function
End Class
