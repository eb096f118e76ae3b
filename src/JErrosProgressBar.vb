' Shows an error text in a form and can export the full, untruncated text as a PDF report. Set
' Erro first, then call PopulateForm to fill the text box, or PopulateFormForceDownload to fill it
' and also trigger the PDF export. SetTitulo sets the form caption, which the report also uses as
' its title.
Imports CrystalDecisions.CrystalReports.Engine
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarServices.CrystalReportsExtensions

Partial Public Class JErrosProgressBar

    ' Construtor
    Public Sub New()
        ' Adição de inicialização

        InitializeComponent()

    End Sub

#Region " PROPRIEDADES "

    Private _Erro As String

    <System.ComponentModel.Browsable(False)>
    Public WriteOnly Property Erro As String
        Set(value As String)
            _Erro = value
        End Set
    End Property

    Public Sub SetTitulo(titulo As String)
        Me.Text = titulo
    End Sub

#End Region

#Region " FORMULÁRIO "

    Public Sub PopulateForm()
        txtErros.Text = Utils.TruncaTextoParaChrome(_Erro, 2000)
    End Sub

    Public Sub PopulateFormForceDownload()
        txtErros.Text = Utils.TruncaTextoParaChrome(_Erro, 2000)
        ' PerformClick runs btnPrint_Click, so the PDF is sent as soon as the form is filled.
        btnPrint.PerformClick()
    End Sub

    Private Sub JErrosProgressBar_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Closing the form also disposes it, so an instance cannot be shown again after it closes.
        Me.Dispose()

    End Sub

#End Region

#Region " IMPRESSAO "


    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Dim dt As New DataTable
        dt.Columns.Add("Tipo", GetType(String))
        dt.Columns.Add("Processo", GetType(Integer))
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("Observacoes", GetType(String))
        ' The report gets the whole _Erro text, not the copy truncated to 2000 for the text box.
        ' The other columns get placeholder values because only Observacoes carries content.
        dt.Rows.Add("", 0, "", _Erro)

        dt.AcceptChanges()

        Using rep As New EB068_Relatorio_Erros_Texto()

            rep.Database.Tables(0).SetDataSource(dt)
            ' The Titulo formula takes the form's Text, as set by SetTitulo.
            rep.SetFormula("Titulo", Text)

            ' Exporta para PDF.
            SendFile(rep.ExportToStream(DownloadContentType.Pdf.ToCrystalFormat()), Guid.NewGuid.ToString() & ".pdf", DownloadContentType.Pdf)
        End Using
    End Sub
#End Region

End Class
