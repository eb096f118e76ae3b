' Layout Relatorios.Alunos.S016Ex: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class S016Ex
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "S016Ex"
            DocumentName = "S016Ex"
        End Sub

        ''' <summary>
        ''' Chains to the parameterless constructor, then passes both arguments under "valor1" and
        ''' "valor2"; they are Object, so any value is accepted.
        ''' </summary>
        Public Sub New(valor1 As Object, valor2 As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        ''' <summary>
        ''' Passes the DataTable under the key "dt"; its columns are not checked here.
        ''' </summary>
        Public Sub AddSource(dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        ''' <summary>
        ''' Uses the key "valor1", the same key the two-argument constructor passes to
        ''' Conteudo.Recebe, though this call goes through AcrescentaDados instead.
        ''' </summary>
        Public Sub AddSourceToAvaliacaoGlobal(valor1 As System.Collections.Generic.List(Of Global.Relatorios.Alunos.ParametroAvaliacao.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Four Boolean switches, each False until set.
        ''' </summary>
        Public Class Configuracao

            Public Property MostraAvaliacaoGlobal As Boolean
            Public Property MostraDominio As Boolean
            Public Property MostraNotaDominio As Boolean
            Public Property MostraTransita As Boolean
        End Class

        ''' <summary>
        ''' Ano and Turma are Object and the rest are String; none of these members is validated
        ''' here.
        ''' </summary>
        Public Class Construtor

            Public Property Alineas As String
            Public Property Ano As Object
            Public Property AnoLetivo As String
            Public Property ApreciacaoGlobal As String
            Public Property CicloEnsino As String
            Public Property IDRelatorio As String
            Public Property MedidasApoio As String
            Public Property Momento As String
            Public Property NomeAluno As String
            Public Property Periodo As String
            Public Property Transita As String
            Public Property Turma As Object
        End Class
    End Class

End Namespace
