' Pre-print control that only shows a message: it reports no errors, writes no print options, and
' its optional method puts the first argument into its label.
Imports InovarMais.Core.Web
Public Class PreImpressao_InfoMsg
    Inherits UserControlBase
    Implements ImPrePrintable

    Public Sub New()
        ' This call is required by the Web Form Designer.
        InitializeComponent()
    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    ''' <summary>
    ''' Left empty on purpose so this control changes no option in the shared object.
    ''' </summary>
    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print

    End Sub

    Private Sub PreImpressao_Periodo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Public Sub OpcionalMethod(ByVal param As Object()) Implements ImPrePrintable.OpcionalMethod
        ' A null or empty array leaves the label unchanged; otherwise only the first element is
        ' shown, converted with CStr.
        If param IsNot Nothing AndAlso param.Length <> 0 Then
            lbl.Text = CStr(param(0))
        End If
    End Sub
End Class
