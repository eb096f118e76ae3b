' Layout Relatorios.Profissional.P51: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Report with one header and three separate data methods. Each method hands its value to
    ''' Conteudo.AcrescentaDados under its own key: "dtSinteses", "dtParams" or "valor1".
    ''' </summary>
    Public Class P51
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P51"
            DocumentName = "P51"
        End Sub

        ''' <summary>
        ''' config is typed Object, so the compiler accepts any value here, whether it is a
        ''' Configuracao or not.
        ''' </summary>
        Public Sub New(constr As Global.Relatorios.Profissional.P51.Construtor, config As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "constr", constr)
            Global.Relatorios.Conteudo.Recebe(Me, "config", config)
        End Sub

        Public Sub AddSource(dtSinteses As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dtSinteses", dtSinteses)
        End Sub

        Public Sub AddSourceAvaliacaoQualitativaGlobal(dtParams As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dtParams", dtParams)
        End Sub

        ''' <summary>
        ''' valor1 is typed Object, so this method takes any value, unlike the two DataTable methods
        ''' above it.
        ''' </summary>
        Public Sub AddSourceToAvaliacaoGlobal(valor1 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Fifteen Boolean switches. All start False, so a new Configuracao that the caller does
        ''' not touch has every switch False.
        ''' </summary>
        Public Class Configuracao

            Public Property MostraAssinaturaEE As Boolean
            Public Property MostraAvaliacaoGlobal As Boolean
            Public Property MostraAvalQualitativa As Boolean
            Public Property MostraAverbamento As Boolean
            Public Property MostraDificuldades As Boolean
            Public Property MostraDominio As Boolean
            Public Property MostraEstrategias As Boolean
            Public Property MostraFCTPAP As Boolean
            Public Property MostraNotaDominio As Boolean
            Public Property MostraObservacoes As Boolean
            Public Property MostraObservacoesDisciplina As Boolean
            Public Property P51_ComCondicaoDestinatario As Boolean
            Public Property P51a As Boolean
            Public Property P51b As Boolean
            Public Property P51d As Boolean
        End Class

        ''' <summary>
        ''' Averbamento and AnoInicioFim are typed Object; the other fields are String.
        ''' </summary>
        Public Class Construtor

            Public Property AnoInicioFim As Object
            Public Property AnoLetivoCorrente As String
            Public Property Averbamento As Object
            Public Property CodigoPostal As String
            Public Property DiretorTurma As String
            Public Property EncEducacao As String
            Public Property Morada As String
            Public Property NomeCurso As String
            Public Property NomeMod As String
            Public Property NotaPAP As String
            Public Property Observacoes As String
            Public Property Periodo As String
            Public Property TituloDT As String
            Public Property Turma As String
        End Class

        ''' <summary>
        ''' Formula declares no members.
        ''' </summary>
        Public Class Formula
        End Class
    End Class

End Namespace
