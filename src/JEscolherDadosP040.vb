''' <summary>
''' Dialog that gathers print options: all disciplines or only the selected one, and whether to
''' order by class number. The two discipline checkboxes exclude each other, and printing needs one
''' of them checked before the form closes and hands both choices to the PodeImprimir callback.
''' </summary>
Public Class JEscolherDadosP040
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' The class-number order box is preset from configuration only for the one singular-case
    ''' school.
    ''' </summary>
    Public Sub PopulateForm()
        If (EnsinoBasico.Vars.SingularCases.EscolaProfissionalIxtalor()) Then
            Me.chkOrdemNumeroTurma.Checked = ApplicationHelper.GetFromApplication().Config_profissional.NumPautaTurmaProcesso
        End If
    End Sub

    Private Sub CkDisciplinaSeleccionada_CheckedChanged(sender As Object, e As EventArgs) Handles CkDisciplinaSeleccionada.CheckedChanged
        ' Unchecking a box leaves the other unchanged, so both can end up unchecked, which the
        ' print button rejects.
        If CkDisciplinaSeleccionada.Checked = True Then
            CkTodasAsDisciplinas.Checked = False
        End If
    End Sub

    Private Sub CkTodasAsDisciplinas_CheckedChanged(sender As Object, e As EventArgs) Handles CkTodasAsDisciplinas.CheckedChanged
        If CkTodasAsDisciplinas.Checked = True Then
            CkDisciplinaSeleccionada.Checked = False
        End If
    End Sub

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        If CkDisciplinaSeleccionada.Checked = False AndAlso CkTodasAsDisciplinas.Checked = False Then
            MyMsg.W("Não indicou a opção das disciplinas")
            Return
        Else
            Me.Close()
            Me.Dispose()
            If (PodeImprimir IsNot Nothing) Then PodeImprimir(CkTodasAsDisciplinas.Checked, chkOrdemNumeroTurma.Checked)
        End If
    End Sub

    ''' <summary>
    ''' The first Boolean is "all disciplines" and the second is the class-number ordering; nothing
    ''' is called if it is unset.
    ''' </summary>
    Public PodeImprimir As Action(Of Boolean, Boolean)

End Class
