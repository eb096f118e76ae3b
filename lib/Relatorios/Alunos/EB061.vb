' Layout Relatorios.Alunos.EB061: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report class for the EB061 layout, with nested Construtor and Configuracao types for its
    ''' constructor.
    ''' </summary>
    Public Class EB061
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB061"
            DocumentName = "EB061"
        End Sub

        ''' <summary>
        ''' The typed Construtor and Configuracao go to Recebe under "valor1" and "valor2", in that
        ''' order.
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.EB061.Construtor, valor2 As Global.Relatorios.Alunos.EB061.Configuracao)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        ''' <summary>
        ''' The table goes to AcrescentaDados under the key "_dt", underscore included.
        ''' </summary>
        Public Sub AddSource(_dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "_dt", _dt)
        End Sub

        ''' <summary>
        ''' Takes an untyped Object and passes it to AcrescentaDados under "valor1".
        ''' </summary>
        Public Sub AddSourceToAvaliacaoGlobal(valor1 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Has four Boolean flags, each False until set.
        ''' </summary>
        Public Class Configuracao

            Public Property DisciplinaNaMesmaPagina As Boolean
            Public Property Intercalar As Boolean
            Public Property MostraAvaliacaoGlobal As Boolean
            Public Property MostraMorada As Boolean
        End Class

        ''' <summary>
        ''' Property names carry no underscore (AAssistidas, FTotal). Each of the three counts has a
        ''' matching AulasOuDias text field beside it. The Integer counts read 0 when unset, and
        ''' TituloDocente and Turma are Object.
        ''' </summary>
        Public Class Construtor

            Public Property AAssistidas As Integer
            Public Property ADadas As Integer
            Public Property Alineas As String
            Public Property Ano As String
            Public Property AnoLetivo As String
            Public Property ApreciacaoGlobal As String
            Public Property APrevistas As Integer
            Public Property AulasOuDias As String
            Public Property AulasOuDiasAssistidas As String
            Public Property AulasOuDiasDadas As String
            Public Property AulasOuDiasPrevistas As String
            Public Property CicloEnsino As String
            Public Property CodigoPostalEE As String
            Public Property EncEducacao As String
            Public Property FInjustificadas As Integer
            Public Property FJustificadas As Integer
            Public Property FTotal As Integer
            Public Property IDRelatorio As String
            Public Property LocalidadeEE As String
            Public Property MedidasApoio As String
            Public Property MoradaEE As String
            Public Property NomeAluno As String
            Public Property Periodo As String
            Public Property TituloDocente As Object
            Public Property Turma As Object
        End Class
    End Class

End Namespace
