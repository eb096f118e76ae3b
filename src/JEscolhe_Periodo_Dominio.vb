' A dialog that lets the user pick a period from 1 to 3 plus two yes/no options and passes them to
' a callback set by the caller. The caller assigns SelecionouOpcoes before showing the form, and
' saving invokes it, then closes and disposes the form.
Imports i9.Desktop.Base
Imports i9.Gestao.Academica
Imports i9.SAUB
Imports InovarMais.Reporting.Telerik
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing

Partial Public Class JEscolhe_Periodo_Dominio
    Inherits InovarMais.Core.Web.FormBase
#Region "Properties"

    ''' <summary>
    ''' Receives the period number, the rbtnSim state and the ckbSoMatriculados state, in that
    ''' order. If left unset, saving only closes the form.
    ''' </summary>
    Public SelecionouOpcoes As Action(Of Integer, Boolean, Boolean)

#End Region

#Region "Construtores"

    Public Sub New()

        ' Esta chamada é requerida pelo Windows Form Designer.
        InitializeComponent()

        ' Resource-based captions are applied only at run time, not in the designer.
        If Me.IsInDesignMode = False Then

            Me.rbt1Periodo.SetFormatText(EnsinoBasico.Resources.Lang.Periodo)
            Me.rbt2Periodo.SetFormatText(EnsinoBasico.Resources.Lang.Periodo)
            Me.rbt3Periodo.SetFormatText(EnsinoBasico.Resources.Lang.Periodo)
            Me.GroupBox1.SetFormatText(EnsinoBasico.Resources.Lang.Periodo)
        End If

    End Sub

#End Region

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim periodo As Integer = 0
        ' The first checked button wins; with none checked the period stays 0.
        Select Case True
            Case rbt1Periodo.Checked
                periodo = 1
            Case rbt2Periodo.Checked
                periodo = 2
            Case rbt3Periodo.Checked
                periodo = 3

        End Select

        If SelecionouOpcoes IsNot Nothing Then
            SelecionouOpcoes.Invoke(periodo, Me.rbtnSim.Checked, Me.ckbSoMatriculados.Checked)
        End If
        Me.Close()

        ' The form is disposed right after closing, so callers must not reuse it after the
        ' callback.
        Me.Dispose()

    End Sub
End Class
