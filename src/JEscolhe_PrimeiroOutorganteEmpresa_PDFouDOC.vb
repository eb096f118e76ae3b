' Lets the user pick PDF or DOCX output and a yes/no choice, then hands these to the caller
' through SelecionouOpcoes together with the two keys given to the constructor.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared
Public Class JEscolhe_PrimeiroOutorganteEmpresa_PDFouDOC
    Inherits FormBase
    Public SelecionouOpcoes As Action(Of Integer, Integer, Boolean, DownloadContentType, String)


    Private _pkEmpresa As Integer
    Private _pkProtocolo As Integer
    Private _tipo As DownloadContentType
    Private _ext As String
    Private _primeiroOutrEmpresa As String

    Sub New(ByVal pkEmpresa As Integer, pkProtocolo As Integer)

        InitializeComponent()
        If Not IsInDesignMode Then
            _pkEmpresa = pkEmpresa
            _pkProtocolo = pkProtocolo
        End If
    End Sub

    Private Sub JEscolhe_Periodo_TodosAlunos_PDFouDOC_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        MyBase.Dispose()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' Select Case True takes the first checked button; if neither is checked, _tipo and _ext
        ' keep their earlier values.
        Select Case True

            Case rbtPDF.Checked
                _tipo = DownloadContentType.PDF
                _ext = ".pdf"

            Case rbtDoc.Checked
                _tipo = DownloadContentType.DOCX
                _ext = ".docx"

        End Select

        ' The Boolean is kept as its string form and turned back by CBool when the callback is
        ' invoked.
        _primeiroOutrEmpresa = RadioButton2.Checked

        Me.Close()
        Me.Dispose()
        ' The callback runs after Close and Dispose, using only values already copied into fields.
        If SelecionouOpcoes IsNot Nothing Then
            SelecionouOpcoes.Invoke(_pkEmpresa, _pkProtocolo, CBool(_primeiroOutrEmpresa), _tipo, _ext)
        End If

    End Sub

End Class
