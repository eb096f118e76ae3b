''' <summary>
''' Reuses the EB031 button with its own name and tooltip, and with ComSombreado set to True.
''' </summary>
Public Class EB031b
    Inherits EB031

    Public Sub New()
        MyBase.New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB031b")
        ButtonToolTip = "Pauta de avaliação, com linhas alternadamente a branco e a cinza"
        ComSombreado = True
    End Sub

End Class
