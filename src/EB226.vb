''' <summary>
''' Reuses the inherited EB224 behaviour as the EB226 variant, setting its button text and isEB226
''' flag.
''' </summary>
Public Class EB226
    Inherits EB224

    Public Sub New()
        MyBase.New(False)
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB226")
        Me.isEB226 = True
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino()
        Get
            ' Each read returns a new, empty array.
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

End Class
