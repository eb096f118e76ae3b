Public Class PreImpressao_ComFaltasApoio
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
        ' Always empty, so this panel never stops printing.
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
        ' rbtnNao starts checked, so support absences are left out unless Sim is chosen.
        opcoes.ComFaltasApoio = rbtnSim.Checked
    End Sub

    ''' <summary>
    ''' Takes no parameters; anything passed is ignored.
    ''' </summary>
    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
