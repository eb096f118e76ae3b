' Collects a yes/no choice, for a print, on whether the school administration services signature
' should appear. Load defaults to no when neither radio button is set, OpcionalMethod can preset
' the choice from a Boolean first argument, BadDataOn rejects an unset choice, and Print copies
' the yes state into the options.
Imports Gizmox.WebGUI.Forms
Imports InovarServices

Public Class PreImpressao_AssinaturaServicosAdministracaoEscolar
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim errorList As New List(Of String)

        If Not rbtnNao.Checked AndAlso Not rbtnSim.Checked Then errorList.Add("Tem que selecionar se pretende, ou não, a assinatura dos Serviços de Administração Escolar.")

        Return errorList
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.AssinaturaServicosAdministracaoEscolar = rbtnSim.Checked
    End Sub

    Private Sub PreImpressao_Cargos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not rbtnSim.Checked AndAlso Not rbtnNao.Checked Then rbtnNao.Checked = True
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        If param.HasItems() Then

            ' Any first item that is not a Boolean leaves the choice at no.
            If param.Length > 0 AndAlso param(0).GetType Is GetType(Boolean) Then
                Me.rbtnSim.Checked = param(0)
                Me.rbtnNao.Checked = Not CBool(param(0))
            Else
                rbtnNao.Checked = True
            End If

        End If
    End Sub
End Class
