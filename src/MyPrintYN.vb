' A yes/no popup that shows a warning text and can print it as a PDF. The nested UI class creates
' a MyPrintYN instance, wraps it in a MyPopUp with a title, and hands the text and the yes/no
' callbacks to that instance. Each button first publishes a dismiss message for the current
' session and then runs its stored callback.
Imports InovarMais.Core.Web

Class MyPrintYN
    Inherits UserControlBase

    Friend Class UI
        Private pPopUp As MyPopUp
        Private pContainer As MyPrintYN

        ''' <summary>
        ''' The subject defaults to "ERROS" and becomes the popup title.
        ''' </summary>
        Public Sub New(Optional ByVal subject As String = "ERROS")
            ' Create output form
            pContainer = New MyPrintYN

            pPopUp = New MyPopUp(pContainer)
            pPopUp.SetTitle(subject)


        End Sub

        Public Sub PopulateForm(ByVal warning As String)
            pPopUp.SetWarningsToEnableTo(False)
            pContainer.PopulateForm(warning)
        End Sub

        Public Sub ShowDialog()
            pPopUp.ShowDialog()
        End Sub

        Public Sub AddHandlerTo(ByVal yes As Action, no As Action)
            ' Either callback may be Nothing; the button handlers then only dismiss the popup.
            pContainer.actionYes = yes
            pContainer.actionNo = no

            ' When a No callback is given, it is also registered as the popup's close action, so
            ' closing the window can run it as well.
            If no IsNot Nothing Then pPopUp.SetCloseAction(no, True)
        End Sub


    End Class

    Dim actionYes As Action
    Dim actionNo As Action
    Dim myText As String

    Private Sub New()
        'This call is required by the Web Form Designer.
        InitializeComponent()
    End Sub

    Public Sub PopulateForm(ByVal value As String)
        ' myText keeps the full value for printing, while the textbox receives the value passed
        ' through Utils.TruncaTextoParaChrome with a limit of 2000.
        myText = value
        txtW.Text = Utils.TruncaTextoParaChrome(value, 2000)
    End Sub

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click

        Dim resultDT As New DataTable()

        resultDT.Columns.Add("Tipo", GetType(String))
        resultDT.Columns.Add("Processo", GetType(Integer))
        resultDT.Columns.Add("Nome", GetType(String))
        resultDT.Columns.Add("Observacoes", GetType(String))

        ' The report gets a single row, and only Observacoes carries real text; the other columns
        ' hold empty strings or zero.
        resultDT.Rows.Add("", 0, "", myText)
        resultDT.AcceptChanges()

        Using PDFDocument As New EB068_Relatorio_Erros_Texto()

            PDFDocument.Database.Tables(0).SetDataSource(resultDT)
            ' A new Guid gives each exported PDF a distinct file name.
            SendFile(PDFDocument.ExportToStream(InovarServices.CrystalReportsExtensions.CrystalReportsExtensions.ToCrystalFormat(InovarMais.Core.Shared.DownloadContentType.PDF)), Guid.NewGuid().ToString & ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF)

        End Using

    End Sub

    Private Sub btnY_Click(sender As Object, e As EventArgs) Handles btnY.Click
        Bus.Publish(New MyPopUp.MsgToDismiss(Me.SessionId))
        If actionYes IsNot Nothing Then actionYes.Invoke()
    End Sub

    Private Sub btnN_Click(sender As Object, e As EventArgs) Handles btnN.Click
        Bus.Publish(New MyPopUp.MsgToDismiss(Me.SessionId))
        If actionNo IsNot Nothing Then actionNo.Invoke()
    End Sub
End Class
