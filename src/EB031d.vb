''' <summary>
''' Same evaluation sheet as its base, under its own code and tooltip, with ComSombreado set True
''' for every report.
''' </summary>
Public Class EB031d
    Inherits EB031c

#Region "Constructors"

    Public Sub New()
        MyBase.New()

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString, "EB031d")
        ButtonToolTip = "Pauta de avaliação (notas e alíneas), com linhas alternadamente a branco e a cinza"
        ComSombreado = True
    End Sub

#End Region

End Class
