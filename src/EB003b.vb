''' <summary>
''' Variant of EB003 with ComParametros set to False and its own button name and tooltip.
''' </summary>
Public Class EB003b
    Inherits EB003
    Public Sub New()
        MyBase.new()
        MyBase.ComParametros = False
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB003b")
        ButtonToolTip = "Síntese Descritiva (Sem parâmetros)"
    End Sub
End Class
