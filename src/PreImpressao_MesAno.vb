Imports Gizmox.WebGUI.Forms

''' <summary>
''' Lets the user pick a month before printing. On load, the month combo is filled from the
''' school-month table and preselected from the session's report settings. BadDataOn flags a missing
''' month, and Print then copies the selected month's number, name and calendar year into the
''' options object.
''' </summary>
Public Class PreImpressao_MesAno
    Implements ImPrePrintable

#Region "Validar Dados Obrigatórios"

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lst As New Generic.List(Of String)

        If cmbMes.SelectedItem Is Nothing Then
            lst.Add("Tem que selecionar um mês.")
        End If

        ' An empty list means the month check passed.
        Return lst
    End Function

#End Region

#Region "FillOptionsArray"
    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.MesNumero = cmbMes.GetSelectedItem(Of Integer)("PK_Mes", 0)
        opcoes.MesDesignacao = cmbMes.GetSelectedItem("Mes")
        opcoes.AnoCivilDoMes = SessionHelper.GetFromSession().AnoLectivo.Inteiro
        'Número de forma a corresponder ao bd do inovar .net
        If opcoes.MesNumero < 9 Then
            ' Month numbers below 9 fall in the following calendar year: with a school year of
            ' 2023, month 3 gives 2024 and month 10 stays 2023.
            opcoes.AnoCivilDoMes += 1
        End If
    End Sub
#End Region

#Region "Form methods / events"
    Private Sub PreImpressao_Cargos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PreencheMes()
        ' PreencheMes must run first so the stored month exists in the list and can be selected.
        cmbMes.SelectedValue = SessionHelper.GetFromSession().Report.Reporting_MesAgenda
    End Sub
#End Region

#Region "Métodos Auxiliares"
    Private Sub PreencheMes()
        Dim serv As New InovarServices.GLOBAL_.UtilService()
        cmbMes.SetDataSource(serv.DaTabelaMesesLectivos, "PK_Mes", "Mes")
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
#End Region

End Class
