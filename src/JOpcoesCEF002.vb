' Collects print options into a PrePrintDTO and passes it to the caller's Opcoes callback on save.
' Load defaults to PDF, enables Word only when configuration allows it, and hides checkboxes
' according to the public flags, so set those before the form loads. Checking the 2022 layout box
' leans the choice toward Word and locks the digit option off.
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]

Public Class JOpcoesCEF002

    Public Opcoes As Action(Of PrePrintDTO)

    Public EscondeModeloAPartir2022 As Boolean = False

    Public EscondeNaoMostrarUltimos4Digitos As Boolean = False

    ''' <summary>
    ''' The Word extension defaults to .zip and is read only at save time, so SetExtensaoWord must
    ''' be called before the user saves; blank values are ignored.
    ''' </summary>
    Private _extensaoWord As String = ".zip"

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim obj = New PrePrintDTO
        obj.ModeloWordAPartir2022 = ckbModeloAPartir2022.Checked
        ' An unchecked ckbImp gives ComDigitosCC = True.
        obj.ComDigitosCC = Not ckbImp.Checked
        ' If neither radio button is checked, Extensao and Formato keep the DTO's defaults.
        If rbtDoc.Checked Then
            obj.Extensao = _extensaoWord
            obj.Formato = DownloadContentType.Word
        ElseIf rbtPDF.Checked Then
            obj.Extensao = ".pdf"
            obj.Formato = DownloadContentType.PDF
        End If

        Me.Close()
        Me.Dispose()

        ' The callback runs after the form is closed and disposed, so it should rely only on the
        ' DTO.
        If Opcoes IsNot Nothing Then Opcoes.Invoke(obj)

    End Sub

    Private Sub JOpcoesS17_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim helper = ApplicationHelper.GetFromApplication()
        Me.rbtPDF.Checked = True
        Me.rbtDoc.Checked = False

        Me.rbtDoc.Enabled = helper.Config.PermiteImpressaoWord

        ' A hidden checkbox still passes its Checked value into the DTO on save.
        ckbModeloAPartir2022.Visible = If(True = EscondeModeloAPartir2022, False, True)
        ckbImp.Visible = If(True = EscondeNaoMostrarUltimos4Digitos, False, True)
    End Sub

    ''' <summary>
    ''' The 2021 layout forces Word when Word printing is allowed and unchecks the digit-hiding option,
    ''' so ComDigitosCC comes out True.
    ''' </summary>
    Private Sub ckbModeloAPartir2022_CheckedChanged(sender As Object, e As EventArgs) Handles ckbModeloAPartir2022.CheckedChanged
        ' Word is selected only if it is enabled; otherwise PDF stays. Unchecking re-enables
        ' ckbImp but does not restore its value or the format.
        If Me.ckbModeloAPartir2022.Checked Then
            If Me.rbtDoc.Enabled Then
                Me.rbtDoc.Checked = True
                Me.rbtPDF.Checked = False
            End If

            Me.ckbImp.Enabled = False
            Me.ckbImp.Checked = False
        Else
            Me.ckbImp.Enabled = True
        End If

    End Sub

    Public Sub SetExtensaoWord(extensao As String)
        If Not String.IsNullOrWhiteSpace(extensao) Then
            _extensaoWord = extensao
        End If
    End Sub
End Class
