''' <summary>
''' Interim variant of EB173: the base constructor registers the click action, then this one renames
''' the button and sets IsAvaliacaoFinal False for interim dates and generation.
''' </summary>
Public Class EB173a
    Inherits EB173

#Region "Variaveis de configuração"
    Private _send As Boolean = True
#End Region

#Region "Variaveis de resultado"
    Private _pdf As Byte()
#End Region
#Region "Imprimir/Constructors"
    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB173a")
        ButtonToolTip = "Apreciação do trabalho desenvolvido pelo aluno (Intercalar)"
        IsAvaliacaoFinal = False
    End Sub
#End Region

End Class
