''' <summary>
''' Takes a merit grade typed as text; the valid range depends on Secundario, which is set from
''' OpcionalMethod's first parameter: 1–20 when True, otherwise 1–5. The load handler prefills 16.5
''' or 4 from that flag, so OpcionalMethod has to run before the panel loads to get the right
''' default. BadDataOn rejects non-numeric text, and Print converts the text with CDbl, so it
''' depends on that check having passed.
''' </summary>
Public Class PreImpressao_NotaDeMerito
    Implements ImPrePrintable

    Private Secundario As Boolean

    Private Const RATEEXCELENCEELEMENTARY As Integer = 4
    Private Const RATEEXCELENCESECUNDARY As Double = 16.5

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Dim retorno As New List(Of String)

        Dim numero As Boolean = IsNumeric(txtNota.Text)
        If Not numero Then
            retorno.Add("Nota tem que ser numérica")
        End If

        Dim nota As Double = If(numero, CDbl(txtNota.Text), 0)
        If numero AndAlso Secundario Then
            If nota < 1 OrElse nota > 20 Then retorno.Add("Nota deve ser entre 1 e 20")
        End If

        If numero AndAlso Not Secundario Then
            If nota < 1 OrElse nota > 5 Then retorno.Add("Nota deve ser entre 1 e 5")
        End If

        Return retorno
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.NotaMerito = CDbl(txtNota.Text)
    End Sub

    Private Sub PreImpressao_Cargos_Load(sender As Object, e As EventArgs) Handles Me.Load
        txtNota.Text = If(Secundario, RATEEXCELENCESECUNDARY.ToString, RATEEXCELENCEELEMENTARY.ToString)
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        If param Is Nothing OrElse param.Length = 0 Then Exit Sub

        'param(0) -> Tipo de ensino: 0 -> Elementar ; 1 -> Secundario

        Secundario = param.First
    End Sub
End Class
