' Layout Relatorios.Alunos.EB060_EX: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report class for the EB060_EX layout. It keeps its own Construtor and Configuracao shapes,
    ''' although its constructor does not require them.
    ''' </summary>
    Public Class EB060_EX
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB060_EX"
            DocumentName = "EB060_EX"
        End Sub

        ''' <summary>
        ''' Both arguments are Object, not the nested types that EB060 requires. The compiler
        ''' therefore does not check what a caller passes under "valor1" and "valor2".
        ''' </summary>
        Public Sub New(valor1 As Object, valor2 As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        ''' <summary>
        ''' The DataTable goes to AcrescentaDados under the key "dtMapa".
        ''' </summary>
        Public Sub AddSource(dtMapa As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dtMapa", dtMapa)
        End Sub

        ''' <summary>
        ''' The list is typed, unlike EB060's Object parameter. It reaches AcrescentaDados under
        ''' "valor1", the same key string the constructor gives to Recebe.
        ''' </summary>
        Public Sub AddSourceToAvaliacaoGlobal(valor1 As System.Collections.Generic.List(Of Global.Relatorios.Alunos.ParametroAvaliacao.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Holds the same flags as EB060.Configuracao except AlunoDoPre. Every Boolean starts
        ''' False.
        ''' </summary>
        Public Class Configuracao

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
        ''' The counts here are Integer. On a new instance, A_Assistidas, A_Dadas, A_Previstas, the
        ''' F_ fields and NProcesso all read 0, so an unset count looks the same as a real zero.
        ''' TituloDocente is String rather than Object.
        ''' </summary>
        Public Class Construtor

            Public Property A_Assistidas As Integer
            Public Property A_Dadas As Integer
            Public Property A_Previstas As Integer
            Public Property Alineas As String
            Public Property Ano As String
            Public Property AnoLetivo As String
            Public Property ApreciacaoGlobal As String
            Public Property AulasOuDias As String
            Public Property CicloEnsino As String
            Public Property CodigoPostalEE As String
            Public Property EncEducacao As String
            Public Property F_Injustificadas As Integer
            Public Property F_Justificadas As Integer
            Public Property F_Total As Integer
            Public Property IDRelatorio As String
            Public Property LocalidadeEE As String
            Public Property MedidasApoio As String
            Public Property MoradaEE As String
            Public Property Nivel As String
            Public Property NomeAluno As String
            Public Property NProcesso As Integer
            Public Property Periodo As String
            Public Property TituloDocente As String
            Public Property Transita As String
            Public Property Turma As String
        End Class
    End Class

End Namespace
