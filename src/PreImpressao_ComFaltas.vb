Public Class PreImpressao_ComFaltas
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
        ' Never reports an error; either checkbox state is accepted.
        Dim errados As New List(Of String)

        'retorna a lista de erros!
        Return errados
    End Function

    ''' <summary>
    ''' Imprimir
    ''' </summary>
    Public Sub Print(ByRef opcoes As EnsinoBasico.PrePrintDTO) Implements ImPrePrintable.Print
        ' The checkbox starts checked, so absence columns are printed unless the user unticks it.
        opcoes.ComFaltas = ckbImp.Checked
    End Sub

    ''' <summary>
    ''' Parameters are ignored.
    ''' </summary>
    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub
End Class
