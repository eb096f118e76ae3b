' Collects print options from checkboxes and hands them to a caller-supplied PodeImprimir callback
' when the print button is clicked, then disposes and closes the form. The caller must assign
' PodeImprimir before the click, or nothing is printed. The average checkbox controls whether its
' course-average sub-option is visible.
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports Inovar.MOD.Dal
Imports InovarMais.Core.Web

Public Class JConfigurarP084b
    Inherits FormBase

    Sub New()
        InitializeComponent()
    End Sub
    '<summary>
    'Action para imprimir
    '</summary>
    Public PodeImprimir As Action(Of Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)
    Private DSDisciplinas As DataSet = New DataSet

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        ' The observations flag is true when either observation box is ticked, so ticking
        ' enrollment observations also turns on general observations.
        Dim lBoPodeImprimirObs As Boolean
        lBoPodeImprimirObs = chkObs.Checked
        If chkObsMatricula.Checked Then
            lBoPodeImprimirObs = True
        End If
        ' The seven arguments go in this order: FCT, PAP, combined observations, average, course
        ' average, black lettering, enrollment observations.
        If PodeImprimir IsNot Nothing Then
            PodeImprimir(CkbFCT.Checked, CkbPAP.Checked, lBoPodeImprimirObs, chkMedia.Checked, chkMediaCursoDecLei139.Checked, chkLetraPreta.Checked, chkObsMatricula.Checked)
        End If
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' The course-average box is hidden, not unticked, when the average box is cleared, so its last
    ''' Checked value is still passed to the callback.
    ''' </summary>
    Private Sub chkMedia_CheckedChanged(sender As Object, e As EventArgs) Handles chkMedia.CheckedChanged
        '===========================================================================================================================
        '= ACRESCENTADO: 4.320 em 09-09-2021.                                                                                      =
        '= Media media do curso sem disciplina de Educação Física.                                                                =
        '---------------------------------------------------------------------------------------------------------------------------
        chkMediaCursoDecLei139.Visible = chkMedia.Checked
        '===========================================================================================================================
    End Sub

End Class
