' Fills a combo of épocas for the school year passed through OpcionalMethod and marks the first
' active one, recording each época's start date as it goes. BadDataOn rejects the "--"
' placeholder, and Print then uses the selected key and its stored date to fetch the period and
' write it into the options. The year must be set before Load, because Fill reads it only once, at
' that point.
Imports InovarMais.Core.Extensions

Public Class PreImpressao_EpocaApoio
  Implements ImPrePrintable

  Private _anoLetivo As Integer

  Dim _datasEpocas As New Dictionary(Of Int32, Date)
  Dim _apoioService As New InovarServices.EnsinoBasico.ApoiosService

  Public Class DadosEpoca
    Public Property IdEpoca As Integer
    Public Property DataInicio As Nullable(Of Date)
    Public Property DataTermo As Nullable(Of Date)
    Public Property Periodo As String
  End Class

  Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
		Dim res As New List(Of String)

		' Key 0 is the "--" row that Fill adds first, so an empty selection fails here.
		If CInt(cbxEpocas.SelectedValue) = 0 Then
			res.Add("Selecione uma época.")
		End If

		Return res
	End Function

	''' <summary>
	''' Receber opção "escutada" (acionada).
	''' </summary>
	''' <param name="opcoes">Objeto com opções de impressão/processamento</param>
	''' <remarks></remarks>
	Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
    Dim idEpoca As Integer = CInt(Me.cbxEpocas.SelectedValue)
    ' The dictionary lookup throws for a key Fill never stored, such as 0, so BadDataOn must pass
    ' before Print is called.
    Dim periodo As InovarServices.EnsinoBasico.ApoiosService.EpocaAnoLetivoPeriodoDatas = _apoioService.GetPeriodoComDatasFromEpoca(idEpoca, _anoLetivo, _datasEpocas(idEpoca))
    ' When the service finds no period, EpocaApoio is left as it was.
    If periodo IsNot Nothing Then
      opcoes.EpocaApoio = New DadosEpoca() With {
        .IdEpoca = periodo.IdEpoca, .DataInicio = periodo.DataInicio, .DataTermo = periodo.DataTermo, .Periodo = periodo.Periodo
        }
    End If
  End Sub

  Private Sub PreImpressao_EpocaApoio_Load(sender As Object, e As EventArgs) Handles Me.Load
    Me.Fill()
  End Sub

  ''' <summary>
  ''' Preencher combo de épocas.
  ''' - Coloca a época activa pré-selecionada.
  ''' </summary>
  Private Sub Fill()
    Dim idEpocaActiva = 0
    Dim tbl As DataTable = New DataTable()
    Call tbl.SetStructure()
    tbl.Rows.Add(0, "--")

    Dim epocas = Me._apoioService.CarregaListaDtoEpocas(_anoLetivo)
    For Each rowEpoca In epocas
      Dim idEpoca = rowEpoca.PK_Epoca
      ' Only the first active época is flagged: with states false, true, true, the second row
      ' becomes active and the third does not.
      Dim epocaActiva As Boolean = rowEpoca.Estado AndAlso idEpocaActiva = 0
      If epocaActiva Then
        idEpocaActiva = idEpoca
      End If
      Dim txt As String = String.Format("{0} ({1}) {2}", rowEpoca.Descricao, rowEpoca.Data.To_ddmmyyyy_ZeroPadded, If(epocaActiva, "- Ativa", ""))
      tbl.Rows.Add(idEpoca, txt)
      'Datas de início das épocas.
      If Not _datasEpocas.ContainsKey(idEpoca) Then
        _datasEpocas(idEpoca) = rowEpoca.Data
      End If
    Next
    tbl.AcceptChanges()
    Me.cbxEpocas.SetDataSource(tbl, "Key", "Value")
    ' With no active época this stays at 0, so the placeholder is selected.
    Me.cbxEpocas.SelectedValue = idEpocaActiva
  End Sub

  Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
    ' A null or empty array leaves the year unchanged.
    If param Is Nothing OrElse param.Count = 0 Then Return
    Me._anoLetivo = CInt(param.First)
  End Sub

End Class
