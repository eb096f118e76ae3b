''' <summary>
''' Collects print options on a form and passes them to a callback the caller sets. Load defaults to
''' PDF, enables Word only when the application configuration allows it, and selects "no" for
''' registration if neither choice is set. Checking the 2022-model box locks the title and header
''' groups with both set to "yes", and switches to Word where enabled. Save builds the options,
''' closes and disposes the form, then invokes the callback.
''' </summary>
Public Class JOpcoesCEF003
    ''' <summary>
    ''' When left Nothing, Save discards the collected options.
    ''' </summary>
    Public Opcoes As Action(Of PrePrintDTO)


    ''' <summary>
    ''' Call SetExtensaoWord before Save to change this default.
    ''' </summary>
    Private _extensaoWord As String = ".zip"

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Dim preImpressao As New PrePrintDTO() With {.IncluirRegistoParticipacao = rbtnSim.Checked _
            , .ModeloWordAPartir2022 = ckbModeloAPartir2022.Checked _
            , .ComCabecalho = rbtnSimCabecalho.Checked}

        ' If neither format is checked, Extensao and Formato keep the DTO's defaults.
        If rbtDoc.Checked Then
            preImpressao.Extensao = _extensaoWord
            preImpressao.Formato = InovarMais.Core.Shared.DownloadContentType.Word
        ElseIf rbtPDF.Checked Then
            preImpressao.Extensao = ".pdf"
            preImpressao.Formato = InovarMais.Core.Shared.DownloadContentType.PDF
        End If

        ' The callback runs only after the form is closed and disposed.
        Me.Close()
        Me.Dispose()

        If Opcoes IsNot Nothing Then
            Opcoes(preImpressao)
        End If
    End Sub


    Private Sub JOpcoesS17_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim app = ApplicationHelper.GetFromApplication
        rbtPDF.Checked = True
        rbtDoc.Checked = False
        rbtDoc.Enabled = app.Config.PermiteImpressaoWord

        If Not rbtnSim.Checked AndAlso Not rbtnNao.Checked Then
            rbtnNao.Checked = True
        End If

    End Sub

    Private Sub ckbModeloAPartir2022_CheckedChanged(sender As Object, e As EventArgs) Handles ckbModeloAPartir2022.CheckedChanged
        gbTitulo.Enabled = Not ckbModeloAPartir2022.Checked
        gbComCabecalho.Enabled = Not ckbModeloAPartir2022.Checked

        If ckbModeloAPartir2022.Checked Then
            rbtnSimCabecalho.Checked = True
            rbtnSim.Checked = True
            rbtnNao.Checked = False
            ' Word is selected only when Load left rbtDoc enabled by configuration.
            If rbtDoc.Enabled Then
                rbtDoc.Checked = True
                rbtPDF.Checked = False
            End If
        End If
    End Sub

    Public Sub SetExtensaoWord(extensao As String)
        ' Blank or whitespace input is ignored, keeping the previous extension.
        If Not String.IsNullOrWhiteSpace(extensao) Then
            _extensaoWord = extensao
        End If
    End Sub

End Class
