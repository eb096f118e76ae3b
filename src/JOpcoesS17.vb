' Collects print options from the user: whether to include participation records, whether to use
' the 2022 template, and PDF or Word output. It passes them to the caller as a PrePrintDTO. The
' caller sets the Opcoes callback, and may call SetExtensaoWord, before the form is shown.
Imports InovarMais.Core.Web
Imports i9.Services.Reports
Imports InovarMais.Core.Shared

Public Class JOpcoesS17
    Inherits FormBase

    Public Opcoes As Action(Of PrePrintDTO)
    ''' <summary>
    ''' Used as the Word output extension; it stays ".zip" unless SetExtensaoWord supplies a
    ''' non-blank value.
    ''' </summary>
    Private _extensaoWord As String = ".zip"

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Dim preprint = New PrePrintDTO()
        preprint.IncluirRegistoParticipacao = rbtnSim.Checked
        preprint.ModeloWordAPartir2022 = ckbModeloAPartir2022.Checked

        ' If neither format button is checked, Extensao and Formato keep the PrePrintDTO defaults.
        If (rbtDoc.Checked) Then
            preprint.Extensao = _extensaoWord
            preprint.Formato = DownloadContentType.OWrd
        ElseIf rbtPDF.Checked Then
            preprint.Extensao = ".pdf"
            preprint.Formato = DownloadContentType.Pdf
        End If

        ' The DTO is fully read from the controls before the form is closed and disposed, so the
        ' callback only gets plain values.
        Me.Close()
        Me.Dispose()

        If Not (Opcoes Is Nothing) Then
            Opcoes(preprint)
        End If
    End Sub

    Private Sub JOpcoesS17_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim appHelper = ApplicationHelper.GetFromApplication()

        ' PDF is preselected on every load, and Word is selectable only when configuration permits
        ' it.
        rbtPDF.Checked = True
        rbtDoc.Checked = False
        rbtDoc.Enabled = appHelper.Config.PermiteImpressaoWord

        ' Defaults the inclusion choice to No when neither option is set.
        If Not rbtnSim.Checked AndAlso Not rbtnNao.Checked Then
            rbtnNao.Checked = True
        End If

    End Sub

    Private Sub ckbModeloAPartir2022_CheckedChanged(sender As Object, e As EventArgs) Handles ckbModeloAPartir2022.CheckedChanged
        ' Locks the inclusion group while the 2022 template is checked.
        gbTitulo.Enabled = Not ckbModeloAPartir2022.Checked
        If ckbModeloAPartir2022.Checked Then
            rbtnSim.Checked = True
            rbtnNao.Checked = False
            ' Choosing the official template forces including the records, and Word output when
            ' Word printing is allowed; unchecking it re-enables the group but keeps these choices.
            If rbtDoc.Enabled Then
                rbtDoc.Checked = True
                rbtPDF.Checked = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Nothing, empty or whitespace-only input is ignored, so the current extension remains.
    ''' </summary>
    Public Sub SetExtensaoWord(extensao As String)
        If Not String.IsNullOrWhiteSpace(extensao) Then
            _extensaoWord = extensao
        End If
    End Sub

End Class
