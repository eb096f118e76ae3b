''' <summary>
''' Dialog with two checkboxes: checking one detaches the closing handler, closes and disposes the
''' form, then passes the choice to the PodeImprimir callback, True from CkTodasAsDisciplinas and
''' False from CkDisciplinaSeleccionada. Closing the form any other way only disposes it and never
''' calls the callback.
''' </summary>
Public Class JEscolherDisciplina_Todas_SeleccionadaProfissional

    ''' <summary>
    ''' Optional callback; when Nothing, a checked box still closes the form but nothing is
    ''' reported.
    ''' </summary>
    Public PodeImprimir As Action(Of Boolean)


    Private Sub CkDisciplinaSeleccionada_CheckedChanged(sender As Object, e As EventArgs) Handles CkDisciplinaSeleccionada.CheckedChanged
        If CkDisciplinaSeleccionada.Checked Then
            ' Detaching first stops Close from running the FormClosing handler's Dispose before
            ' the explicit Dispose below.
            RemoveHandler Me.FormClosing, AddressOf EscolherDisciplina_Todas_Seleccionada_FormClosing
            Me.Close()
            Me.Dispose()
            If PodeImprimir IsNot Nothing Then PodeImprimir(False)
        End If
    End Sub
 
    Private Sub CkTodasAsDisciplinas_CheckedChanged(sender As Object, e As EventArgs) Handles CkTodasAsDisciplinas.CheckedChanged
        If CkTodasAsDisciplinas.Checked Then
            RemoveHandler Me.FormClosing, AddressOf EscolherDisciplina_Todas_Seleccionada_FormClosing
            Me.Close()
            Me.Dispose()
            If PodeImprimir IsNot Nothing Then PodeImprimir(True)
        End If
    End Sub
 
    Private Sub EscolherDisciplina_Todas_Seleccionada_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Dispose()
    End Sub

End Class
