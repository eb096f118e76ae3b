''' <summary>
''' Lets the user pick an output format (PDF, Excel or Word) and whether to include signatures. The
''' print button maps the ticked box to a DownloadContentType, closes the form and hands the
''' signature flag and the format to the PodeImprimir callback, if the caller set one.
''' </summary>
Public Class JEscolherDadosP039

    Public PodeImprimir As Action(Of Boolean, InovarMais.Core.Shared.DownloadContentType)

    Private Sub BtFechar_Click(sender As Object, e As System.EventArgs)

        Me.Dispose()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Ticking any format box clears the other two, so at most one format is ticked. Unticking
    ''' leaves all three clear.
    ''' </summary>
    Private Sub CkbPDF_CheckedChanged(sender As Object, e As EventArgs) Handles CkbPDF.CheckedChanged

        If CkbPDF.Checked = True Then
            CkbExcel.Checked = False
            Me.chkWord.Checked = False
        End If

    End Sub

    Private Sub CkbExcel_CheckedChanged(sender As Object, e As EventArgs) Handles CkbExcel.CheckedChanged
        If CkbExcel.Checked = True Then
            CkbPDF.Checked = False
            Me.chkWord.Checked = False
        End If
    End Sub

    Private Sub chkWord_CheckedChanged(sender As Object, e As EventArgs) Handles chkWord.CheckedChanged
        If chkWord.Checked = True Then
            CkbExcel.Checked = False
            CkbPDF.Checked = False
        End If
    End Sub

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click

        ' PDF is preset, so when no format box is ticked no case matches and PDF is still sent.
        Dim t As InovarMais.Core.Shared.DownloadContentType = InovarMais.Core.Shared.DownloadContentType.Pdf

        ' Select Case True runs the first case whose box is checked, giving the precedence PDF,
        ' Excel, Word should two ever be ticked.
        Select Case True

            Case CkbPDF.Checked
                t = InovarMais.Core.Shared.DownloadContentType.Pdf

            Case CkbExcel.Checked
                t = InovarMais.Core.Shared.DownloadContentType.Excel

            Case chkWord.Checked
                t = InovarMais.Core.Shared.DownloadContentType.Word

        End Select

        Me.Dispose()
        Me.Close()

        If PodeImprimir IsNot Nothing Then
            PodeImprimir(chkAssinaturas.Checked, t)
        End If

    End Sub

End Class
