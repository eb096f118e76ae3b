''' <summary>
''' Dialog that collects print options and passes them to the PodeImprimir callback when the print
''' button is clicked. PopulateForm should run before showing, to set whether the absences option is
''' visible and to default the range from the first-period start of the professional school year to
''' today. The date-range and no-records checkboxes exclude each other.
''' </summary>
Public Class JEscolherDadosP095
#Region "Propriedades da classe"
    ''' <summary>
    ''' Arguments in order: with absences, without records, Excel, between dates, start date, end
    ''' date, signatures, descending dates.
    ''' </summary>
    Public PodeImprimir As Action(Of Boolean, Boolean, Boolean, Boolean, DateTime, DateTime, Boolean, Boolean)

#End Region
#Region "Metodos"

    Private Sub BtGravar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtImprimir.Click
        If chkEntreDatas.Checked Then
            ' Only the date parts are compared, so a range that starts and ends on the same day is
            ' accepted.
            If DTPDataInicio.Value.Date > DTPDataFim.Value.Date Then
                MyMsg.W("A data de inicio não pode ser maior do que a data de fim.", "Validação de informação")
                Exit Sub
            End If
        End If
        Me.Dispose()
        Me.Close()

        If Not PodeImprimir Is Nothing Then
            PodeImprimir(CkComFaltas.Checked, chkSemRegistos.Checked, chkExcel.Checked, chkEntreDatas.Checked, DTPDataInicio.Value.Date, DTPDataFim.Value.Date, chkAssinaturas.Checked, chkDatasDescendentes.Checked)
        End If
    End Sub
    Private Sub BtFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    Public Sub PopulateForm(ByVal MostraFaltas As Boolean)
        CkComFaltas.Visible = MostraFaltas

        Dim H As SessionHelper = SessionHelper.GetFromSession
        DTPDataInicio.Value = H.AnoLectivoProfissional.AnoLectivoInicio1Periodo.Date
        DTPDataFim.Value = Date.Now.Date
    End Sub

    Private Sub chkEntreDatas_CheckedChanged(sender As Object, e As EventArgs) Handles chkEntreDatas.CheckedChanged
        If chkEntreDatas.Checked Then
            ' Unchecking this raises chkSemRegistos_CheckedChanged, which does nothing when the
            ' box is unchecked.
            chkSemRegistos.Checked = False
            pnlDatas.Visible = True
        Else
            pnlDatas.Visible = False
        End If
    End Sub

    Private Sub chkSemRegistos_CheckedChanged(sender As Object, e As EventArgs) Handles chkSemRegistos.CheckedChanged
        If chkSemRegistos.Checked Then
            ' This raises chkEntreDatas_CheckedChanged, which also hides the panel.
            chkEntreDatas.Checked = False
            pnlDatas.Visible = False
        End If
    End Sub

#End Region

End Class
