' Two report buttons reuse EB209f's printing and only reconfigure it. Each constructor runs the
' base constructor, then sets its own IDRelatorio, button text and tooltip, and the TipoReport
' variant to produce. It then binds the print click to Print again.
Imports Relatorios.Alunos
Imports Relatorios.Alunos.EB209_RTP_PEI_PIT

Public Class EB209h
	Inherits EB209f

	Sub New()
		' The parameterless constructor passes process ID 0 and no shouldPrint function.
		Me.New(0, Nothing)
	End Sub

	Sub New(idProcesso As Integer, shouldPrint As Func(Of Relatorios.Alunos.EB209_RTP_PEI_PIT.Relatorio, Boolean))
		MyBase.New(idProcesso, shouldPrint)

		IDRelatorio = "EB209h"
		ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), IDRelatorio)
		ButtonToolTip = "Plano individual de transição"

		TipoReport = Relatorios.Alunos.EB209_RTP_PEI_PIT.Relatorio.ProjetoIndividualTRansicaoEB23

		SetActionToPrintClick(AddressOf Print)
	End Sub

End Class

Public Class EB209g
	Inherits EB209f

	Sub New()
		Me.New(0, Nothing)
	End Sub

	Sub New(idProcesso As Integer, shouldPrint As Func(Of Relatorios.Alunos.EB209_RTP_PEI_PIT.Relatorio, Boolean))
		MyBase.New(idProcesso, shouldPrint)

		IDRelatorio = "EB209g"
		ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), IDRelatorio)
		ButtonToolTip = "Programa educativo individual"

		TipoReport = Relatorios.Alunos.EB209_RTP_PEI_PIT.Relatorio.PEI

		SetActionToPrintClick(AddressOf Print)
	End Sub

End Class
