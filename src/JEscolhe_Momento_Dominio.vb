' Shows a class's interim assessment periods as checkable grid rows and, on save, hands the
' checked periods plus two option flags to the SelecionouOpcoes callback.
Imports InovarDal.IdentOrmModel

Public Class JEscolhe_Momento_Dominio
    Inherits InovarMais.Core.Web.FormBase

    Sub New(ByVal IdTurma As Integer)
        InitializeComponent()

        If Not IsInDesignMode Then
            Dim momentosHelper As New MomentosDeAvaliacaoHelper(IdTurma)

            Dim ListaFinal = momentosHelper.GetAllMomentosIntercalarParaMenu.momentos

            For Each pt As OrganizacaoPeriodo In ListaFinal
                DG.Rows.Add(False, pt.DesignacaoExtensaIntercalarCurta)
                ' Tag keeps the period object so that save can return it rather than the display
                ' text.
                DG.LastRow.Tag = pt
            Next

            GroupBox1.SetFormatText(Resources.Lang.Periodo)

        End If
    End Sub


    Public SelecionouOpcoes As Action(Of List(Of OrganizacaoPeriodo), Boolean, Boolean)

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim momentos As New List(Of OrganizacaoPeriodo)
        For Each DRA As Gizmox.WebGUI.Forms.DataGridViewRow In DG.Rows
            If CBool(DRA.Cells(ckb.Index).Value) Then
                momentos.Add(DRA.Tag)
            End If
        Next
        ' The form is closed and disposed before the callback runs, so the callback gets only the
        ' collected list and flag values.
        Me.Close()
        Me.Dispose()
        If SelecionouOpcoes IsNot Nothing Then
            SelecionouOpcoes(momentos, rbtnSim.Checked, ckbSoMatriculados.Checked)
        End If


    End Sub
End Class
