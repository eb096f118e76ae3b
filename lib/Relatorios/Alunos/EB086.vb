' Layout Relatorios.Alunos.EB086: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB086
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB086"
            DocumentName = "EB086"
        End Sub

        ''' <summary>
        ''' The single argument goes to Recebe under "valor1". AddSource below uses the same key
        ''' string but goes through AcrescentaDados instead.
        ''' </summary>
        Public Sub New(valor1 As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' The parameter is Object, so any collection or value is accepted. Its key "valor1" is the
        ''' same string the constructor uses.
        ''' </summary>
        Public Sub AddSource(valor1 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' The CabecalhoMes instance goes to Recebe under the key "pre".
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(pre As Global.Relatorios.Alunos.EB086.CabecalhoMes)
            Global.Relatorios.Conteudo.Recebe(Me, "pre", pre)
        End Sub

        ''' <summary>
        ''' Twelve String slots, declared in alphabetical order. Unset slots stay Nothing.
        ''' </summary>
        Public Class CabecalhoMes

            Public Property Abr As String
            Public Property Ago As String
            Public Property Dez As String
            Public Property Fev As String
            Public Property Jan As String
            Public Property Jul As String
            Public Property Jun As String
            Public Property Mai As String
            Public Property Mar As String
            Public Property Nov As String
            Public Property Out As String
            Public Property Setm As String
        End Class

        ''' <summary>
        ''' isCEF stays False unless set; AnoLetivo and NomeTurma stay Nothing.
        ''' </summary>
        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property isCEF As Boolean
            Public Property NomeTurma As String
        End Class
    End Class

End Namespace
