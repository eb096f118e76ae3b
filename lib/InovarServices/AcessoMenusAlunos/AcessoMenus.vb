Imports System.ComponentModel

Namespace InovarServices.AcessoMenusAlunos

    ''' <summary>The user profiles; the description is the role name given to the user.</summary>
    Public Enum Perfis
        <Description("ADMINISTRADOR")> Administrador
        <Description("ALUNO")> Aluno
        <Description("AUXILIAR PORTARIA")> AuxiliarPortaria
        <Description("CONSULTA")> Consulta
        <Description("CONSULTA TURMAS")> ConsultaTurmas
        <Description("CONTABILIDADE")> Contabilidade
        <Description("COORDENADOR DT")> CoordenadorDT
        <Description("COORDENADOR EFA")> CoordenadorEFA
        <Description("COORDENADOR ESCOLA")> CoordenadorEscola
        <Description("COORDENADOR PROFISSIONAL")> CoordenadorProfissional
        <Description("DIRECAO")> Direcao
        <Description("DIRECAO")> Direccao
        <Description("DIRECTOR")> Director
        <Description("DOCENTE EDUCACAO ESPECIAL")> DocenteEducacaoEspecial
        <Description("EXECUTIVO")> Executivo
        <Description("GALMELIO")> GALMELIO
        <Description("GESTOR DO SISTEMA")> GestorDoSistema
        <Description("MARCACAO FALTAS")> MarcacaoFaltas
        <Description("MARCACAO FALTAS SALA AULA")> MarcacaoFaltasSalaAula
        <Description("MARCACAO FALTAS SALA AULA ENTRE DATAS")> MarcacaoFaltasSalaAulaEntreDatas
        <Description("MATRICULA")> Matricula
        <Description("MUNICIPIO")> Municipio
        <Description("OTL")> OTL
        <Description("PROFESSOR")> Professor
        <Description("SECRETARIA")> Secretaria
        <Description("SERVICOS")> Servicos
        <Description("TESOUREIRO")> Tesoureiro
    End Enum

    ''' <summary>A screen whose access can be set per profile.</summary>
    Public Interface IConfigureAccess
        ReadOnly Property NomeDescritivo As String
        ReadOnly Property Grupo As String
    End Interface

    ''' <summary>Marks a configurable screen that exists only for schools in Portugal.</summary>
    Public Interface ImAvaliableInPortugal
    End Interface

    ''' <summary>Marks a configurable screen that exists only for schools in Angola.</summary>
    Public Interface ImAvaliableInAngola
    End Interface

    ''' <summary>Marks a configurable screen that exists only in higher education.</summary>
    Public Interface ImAvaliableInEnsinoSuperior
    End Interface

    ''' <summary>What one profile may do on one screen (DescSubMenu) of a menu (DescMenuPai).</summary>
    <Serializable>
    Partial Public Class ConfiguracaoDeAcesso
        Public Property DescSubMenu As String
        Public Property DescMenuPai As String
        Public Property NomePerfil As String
        Public Property Visivel As Boolean
        Public Property PEditar As Boolean
        Public Property PInserir As Boolean
        Public Property PApagar As Boolean

        Public Sub New()
        End Sub

        Public Sub New(descSubMenu As String, descMenuPai As String, nomePerfil As String, visivel As Boolean, pEditar As Boolean, pInserir As Boolean, pApagar As Boolean)
            Me.DescSubMenu = descSubMenu
            Me.DescMenuPai = descMenuPai
            Me.NomePerfil = nomePerfil
            Me.Visivel = visivel
            Me.PEditar = pEditar
            Me.PInserir = pInserir
            Me.PApagar = pApagar
        End Sub

        Public Function Copia(perfil As String) As ConfiguracaoDeAcesso
            Return New ConfiguracaoDeAcesso(DescSubMenu, DescMenuPai, perfil, Visivel, PEditar, PInserir, PApagar)
        End Function
    End Class

    ''' <summary>Builds the access rules of every profile from the screens and the saved choices.</summary>
    Partial Public Class AcessoMenusViewModel

        Public Property AcessosPorDefeito As New List(Of ConfiguracaoDeAcesso)

        ''' <summary>The profiles of the application, by key.</summary>
        Public Function CarregaDcPerfis() As Dictionary(Of Integer, String)
            Dim dc As New Dictionary(Of Integer, String)
            For Each r As DataRow In Db.Q("SELECT pk_perfildaaplicacao, nome FROM perfildaaplicacao ORDER BY nome").Rows
                dc(Db.I(r, "pk_perfildaaplicacao")) = Db.Str(r, "nome")
            Next
            Return dc
        End Function

        ''' <summary>
        ''' One rule per profile and screen: the saved rule when there is one, otherwise the
        ''' screen's default given to the profile.
        ''' </summary>
        Public Function ReuneListadeAcessos(perfis As Dictionary(Of Integer, String), acessosFixos As List(Of ConfiguracaoDeAcesso), guardados As List(Of ConfiguracaoDeAcesso)) As List(Of ConfiguracaoDeAcesso)
            Dim result As New List(Of ConfiguracaoDeAcesso)
            Dim gravados = If(guardados, New List(Of ConfiguracaoDeAcesso)).ToLookup(Function(a) (If(a.NomePerfil, "").ToLower() & "|" & a.DescMenuPai & "|" & a.DescSubMenu))
            For Each perfil In perfis.Values
                For Each fixo In If(acessosFixos, New List(Of ConfiguracaoDeAcesso))
                    Dim gravado = gravados(perfil.ToLower() & "|" & fixo.DescMenuPai & "|" & fixo.DescSubMenu).FirstOrDefault()
                    result.Add(If(gravado IsNot Nothing, gravado.Copia(perfil), fixo.Copia(perfil)))
                Next
            Next
            Return result
        End Function

        Public Sub GuardaAcessosPorDefeitoNoVMParaTransporte(acessos As List(Of ConfiguracaoDeAcesso))
            AcessosPorDefeito = If(acessos, New List(Of ConfiguracaoDeAcesso)).ToList()
        End Sub

    End Class

    ''' <summary>Keeps the saved access rules in step when screens are renamed or moved.</summary>
    Partial Public Class AcessoMenus

        Public Const ChaveModelo As String = "ConfigMenuAlunos"

        ''' <summary>
        ''' Applies the pending renames of table acessomenusmigracao (old menu and screen to new
        ''' ones) to the saved rules, and marks each one done.
        ''' </summary>
        Public Sub RunMigrations()
            Dim migracoes = Db.Q("SELECT pk_migracao, menuantigo, submenuantigo, menunovo, submenunovo FROM acessomenusmigracao WHERE NOT aplicada ORDER BY pk_migracao")
            If migracoes.Rows.Count = 0 Then Return
            Dim regras = NewModelPersistence.DeSerializeModel(Of List(Of ConfiguracaoDeAcesso))(ChaveModelo)
            If regras Is Nothing Then regras = New List(Of ConfiguracaoDeAcesso)
            For Each m As DataRow In migracoes.Rows
                For Each r In regras.Where(Function(x) x.DescMenuPai = Db.Str(m, "menuantigo") AndAlso x.DescSubMenu = Db.Str(m, "submenuantigo"))
                    r.DescMenuPai = Db.Str(m, "menunovo")
                    r.DescSubMenu = Db.Str(m, "submenunovo")
                Next
                Db.X("UPDATE acessomenusmigracao SET aplicada = TRUE WHERE pk_migracao = @p", "p", Db.I(m, "pk_migracao"))
            Next
            NewModelPersistence.SerializeModel(regras, ChaveModelo)
        End Sub

    End Class

End Namespace
