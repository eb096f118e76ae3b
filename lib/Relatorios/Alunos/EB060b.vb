' Layout Relatorios.Alunos.EB060b: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report class for the EB060b layout, with its own nested Construtor and Configuracao.
    ''' </summary>
    Public Class EB060b
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB060b"
            DocumentName = "EB060b"
        End Sub

        ''' <summary>
        ''' Both arguments are typed to EB060b's nested classes, not EB060's. They go to Recebe
        ''' under "valor1" and then "valor2".
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.EB060b.Construtor, valor2 As Global.Relatorios.Alunos.EB060b.Configuracao)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        ''' <summary>
        ''' The DataTable goes to AcrescentaDados under the key "dt".
        ''' </summary>
        Public Sub AddSource(dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        ''' <summary>
        ''' Takes an untyped Object and passes it to AcrescentaDados under "valor1".
        ''' </summary>
        Public Sub AddSourceToAvaliacaoGlobal(valor1 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Holds EB060's flags without AlunoDoPre, MostraDominio and MostraNotaDominio. Every
        ''' Boolean starts False.
        ''' </summary>
        Public Class Configuracao

            Public Property DisciplinaNaMesmaPagina As Boolean
            Public Property Intercalar As Boolean
            Public Property MostraAvaliacaoGlobal As Boolean
            Public Property MostraMorada As Boolean
            Public Property MostraTransita As Boolean
            Public Property NumeroAluno As Global.Relatorios.Alunos.Enums.NumeroAluno
            Public Property PreenchePDA As Boolean
        End Class

        ''' <summary>
        ''' A_Assistidas, A_Dadas and A_Previstas are String here and stay Nothing until set. There
        ''' are no F_ fields or Nivel, NomeAluno is Object, and ProfessorTitular is a field EB060
        ''' does not have.
        ''' </summary>
        Public Class Construtor

            Public Property A_Assistidas As String
            Public Property A_Dadas As String
            Public Property A_Previstas As String
            Public Property Alineas As String
            Public Property Ano As String
            Public Property AnoLetivo As String
            Public Property ApreciacaoGlobal As String
            Public Property AulasOuDias As String
            Public Property CicloEnsino As String
            Public Property CodigoPostalEE As String
            Public Property EncEducacao As String
            Public Property IDRelatorio As String
            Public Property LocalidadeEE As String
            Public Property MedidasApoio As String
            Public Property MoradaEE As String
            Public Property NomeAluno As Object
            Public Property NProcesso As String
            Public Property Periodo As String
            Public Property ProfessorTitular As String
            Public Property TituloDocente As Object
            Public Property Transita As String
            Public Property Turma As String
        End Class
    End Class

End Namespace
