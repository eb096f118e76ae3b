''' <summary>
''' Collects report print options from check boxes, validates them and passes them to a callback set
''' by the caller. The caller sets PodeImprimir and calls PopulateForm before showing the form. The
''' change handlers keep three groups mutually exclusive: absence type, year scope, and Word versus
''' Excel. BtImprimir_Click rejects a missing absence type or year scope, turns the absence choice
''' into integer codes, closes the form and then invokes the callback.
''' </summary>
Public Class JEscolherDadosP014b

    ''' <summary>
    ''' Twelve arguments in this order: all years, absence codes, current year, equivalence grades,
    ''' Word, Excel, averbamento, year totals, unassessed final modules, no absences, FCT, hide
    ''' name. If it is unset, printing just closes the form.
    ''' </summary>
    Public PodeImprimir As Action(Of Boolean, List(Of Integer), Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)

    Dim _AnoLetivoInteiro As Integer = 0
    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub
    ''' <summary>
    ''' This handler and the next two, plus chkSemFaltas_CheckedChanged, form one exclusive group.
    ''' Only ticking a box clears the others, so unticking can leave the group empty, which printing
    ''' rejects.
    ''' </summary>
    Private Sub CkbTodas_CheckedChanged(sender As Object, e As EventArgs) Handles CkbTodas.CheckedChanged
        If CkbTodas.Checked = True Then
            CkbInjustificadas.Checked = False
            chkFaltasInjDisc.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub
    Private Sub CkbInjustificadas_CheckedChanged(sender As Object, e As EventArgs) Handles CkbInjustificadas.CheckedChanged
        If CkbInjustificadas.Checked = True Then
            CkbTodas.Checked = False
            chkFaltasInjDisc.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub
    Private Sub chkFaltasInjDisc_CheckedChanged(sender As Object, e As EventArgs) Handles chkFaltasInjDisc.CheckedChanged
        If chkFaltasInjDisc.Checked = True Then
            CkbTodas.Checked = False
            CkbInjustificadas.Checked = False
            chkSemFaltas.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Shows or hides the averbamento option and presets year totals from the professional
    ''' configuration.
    ''' </summary>
    Sub PopulateForm(MostraAverbamento As Boolean)

        chkAverbamento.Visible = MostraAverbamento
        chkFaltasAnoLetivo.Checked = ApplicationHelper.GetFromApplication.Config_profissional.ConfigTotalFaltasPorAnoLectivo

    End Sub
    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        Dim TodosanosLetivos As Boolean = False
        Dim FaltasSeleccionadas As New List(Of Integer)

        If CkbTodas.Checked = False And CkbInjustificadas.Checked = False And chkFaltasInjDisc.Checked = False And chkSemFaltas.Checked = False Then
            MyMsg.W("Não indicou o tipo de faltas", "Impressões")
            Exit Sub
        Else
            ' Select Case True takes the first ticked box, and exclusivity means at most one is
            ' ticked. For example, chkFaltasInjDisc gives {1,3} and CkbTodas gives {1,3,4}.
            ' chkSemFaltas matches no case, so the list stays empty.
            Select Case True
                Case CkbInjustificadas.Checked
                    FaltasSeleccionadas.Add(1)
                Case chkFaltasInjDisc.Checked
                    FaltasSeleccionadas.Add(1)
                    FaltasSeleccionadas.Add(3)
                Case CkbTodas.Checked
                    FaltasSeleccionadas.Add(1)
                    FaltasSeleccionadas.Add(3)
                    FaltasSeleccionadas.Add(4)
            End Select
        End If

        If chkAnoActual.Checked = False And chkTodosAnos.Checked = False Then
            MyMsg.W("Não indicou o tipo de ano letivo", "Impressões")
            Exit Sub
        Else
            ' Only chkTodosAnos sets this flag; chkAnoActual.Checked is passed as its own
            ' argument.
            TodosanosLetivos = chkTodosAnos.Checked
        End If

        Me.Dispose()
        Me.Close()

        ' The callback runs after the form has closed.
        If PodeImprimir IsNot Nothing Then PodeImprimir.Invoke(TodosanosLetivos, FaltasSeleccionadas, chkAnoActual.Checked, chkNotasPorEquivalencia.Checked, chkWord.Checked, chkExcel.Checked, chkAverbamento.Checked, chkFaltasAnoLetivo.Checked, chkModulosFinaisNaoAvaliados.Checked, chkSemFaltas.Checked, chkFCT.Checked, chkEscondeNome.Checked)
    End Sub
    Private Sub chkAnoActual_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnoActual.CheckedChanged
        If chkAnoActual.Checked = True Then chkTodosAnos.Checked = False
    End Sub
    Private Sub chkTodosAnos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodosAnos.CheckedChanged
        If chkTodosAnos.Checked = True Then chkAnoActual.Checked = False
    End Sub
    Private Sub chkWord_CheckedChanged(sender As Object, e As EventArgs) Handles chkWord.CheckedChanged
        If chkWord.Checked = True Then chkExcel.Checked = False
    End Sub
    Private Sub chkExcel_CheckedChanged(sender As Object, e As EventArgs) Handles chkExcel.CheckedChanged
        If chkExcel.Checked = True Then chkWord.Checked = False
    End Sub
    ''' <summary>
    ''' Also clears year totals, and ticking year totals clears this box, so the two never stay
    ''' ticked together.
    ''' </summary>
    Private Sub chkSemFaltas_CheckedChanged(sender As Object, e As EventArgs) Handles chkSemFaltas.CheckedChanged
        If chkSemFaltas.Checked = True Then
            CkbTodas.Checked = False
            chkFaltasInjDisc.Checked = False
            CkbInjustificadas.Checked = False
            chkFaltasAnoLetivo.Checked = False
        End If
    End Sub
    Private Sub chkFaltasAnoLetivo_CheckedChanged(sender As Object, e As EventArgs) Handles chkFaltasAnoLetivo.CheckedChanged
        If chkFaltasAnoLetivo.Checked = True Then
            chkSemFaltas.Checked = False
        End If
    End Sub
End Class
