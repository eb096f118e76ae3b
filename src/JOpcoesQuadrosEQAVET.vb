' Collects a school year and a cutoff date, then reports them through a callback with Excel as the
' document type. Populate fills the year list and preselects a year; clicking print closes and
' disposes the form, then invokes SelectedOps if it is set.
Imports Gizmox.WebGUI.Common.Resources.Extensions
Imports Gizmox.WebGUI.Forms
Imports InovarDal
Imports InovarServices.MapaGenerator
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Web


Public Class JOpcoesQuadrosEQAVET
    Inherits FormBase

    Public SelectedOps As System.Action(Of Integer, DateTime, MapaGenerator.docType)


    Public Sub New()

        ' Essa chamada é exigida pela Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub Populate(ano As Integer)
        Dim table As DataTable
        Dim iService As AnoLectivoService
        iService = New AnoLectivoService
        table = New DataTable
        table.SetStructure
        iService.DaListaAnosLectivos(1).ForEach(Sub(x) table.Rows.Add(x.Ano, x.AnoLectivoX))
        cmbAnoLetivo.SetDataSource(table, "Key", "Value")
        ' Selects the entry whose Key column matches ano, per the binding above.
        cmbAnoLetivo.SelectedValue = ano
        dtpLimite.Value = Now

    End Sub

    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        Me.Close()
        Me.Dispose()

        If (SelectedOps IsNot Nothing) Then
            SelectedOps(CInt(cmbAnoLetivo.SelectedValue), dtpLimite.Value, docType.Excel)
        End If


    End Sub
End Class
