Imports InovarMais.Core.Extensions
Imports i9.Services.Reports
Imports InovarServices.GLOBAL_
Imports InovarServices
Imports EnsinoBasico.Resources

Public Class PreImpressao_DataInicio_DataTermo_Mes
    Inherits InovarMais.Core.Web.UserControlBase
    Implements ImPrePrintable

#Region "Public Methods"

    ''' <summary>
    ''' Contém a lógica de verificação dos parâmetros de opções escolhidas. Verifica se os mesmos estão de acordo
    ''' com as normas especificada por este objecto. Por exemplo, verifica se as datas de início de ano lectivo não é inferior
    ''' a da aula em questão
    ''' </summary>
    ''' <returns></returns>
    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn

        Dim lstErr As New List(Of String)

        Dim sess As SessionHelper = SessionHelper.GetFromSession

        ' Only the selected mode is checked, and the inputs of the other mode may hold any value.
        If rbEntreDatas.Checked Then

            If dtpInicio.Value.Date < sess.AnoLectivo.Inicio1PGlobal.Date Then

                lstErr.Add("A data de início não pode ser menor que a do 1º " + Lang.Periodo.ToLower + ".")
            End If

            If dtpTermo.Value.Date > sess.AnoLectivo.Fim3PGlobal.Date Then

                lstErr.Add("A data de termo não pode ser maior que a do 3º " + Lang.Periodo.ToLower + ".")

            End If

            If dtpInicio.Value.Date > dtpTermo.Value.Date Then

                lstErr.Add("A data de início não pode ser maior que a data de termo.")

            End If


        Else

            If cmbMes.SelectedItem Is Nothing Then

                lstErr.Add("Tem que selecionar um mês.")

            End If

        End If

        Return lstErr
    End Function

    '*****************************************************************************************************
    'EXECUTAR 
    'PROCESSAR OS DADOS DO USER CONTROL 
    '*****************************************************************************************************
    Public Sub [Print](ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print

        opcoes.Mes = rbMes.Checked
        opcoes.EntreDatas = Me.rbEntreDatas.Checked

        If rbEntreDatas.Checked Then

            opcoes.DataInicio = dtpInicio.Value
            opcoes.DataTermo = dtpTermo.Value

        Else

            ' This falls back to 0 when nothing is selected, and BadDataOn reports that case.
            opcoes.MesNumero = cmbMes.GetSelectedItem(Of Integer)("PK_Mes", 0)
            opcoes.MesDesignacao = cmbMes.GetSelectedItem("Mes")
            opcoes.AnoCivilDoMes = SessionHelper.GetFromSession.AnoLectivo.Inteiro

            ' Months before September belong to the second civil year of the school year. Example:
            ' Inteiro 2023 with MesNumero 3 gives AnoCivilDoMes 2024, while MesNumero 10 stays
            ' 2023.
            If opcoes.MesNumero < 9 Then

                opcoes.AnoCivilDoMes += 1

            End If
        End If
    End Sub

#End Region

#Region "Events"


    Private Sub PreImpressao_DataInicio_DataTermo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'initializa as datas a mostrar no user control
        dtpInicio.Value = SessionHelper.GetFromSession.AnoLectivo.Inicio1PGlobal
        ' The end date defaults to the earlier of the year's end and now, so a year still running
        ' does not preset a future date.
        dtpTermo.Value = New Date() {SessionHelper.GetFromSession.AnoLectivo.Fim3PGlobal, Now}.Min

        PreencheMes()

        ' This must follow PreencheMes, since the stored month can only be selected once the list
        ' holds it.
        cmbMes.SelectedValue = SessionHelper.GetFromSession.Report.Reporting_MesAgenda
        ' rbMes starts checked in the designer, so the date group is disabled here rather than
        ' waiting for a change event.
        gbdata.Enabled = False

    End Sub

#End Region

    Private Sub PreencheMes()

        Dim utilService As New UtilService()

        cmbMes.SetDataSource(utilService.DaTabelaMesesLectivos(),
                                                 "PK_Mes",
                                                 "Mes")
    End Sub

    '*****************************************************************************************************
    'CONTROLAR OS RADIO BUTTONS
    '*****************************************************************************************************
    Private Sub rbMes_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbMes.CheckedChanged
        gbMes.Enabled = rbMes.Checked
        gbdata.Enabled = Not rbMes.Checked
    End Sub

    Private Sub rbEntreDatas_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbEntreDatas.CheckedChanged
        gbMes.Enabled = Not rbEntreDatas.Checked
        gbdata.Enabled = rbEntreDatas.Checked
    End Sub

#Region "ImPrePrintable"

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        '*****************************************************************************************************
        'MÉTODO OPCIONAL PARA PRE-PREPARAR O USER CONTROL.
        'COLOCAR AQUI O QUE FOR PRECISO FAZER NO USER CONTROL COM BASE EM PARAMETROS.
        '*****************************************************************************************************

    End Sub

#End Region


End Class
