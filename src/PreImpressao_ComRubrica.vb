Imports InovarMais.Core
Imports InovarMais.Core.Web

''' <summary>
''' Possibilita escolher com ou sem rubrica
''' </summary>
Public Class PreImpressao_ComRubrica
    Implements ImPrePrintable

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ComRubrica = rbtnSim.Checked
    End Sub

    ''' <summary>
    ''' A non-null param needs two non-null items: a title string, ignored if blank, and a Boolean
    ''' choice.
    ''' </summary>
    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        If Not param Is Nothing Then
            If param(0).GetType Is GetType(String) AndAlso Not String.IsNullOrWhiteSpace(param(0)) Then
                Me.GroupBox2.Text = param(0)
            End If
            If param(1).GetType Is GetType(Boolean) Then
                Dim value As Boolean = CBool(param(1))
                rbtnSim.Checked = value
                ' Sets Não explicitly so both buttons agree whatever the auto-check does.
                rbtnNao.Checked = Not rbtnSim.Checked
            End If
        End If
    End Sub
End Class
