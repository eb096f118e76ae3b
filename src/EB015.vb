''' <summary>
''' Passes allowTurma to EB012, then sets its own button label, tooltip and landscape layout.
''' </summary>
Public Class EB015
    Inherits EB012

    Public Sub New(allowTurma As Boolean)
        MyBase.New(allowTurma)
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString(), "EB015")
        ButtonToolTip = "Registo biográfico (Básico)"
        Me.Landscape = True
    End Sub
End Class
