' Provides a pre-print option panel with one combo box whose title, data, bound fields and result
' key all come from a Config object. The constructor leaves the combo disabled under a default
' Config that requires no selection. OpcionalMethod swaps in a caller's Config and fills the
' combo. BadDataOn then checks the selection, and Print writes the selected item into the DTO
' under the Config's Id.
Imports InovarServices.Extensions
Partial Public Class PreImpressao_ComboGenerica
    Implements ImPrePrintable

    Public Class Config
        Public Property Dados As IEnumerable(Of Object)
        Public Property DadosDT As DataTable
        Public Property DisplayField As String
        Public Property ValueField As String
        Public Property TituloSeccao As String
        Public Property TemQueSeleccionarItem As Boolean = True
        Public Property Id As String = "ComboGenerica"
    End Class

    ''' <summary>
    ''' retorna uma lista de erros (strings)  
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' Quer dizer que tudo o que está fora da lista considera-se dado correcto
    ''' </remarks>
    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim errados As New List(Of String)
        If _config.TemQueSeleccionarItem AndAlso cmbDados.SelectedItem Is Nothing Then
            errados.Add("Tem que selecionar um item.")
        End If

        'retorna a lista de erros!
        Return errados
    End Function

    ''' <summary>
    ''' Imprimir
    ''' </summary>
    Public Sub Print(ByRef opcoes As EnsinoBasico.PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.SelectedItemComboGenerica(_config.Id) = cmbDados.SelectedItem
    End Sub

    Private _config As Config
    Public Sub New()
        ' This call is required by the Windows.Forms Form Designer.
        InitializeComponent()
        gbDados.Text = ""
        cmbDados.Enabled = False
        ' Fallback until OpcionalMethod supplies a Config, so BadDataOn and Print work on an
        ' unconfigured panel without a null reference.
        _config = New Config With {.TemQueSeleccionarItem = False}
    End Sub

    Private Sub PreencheCombo()
        gbDados.Text = _config.TituloSeccao
        cmbDados.Enabled = True
        ' Dados wins when it has items; otherwise the DataTable is used.
        If _config.Dados.HasItems Then
            Gui.FillCombo(Of Object)(cmbDados, _config.Dados, _config.DisplayField, _config.ValueField)
        Else
            Gui.FillCombo(cmbDados, _config.DadosDT, _config.DisplayField, _config.ValueField)
        End If
        cmbDados.TrySetAutoDropDownWidthAccurate(0)
        ' Preselecting the first item means a non-empty list passes BadDataOn without user action.
        If cmbDados.Items.Count > 0 Then
            cmbDados.SelectedIndex = 0
        End If
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
        ' The exact type match means a Config subclass is ignored, keeping the previous
        ' configuration.
        If param.HasItems AndAlso param(0).[GetType] Is GetType(PreImpressao_ComboGenerica.Config) Then
            _config = CType(param(0), PreImpressao_ComboGenerica.Config)
            PreencheCombo()
        End If
    End Sub
End Class
