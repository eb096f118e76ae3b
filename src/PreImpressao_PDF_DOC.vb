' Lets the user pick PDF or Word output, requires one of them to be chosen, and writes the
' matching extension and content type into the print options; Word is offered only when the
' application configuration allows it.
Imports InovarMais.Core.Shared
Imports InovarServices

Public Class PreImpressao_PDF_DOC
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn

        Dim itens As New List(Of String)

        If (Not rbtDoc.Checked AndAlso Not rbtPDF.Checked) Then
            itens.Add("Tem que selecionar um formato.")
        End If

        Return itens
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print

        If rbtDoc.Checked Then
            opcoes.Extensao = ".zip"
            opcoes.Formato = DownloadContentType.WORD
        ElseIf rbtPDF.Checked Then
            opcoes.Extensao = ".pdf"
            opcoes.Formato = DownloadContentType.PDF
        End If

    End Sub

    ''' <summary>
    ''' Runs on load, so the Word button's enabled state follows the configuration read at that
    ''' moment.
    ''' </summary>
    Private Sub PreImpressao_PDF_DOC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim app = ApplicationHelper.GetFromApplication()
        If app.Config.PermiteImpressaoWord = True Then
            Me.rbtDoc.Enabled = True
        Else
            Me.rbtDoc.Enabled = False
        End If
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

        ' When param has items, a Boolean first element preselects Word and any other first
        ' element preselects PDF; even False selects Word, since only the element's type is
        ' checked.
        If param.HasItems Then
            If param.Length > 0 AndAlso param(0).GetType Is GetType(Boolean) Then
                rbtPDF.Checked = False
                rbtDoc.Checked = True
            Else
                rbtPDF.Checked = True
                rbtDoc.Checked = False
            End If
        End If

    End Sub

End Class
