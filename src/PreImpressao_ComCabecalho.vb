Public Class PreImpressao_ComCabecalho
    Implements ImPrePrintable

    Public Sub New()

        ' This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' retorna uma lista de erros (strings)  
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' Quer dizer que tudo o que está fora da lista considera-se dado correcto
    ''' </remarks>
    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        ' Always empty: this panel never blocks printing.
        Dim errados As New List(Of String)

        'retorna a lista de erros!
        Return errados
    End Function

    ''' <summary>
    ''' Imprimir
    ''' </summary>
    ''' <remarks>
    ''' rbtnSim.CHECKED
    ''' </remarks>
    Public Sub Print(ByRef opcoes As EnsinoBasico.PrePrintDTO) Implements ImPrePrintable.Print
        ' rbtnNao starts checked, so the header is off unless the user picks Sim.
        opcoes.ComCabecalho = rbtnSim.Checked
    End Sub

    ''' <summary>
    ''' Takes no parameters; anything passed is ignored.
    ''' </summary>
    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
