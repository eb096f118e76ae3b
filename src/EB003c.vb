''' <summary>
''' Variant of EB003a with ComParametros off, so the dialog omits global assessments and domain
''' marks and Listar receives False.
''' </summary>
Public Class EB003c
    Inherits EB003a
    Public Sub New(ByVal intercalares As Boolean)
        MyBase.New(intercalares)
        MyBase.ComParametros = False
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB003c")
        ButtonToolTip = "Síntese Descritiva (Avaliações Intercalares, sem parâmetros)"
    End Sub
End Class
