' Lets the user pick a date range and an output format, then passes them to the PodeImprimir
' callback. PopulateForm resets both pickers to today. The Word and Excel boxes exclude each
' other, and with neither ticked the format stays Pdf. The print button checks the range, closes
' the form, then calls the callback.
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared

Public Class JEscolherDadosP077c

    ' -- Events
    Public PodeImprimir As Action(Of Date, Date, DownloadContentType)


#Region "Form Events"
    Private Sub BtFechar_Click(sender As Object, e As EventArgs)

        Me.Dispose()
        Me.Close()

    End Sub
#End Region

#Region "Populate Form"

#Region "Populate Form"

    Public Sub PopulateForm()

        DTPDataInicio.Value = Date.Now.Date
        DTPDataFim.Value = Date.Now.Date

    End Sub

#End Region

#End Region

    Private Sub CkbExcel_CheckedChanged(sender As Object, e As EventArgs) Handles CkbExcel.CheckedChanged

        If CkbExcel.Checked Then
            ' Unticking Word raises its handler, which does nothing back because Word is now
            ' unchecked.
            chkWord.Checked = False
        End If

    End Sub

    Private Sub chkWord_CheckedChanged(sender As Object, e As EventArgs) Handles chkWord.CheckedChanged

        If chkWord.Checked Then
            CkbExcel.Checked = False
        End If

    End Sub

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click

        ' Equal dates pass, so a one-day range is allowed.
        If DTPDataInicio.Value > DTPDataFim.Value Then
            MyMsg.W("A Data de Inicio não pode ser maior do que a Data de Fim.", "Validação de Informação")
            Return
        End If

        Dim DctTp As DownloadContentType = DownloadContentType.Pdf

        If chkWord.Checked = True Then
            DctTp = DownloadContentType.Word
        End If

        If CkbExcel.Checked = True Then
            DctTp = DownloadContentType.Excel
        End If

        Me.Dispose()
        Me.Close()

        ' The time parts are dropped, so the callback gets whole days.
        If PodeImprimir IsNot Nothing Then PodeImprimir(DTPDataInicio.Value.Date, DTPDataFim.Value.Date, DctTp)

    End Sub

End Class
