' Asks whether a blank page should be inserted between documents merged into one PDF, writes that
' yes/no choice into the PrePrintDTO, and shows an explanatory message through btnInfo.
Imports System.Collections.Generic

Public Class PreImpressao_FolhaEmBrancoSeparar
    Implements ImPrePrintable
    ''' <summary>
    ''' Explanation text shown by the info button's click handler.
    ''' </summary>
    Dim txtInfo = "Esta impressão pode reunir vários documentos num só ficheiro pdf. Se o ficheiro for impresso em frente e verso, é possivel que a 1.ª página de alguns desses documentos seja impressa no verso do anterior. Esta opção faz inserir uma página em branco sempre que necessário para o prevenir."


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.FolhaEmBrancoSeparar = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    ''' <summary>
    ''' Gives the same value Print stores, for callers that read the choice without a PrePrintDTO.
    ''' </summary>
    Public Function GetSelectedValue() As Boolean
        Return rbtnSim.Checked
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnInfo.Click
        MyMsg.W(txtInfo, "Informação")
    End Sub

    Private Sub PreImpressao_FolhaEmBrancoSeparar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The tooltip is attached in the Load handler, so it is set only once the control has
        ' loaded.
        ToolTip1.SetToolTip(btnInfo, "Clique para mais informação")
    End Sub
End Class
