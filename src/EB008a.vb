Imports InovarAlunos.Relatorios.Crystal
Imports InovarServices
Imports MembershipRolesProfiles.RGPD
Imports InovarServices.RGPD_Helper

Public Class EB008a
    Inherits EB008

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB008a")
        ButtonToolTip = "Pedido de atualização de dados mais detalhado"
        HasObservacoes = True
    End Sub

    ''' <summary>
    ''' Overrides the inherited click so the pre-print dialog offers all students, the
    ''' guardian's signature and observations, then calls the inherited Print.
    ''' </summary>
    Public Overrides Sub btPrint_Click()
        PrePrint.Open(
            AddressOf Print,
            PrePrint.Opcao.TodosAlunos,
            PrePrint.Opcao.AssinaturaEncEdc,
            PrePrint.Opcao.Observacoes)
    End Sub

End Class
