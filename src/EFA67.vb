''' <summary>
''' Reuses the inherited timetable report button, relabelling it and setting its teaching modality
''' to adult education and training.
''' </summary>
Public Class EFA67
    Inherits EB067
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EFA67")
        ButtonToolTip = "Horário Letivo (EFA)"
        SetActionToPrintClick(AddressOf Print)
        _modalidade = InovarServices.ModalidadeDeEnsino.EnsinoFormacaoDeAdultos
    End Sub

End Class
