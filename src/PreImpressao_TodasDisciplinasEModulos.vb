' Asks whether all subjects and modules should be printed. Print stores the Sim radio button's
' state in the options. Every toggle of that button is published on the bus as OpcoesAlteradas,
' with the session id as source, so listeners in the same session learn of it at once. BadDataOn
' never objects.
Imports InovarMais.Core.Web
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Bus
Imports System.Collections.Generic
Imports InovarMais.Core

Public Class PreImpressao_TodasDisciplinasEModulos
    Inherits UserControlBase
    Implements ImPrePrintable

    ''' <summary>
    ''' Bus message that carries the Sim state at the moment it changed.
    ''' </summary>
    Public Class OpcoesAlteradas
        Inherits MessageBase

        Private _Todas As Boolean

        Public Sub New(ByVal Source As String, ByVal todas As Boolean)
            MyBase.New(Source)
            _Todas = todas
        End Sub

        Public ReadOnly Property Todas() As Boolean
            Get
                Return _Todas
            End Get
        End Property
    End Class

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.TodasDisciplinasEModulos = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Sub rbtnSim_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnSim.CheckedChanged
        ' This publishes on unchecking too, so Todas is False whenever Sim has just been cleared.
        Bus.Publish(Of OpcoesAlteradas)(New OpcoesAlteradas(SessionId, rbtnSim.Checked))
    End Sub
End Class
