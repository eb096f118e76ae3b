Imports InovarMais.Core
Imports InovarMais.Core.Web

''' <summary>
''' Possibilita escolher com ou sem comportamento
''' </summary>
Public Class PreImpressao_Comportamento
    Implements ImPrePrintable

    ''' <summary>
    ''' The designer checks Sim; this constructor switches the default to Não before the panel is
    ''' shown.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        rbtnNao.Checked = True

    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lista As New List(Of String)
        ' Fails only when neither button is checked; an empty list means the choice is valid.
        If Not rbtnNao.Checked AndAlso Not rbtnSim.Checked Then
            lista.Add("Tem que selecionar se pretende imprimir com graus de comportamento ou não.")
        End If

        Return lista
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ComGrausComportamento = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
