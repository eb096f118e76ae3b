' Layout family Relatorios.Alunos.AN22: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.AN22

    ''' <summary>
    ''' Record with the AN22 report's data, passed over by the Relatorio constructor. Almost every
    ''' member is String; DataNascimento is Date, NumProcesso is Integer, and Escola and
    ''' ValidadeVacina are Object.
    ''' </summary>
    Public Class Construtor

        Public Property AnoLetivo As String
        ''' <summary>
        ''' The three AnoTurmaNumOrdam values are separate properties suffixed _1 to _3, so a fourth
        ''' would need a new property here.
        ''' </summary>
        Public Property AnoTurmaNumOrdam_1 As String
        Public Property AnoTurmaNumOrdam_2 As String
        Public Property AnoTurmaNumOrdam_3 As String
        Public Property ArquivoBI As String
        Public Property Cedula As String
        Public Property ContatoEE As String
        Public Property ContatoMae As String
        Public Property ContatoPai As String
        ''' <summary>
        ''' As a Date, an unset value reads as 1/1/0001 rather than Nothing.
        ''' </summary>
        Public Property DataNascimento As Date
        Public Property EmailAluno As String
        Public Property EmailEE As String
        Public Property EmissaoBI As String
        Public Property EntidadeEmpregadoraMae As String
        Public Property EntidadeEmpregadoraPai As String
        Public Property EscalaeSubsidio As String
        Public Property Escola As Object
        Public Property FormacaoAcademicaEE As String
        Public Property FormacaoAcademicaMae As String
        Public Property FormacaoAcademicaPai As String
        Public Property IDRelatorio As String
        Public Property LEI As String
        Public Property LEII As String
        Public Property MoradaAluno As String
        Public Property MoradaEE As String
        Public Property Nacionalidade As String
        Public Property NacionalidadeEE As String
        Public Property NacionalidadeMae As String
        Public Property NacionalidadePai As String
        Public Property Naturalidade As String
        Public Property NaturalidadeEE As String
        Public Property NaturalidadeMae As String
        Public Property NaturalidadePai As String
        Public Property NBeneficiario As String
        Public Property NecessidadesEducEspeciais As String
        Public Property NFiscal As String
        Public Property NISS As String
        Public Property NomeAluno As String
        Public Property NomeEE As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NumBI As String
        Public Property NumElemAgregadoFamiliar As String
        ''' <summary>
        ''' Integer, so an unset NumProcesso reads as 0 while the String members around it read as
        ''' Nothing.
        ''' </summary>
        Public Property NumProcesso As Integer
        Public Property ParentescoEE As String
        Public Property Passaporte As String
        Public Property ProfissaoEE As String
        Public Property ProfissaoMae As String
        Public Property ProfissaoPai As String
        Public Property ProvinciaMoradaAluno As String
        Public Property ProvinciaMoradaEE As String
        Public Property Sexo As String
        Public Property SituacaoEmpregoEE As String
        Public Property SituacaoEmpregoMae As String
        Public Property SituacaoEmpregoPai As String
        Public Property SSaude As String
        Public Property TelfAluno As String
        Public Property TelmAluno As String
        ''' <summary>
        ''' TemComputadorCasa and TemInternetCasa are String, not Boolean, so they carry whatever
        ''' text the caller supplies and are Nothing when unset.
        ''' </summary>
        Public Property TemComputadorCasa As String
        Public Property TemInternetCasa As String
        Public Property TipoDocIdent As String
        Public Property ValidadeBI As String
        Public Property ValidadeVacina As Object
    End Class

    ''' <summary>
    ''' Kept apart from Construtor and sent through SetToReport, so the photo travels separately
    ''' from the record.
    ''' </summary>
    Public Class Formula

        ''' <summary>
        ''' Typed System.Drawing.Image, so the caller supplies an image object, not a file path or a
        ''' byte array.
        ''' </summary>
        Public Property FotoAluno As System.Drawing.Image
    End Class

    ''' <summary>
    ''' Data arrives in two steps: the record through the constructor under the key "record", then
    ''' the photo through SetToReport under "formulafoto".
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN22"
            DocumentName = "AN22"
        End Sub

        ''' <summary>
        ''' Runs Me.New() first so the report names are set before the record goes to
        ''' Conteudo.Recebe.
        ''' </summary>
        Public Sub New(record As Global.Relatorios.Alunos.AN22.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "record", record)
        End Sub

        ''' <summary>
        ''' Passes a Formula whose only member is the photo; SetToReport is the only member that
        ''' sends "formulafoto", so without this call no photo is sent.
        ''' </summary>
        Public Sub SetToReport(formulafoto As Global.Relatorios.Alunos.AN22.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formulafoto", formulafoto)
        End Sub
    End Class

End Namespace
