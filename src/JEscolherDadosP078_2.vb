' Collects print options for a report: one output format among PDF, Excel and Word, observations
' text, and flags for enrollment dates and the school-administration signature. The host sets the
' mode with PopulateForm and assigns a callback; on print the form closes itself and passes the
' options to the callback matching that mode.
Option Strict On
Imports InovarMais.Core.Shared

Public Class JEscolherDadosP078_2
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' Invoked on print when PopulateForm got False, with format, observations, enrollment-dates
    ''' flag and signature flag.
    ''' </summary>
    Public PodeImprimir As Action(Of DownloadContentType, String, Boolean, Boolean)
    ''' <summary>
    ''' Same arguments plus a DTOReport before the signature flag; used when PopulateForm got True.
    ''' </summary>
    Public PodeImprimirComDtoReport As Action(Of DownloadContentType, String, Boolean, DTOReport, Boolean)
    Private _comDtoReport As Boolean = False

    ''' <summary>
    ''' Without this call the default False selects PodeImprimir.
    ''' </summary>
    Public Sub PopulateForm(comDtoReport As Boolean)
        _comDtoReport = comDtoReport
    End Sub


    Private Sub BtFechar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub


    ''' <summary>
    ''' Checking one format unchecks the other two; unchecking leaves the rest unchanged.
    ''' </summary>
    Private Sub CkbPDF_CheckedChanged(sender As Object, e As EventArgs) Handles CkbPDF.CheckedChanged
        If CkbPDF.Checked Then
            chkWord.Checked = False
            CkbExcel.Checked = False
        End If
    End Sub

    Private Sub CkbExcel_CheckedChanged(sender As Object, e As EventArgs) Handles CkbExcel.CheckedChanged
        If CkbExcel.Checked Then
            CkbPDF.Checked = False
            chkWord.Checked = False
        End If
    End Sub

    Private Sub chkWord_CheckedChanged(sender As Object, e As EventArgs) Handles chkWord.CheckedChanged
        If chkWord.Checked Then
            CkbPDF.Checked = False
            CkbExcel.Checked = False
        End If
    End Sub

    Private Sub BtImprimir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtImprimir.Click
        ' With no format chosen the form stays open after the warning.
        If CkbPDF.Checked = False And CkbExcel.Checked = False And chkWord.Checked = False Then
            MyMsg.W("Não indicou o Formato", "Impressão")
            Exit Sub
        End If

        Me.Dispose()
        Me.Close()

        Dim downloadType As DownloadContentType = DownloadContentType.Pdf
        Dim observacoes As String = txtObservacoes.Text
        Dim datasMatricula As Boolean = chkDatasMatricula.Checked


        ' The first checked box wins in PDF, Excel, Word order.
        Select Case True
            Case CkbPDF.Checked
                downloadType = DownloadContentType.Pdf
            Case CkbExcel.Checked
                downloadType = DownloadContentType.Xls
            Case chkWord.Checked
                downloadType = DownloadContentType.Doc
        End Select


        Dim assinaturaServicosAdminEscolar As Boolean = chkAssinaturaServicosAdministracaoEscolar.Checked

        If (_comDtoReport) Then
            ' A new DTOReport is built on each print; a callback left Nothing means nothing is
            ' printed.
            If PodeImprimirComDtoReport IsNot Nothing Then PodeImprimirComDtoReport.Invoke(downloadType, observacoes, datasMatricula, New DTOReport(), assinaturaServicosAdminEscolar)
        Else
            If PodeImprimir IsNot Nothing Then PodeImprimir.Invoke(downloadType, observacoes, datasMatricula, assinaturaServicosAdminEscolar)
        End If
    End Sub
End Class
