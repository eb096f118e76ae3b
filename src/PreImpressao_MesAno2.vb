' Lets the user pick a school-year month, or a placeholder row meaning to choose between dates,
' and writes that choice into the print options. On load the month table is bound and the month
' stored in the session report is preselected. Print then fills in the month number, name and
' calendar year. BadDataOn never reports a problem.
Imports Gizmox.WebGUI.Forms

Public Class PreImpressao_MesAno2
    Implements ImPrePrintable

#Region "Validar Dados Obrigatórios"

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn

        Return New Generic.List(Of String)
    End Function

#End Region

#Region "FillOptionsArray"

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        If cmbMes.SelectedItem Is Nothing Then
            'Se for selecionar um data, e não "todo o mês" o valor vai a zero
            opcoes.MesNumero = 0
            opcoes.MesDesignacao = ""
            opcoes.AnoCivilDoMes = SessionHelper.GetFromSession().AnoLectivo.Inteiro
        Else
            opcoes.MesNumero = cmbMes.GetSelectedItem(Of Integer)("PK_Mes", 0)
            opcoes.MesDesignacao = cmbMes.GetSelectedItem("Mes")
            opcoes.AnoCivilDoMes = SessionHelper.GetFromSession().AnoLectivo.Inteiro
        End If

        'Número de forma a corresponder ao bd do inovar .net
        If opcoes.MesNumero < 9 Then
            opcoes.AnoCivilDoMes += 1
        End If
    End Sub
#End Region

#Region "Form methods / events"
    Private Sub PreImpressao_Cargos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PreencheMes()

        ' This runs after PreencheMes so the stored value can match a bound row.
        cmbMes.SelectedValue = SessionHelper.GetFromSession().Report.Reporting_MesAgenda
    End Sub
#End Region

#Region "Métodos Auxiliares"
    Private Sub PreencheMes()
        Dim serv As New InovarServices.GLOBAL_.UtilService()
        Dim dt As DataTable = serv.DaTabelaMesesLectivos()
        dt.Rows.Add(0, "<Escolher entre datas>", "")
        dt.AcceptChanges()

        cmbMes.SetDataSource(dt, "PK_Mes", "Mes")

    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
#End Region

End Class
