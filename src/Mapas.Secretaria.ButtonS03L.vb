''' <summary>
''' Configures the inherited S03 report button to print with alíneas, and supplies the option list
''' that its print dialog shows.
''' </summary>
Public Class S03L : Inherits S03

  Public Sub New()

    Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S03L")
    Me.ButtonToolTip = "Pauta de Frequência com Nota e Alínea"
    Me.ComAlineas = True
  End Sub

  Protected Overrides Function GetOptions(anoLetivo As Integer) As PrePrint.Opcao()
    Dim list = {PrePrint.Opcao.Data,
                PrePrint.Opcao.PDF_DOC_Excel,
                PrePrint.Opcao.ComAverbamento,
                PrePrint.Opcao.Estatistica,
                PrePrint.Opcao.FormatoNomeAluno,
                PrePrint.Opcao.Sombreado,
                PrePrint.Opcao.Trancado,
                PrePrint.Opcao.MostraFaltas
                }
    ' Slot 0 is the only option that changes: it becomes DataPeriodo when the school uses
    ' semesters that year, and stays Data otherwise.
    list(0) = If(Vars.SingularCases.EscolaUsaSemestres(anoLetivo),
              PrePrint.Opcao.DataPeriodo,
              PrePrint.Opcao.Data)
    Return list
  End Function

End Class
