' Layout Relatorios.Alunos.EB060: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report class for the EB060 layout. Its two nested classes carry the header data and the
    ''' display options that the second constructor passes on.
    ''' </summary>
    Public Class EB060
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB060"
            DocumentName = "EB060"
        End Sub

        ''' <summary>
        ''' Both arguments are typed to this class's nested Construtor and Configuracao. They go to
        ''' Recebe under "valor1" and then "valor2".
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.EB060.Construtor, valor2 As Global.Relatorios.Alunos.EB060.Configuracao)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        ''' <summary>
        ''' The DataTable goes to AcrescentaDados under the key "dtb".
        ''' </summary>
        Public Sub AddSource(dtb As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dtb", dtb)
        End Sub

        ''' <summary>
        ''' Uses the key string "valor1", as the constructor does, but through AcrescentaDados
        ''' instead of Recebe. The argument is untyped Object, while EB060_EX takes a typed list
        ''' here.
        ''' </summary>
        Public Sub AddSourceToAvaliacaoGlobal(valor1 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Every property is Boolean except NumeroAluno. A new instance therefore has all flags
        ''' False and NumeroAluno at its enum default (0) until a caller sets them.
        ''' </summary>
        Public Class Configuracao

            Public Property AlunoDoPre As Boolean
            Public Property DisciplinaNaMesmaPagina As Boolean
            Public Property Intercalar As Boolean
            Public Property MostraAvaliacaoGlobal As Boolean
            Public Property MostraDominio As Boolean
            Public Property MostraMorada As Boolean
            Public Property MostraNotaDominio As Boolean
            Public Property MostraTransita As Boolean
            Public Property NumeroAluno As Global.Relatorios.Alunos.Enums.NumeroAluno
            Public Property PreenchePDA As Boolean
        End Class

        ''' <summary>
        ''' A_Assistidas, A_Dadas, A_Previstas, the three F_ fields and TituloDocente are Object.
        ''' They stay Nothing until assigned and accept numbers or text alike, unlike the Integer
        ''' counts in EB060_EX.
        ''' </summary>
        Public Class Construtor

            Public Property A_Assistidas As Object
            Public Property A_Dadas As Object
            Public Property A_Previstas As Object
            Public Property Alineas As String
            Public Property Ano As String
            Public Property AnoLetivo As String
            Public Property ApreciacaoGlobal As String
            Public Property AulasOuDias As String
            Public Property CicloEnsino As String
            Public Property CodigoPostalEE As String
            Public Property EncEducacao As String
            Public Property F_Injustificadas As Object
            Public Property F_Justificadas As Object
            Public Property F_Total As Object
            Public Property IDRelatorio As String
            Public Property LocalidadeEE As String
            Public Property MedidasApoio As String
            Public Property MoradaEE As String
            Public Property Nivel As String
            Public Property NomeAluno As String
            Public Property NProcesso As String
            Public Property Periodo As String
            Public Property TituloDocente As Object
            Public Property Transita As String
            Public Property Turma As String
        End Class
    End Class

End Namespace
